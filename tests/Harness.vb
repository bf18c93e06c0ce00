<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Feeds for the CSCore stand-in's devices, and the main window opened as the program opens it:
''' with its command line, settings at their defaults but for the Gray palette (Bright Up, so red
''' is the level), and a message loop pumped by the test.
''' </summary>
Module Harness

    ''' <summary>
    ''' Writes a 32-bit float WAV whose sample at frame i, channel c is sample(i, c).
    ''' </summary>
    Function Wav(ByVal name As String, ByVal rate As Integer, ByVal channels As Integer, ByVal secs As Double, ByVal sample As Func(Of Integer, Integer, Single)) As String
        Dim p As String = Path.Combine(Path.GetTempPath(), "nspecaz-" & name & ".wav")
        If File.Exists(p) Then Return p
        Using w As New WaveFileWriter(p, WaveFormat.CreateIeeeFloatWaveFormat(rate, channels))
            For i As Integer = 0 To CInt(rate * secs) - 1
                For c As Integer = 0 To channels - 1
                    w.WriteSample(sample(i, c))
                Next c
            Next i
        End Using
        Return p
    End Function

    Function Tone(ByVal rate As Integer, Optional ByVal hz As Double = 1000, Optional ByVal secs As Double = 8, Optional ByVal channels As Integer = 2) As String
        Return Wav("tone" & rate & "-" & hz & "-" & secs & "-" & channels, rate, channels, secs, Function(i, c) CSng(0.5 * Math.Sin(2 * Math.PI * hz * i / rate)))
    End Function

    ''' <summary>
    ''' Sets the stand-in's playback and input devices; Nothing leaves one unfed device.
    ''' </summary>
    Sub Feeds(ByVal render As String, Optional ByVal capture As String = Nothing)
        Environment.SetEnvironmentVariable("STANDIN_RENDER", render)
        Environment.SetEnvironmentVariable("STANDIN_CAPTURE", capture)
        CScapturer.isline = False
        CScapturer.usesecond = False
        proc.horiz_off = 0
        proc.vert_off = 0
    End Sub

    Function Open(ByVal ParamArray args() As String) As Form1
        Global.nSpecaz.My.MySettings.Default.Reset()
        Global.nSpecaz.My.MySettings.Default.hp = -8
        Global.nSpecaz.My.MySettings.Default.vp = -8
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Global.nSpecaz.My.MyProject.Application, New ReadOnlyCollection(Of String)(args))
        Dim f As New Form1
        f.Show()
        Pump(300)
        Return f
    End Function

    Sub Pump(ByVal ms As Integer, Optional ByVal until As Func(Of Boolean) = Nothing)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < ms AndAlso (until Is Nothing OrElse Not until())
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' Index (0 = lowest shown) of the brightest bin over the whole picture, in gray levels.
    ''' </summary>
    Function Peak(ByVal f As Form1) As Integer
        Dim bm As Bitmap = If(f.RB_Vert.Checked, f.bm_v, f.bm_h)
        Dim sum(299) As Long
        For x As Integer = 0 To 299
            For y As Integer = 0 To 299
                If f.RB_Vert.Checked Then sum(x) += bm.GetPixel(x, y).R Else sum(299 - y) += bm.GetPixel(x, y).R
            Next y
        Next x
        Return Array.IndexOf(sum, sum.Max())
    End Function

    ''' <summary>
    ''' The bin of hz in the display shown, from proc's start and step.
    ''' </summary>
    Function Expected(ByVal f As Form1, ByVal hz As Double) As Integer
        If f.RB_Vert.Checked Then Return CInt(hz / proc.step_v) - proc.start_v
        Return CInt(hz / proc.step_h) - proc.start_h
    End Function

End Module
