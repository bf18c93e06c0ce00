' Captures stereo 32-bit float audio from WASAPI and keeps one channel in a 32768-sample ring
' buffer. The source is loopback from a render device or input from a capture device, depending on
' isline. getdevices must run first: it picks the device, checks its format and sets cinit. starts
' then clears the buffer and begins capture, and the DataAvailable handler writes at bip. A caller
' polls checkdec and, when it returns 1, calls dec2 or dec96, which low-pass filter and decimate
' from bop into the upper half of proc.buf2048; a one-second timer stops capture after about five
' idle ticks.
Imports System.Timers
Imports System.Threading
Imports CSCore

Imports CSCore.SoundIn
Imports CSCore.SoundOut
Imports CSCore.CoreAudioAPI
Imports CSCore.Win32
Imports System.Runtime.InteropServices

Module CScapturer

    ''' <summary>
    ''' When True, the code uses the capture (input) device through captureline; when False, it uses
    ''' loopback from the render device through captur.
    ''' </summary>
    Friend isline As Boolean = False
    ''' <summary>
    ''' Symmetric 80-tap low-pass FIR used by dec96, which keeps every eighth filtered sample.
    ''' </summary>
    Dim filt96() As Single = {2.31512E-05, 1.600349E-05, 1.048567E-05, -1.213614E-05, -6.053479E-05, _
    -0.0001413341, -0.0002554426, -0.0003942437, -0.0005359268, -0.0006446646, _
    -0.0006722907, -0.0005645259, -0.0002717435, 0.0002371312, 0.0009587474, _
    0.001841426, 0.00277661, 0.003599758, 0.004103187, 0.004062772, _
    0.003276218, 0.001609806, -0.0009540141, -0.004276296, -0.008038081, _
    -0.01174129, -0.01473967, -0.01629989, -0.01568883, -0.01227711, _
    -0.005644806, 0.004326662, 0.01739253, 0.0329257, 0.04994782, _
    0.06721094, 0.08332179, 0.09689392, 0.1067077, 0.1118563, _
    0.1118563, 0.1067077, 0.09689392, 0.08332179, 0.06721094, _
    0.04994782, 0.0329257, 0.01739253, 0.004326662, -0.005644806, _
    -0.01227711, -0.01568883, -0.01629989, -0.01473967, -0.01174129, _
    -0.008038081, -0.004276296, -0.0009540141, 0.001609806, 0.003276218, _
    0.004062772, 0.004103187, 0.003599758, 0.00277661, 0.001841426, _
    0.0009587474, 0.0002371312, -0.0002717435, -0.0005645259, -0.0006722907, _
    -0.0006446646, -0.0005359268, -0.0003942437, -0.0002554426, -0.0001413341, _
    -6.053479E-05, -1.213614E-05, 1.048567E-05, 1.600349E-05, 2.31512E-05}


    ''' <summary>
    ''' Symmetric 64-tap low-pass FIR used by dec2, which keeps every fourth filtered sample.
    ''' </summary>
    Dim filt48() As Single = {1.95278E-05, 3.177275E-06, -3.830442E-05, -0.0001342068, -0.0002721837, _
-0.0003847355, -0.0003521108, -5.343612E-05, 0.0005370895, 0.001252378, _
0.001709888, 0.001427782, 8.839002E-05, -0.00215061, -0.00447744, _
-0.005569235, -0.004128327, 0.0003320086, 0.006813143, 0.01271121, _
0.01455118, 0.009500899, -0.002856003, -0.01931552, -0.03319328, _
-0.03612208, -0.02109215, 0.01435457, 0.06614082, 0.1239228, 0.1738107, _
0.2027111, 0.2027111, 0.1738107, 0.1239228, 0.06614082, 0.01435457, _
-0.02109215, -0.03612208, -0.03319328, -0.01931552, -0.002856003, _
0.009500899, 0.01455118, 0.01271121, 0.006813143, 0.0003320086, _
-0.004128327, -0.005569235, -0.00447744, -0.00215061, 8.839002E-05, _
0.001427782, 0.001709888, 0.001252378, 0.0005370895, -5.343612E-05, _
-0.0003521108, -0.0003847355, -0.0002721837, -0.0001342068, -3.830442E-05, _
3.177275E-06, 1.95278E-05}

    ''' <summary>
    ''' Ring buffer of single-channel samples; its size is a power of two, so the writer wraps its
    ''' index with And 32767.
    ''' </summary>
    Dim buf(32767) As Single

    Dim is44 As Boolean = False
    ''' <summary>
    ''' Set by getdevices when the device runs at 96000 Hz; it selects the larger block threshold in
    ''' checkdec.
    ''' </summary>
    Friend is96 As Boolean = False
    ''' <summary>
    ''' bip is the next write position, advanced by the data handler; bop is the next read position,
    ''' advanced only by the decimators.
    ''' </summary>
    Dim bip As Integer = 0
    Dim bop As Integer = 0

    ''' <summary>
    ''' Timer ticks left before capture is stopped for lack of data.
    ''' </summary>
    Dim countdown As Integer = 5

    Dim WithEvents tim As New Timers.Timer
    ''' <summary>
    ''' Gain multiplied into every decimated output sample.
    ''' </summary>
    Friend gn As Single
    ''' <summary>
    ''' Largest absolute output value of the most recent block produced by dec2 or dec96.
    ''' </summary>
    Friend maxx As Single
    ''' <summary>
    ''' Chooses the first float of each stereo frame instead of the second.
    ''' </summary>
    Friend useleft As Boolean = False
    Friend iscapturing As Boolean = False
    ''' <summary>
    ''' Set by the Stopped event; while True, the data handler discards incoming data.
    ''' </summary>
    Friend capstopped As Boolean
    Private WithEvents captur As WasapiLoopbackCapture
    Private WithEvents captureline As WasapiCapture
    Dim capdev As MMDevice
    Friend usesecond As Boolean = False
    ''' <summary>
    ''' True only after getdevices found a usable device and format; it guards starts, stopp and
    ''' cleanup.
    ''' </summary>
    Dim cinit As Boolean

    ''' <summary>
    ''' Returns 1 when more than a block of the decimator that will run, 4196 unread samples for dec2
    ''' or 8292 for dec96, sit between bop and bip. For example, bop=30000 and bip=2000 gives
    ''' 32768-30000+2000 = 4768, so dec2 may run. Equal indices count as empty.
    ''' </summary>
    Friend Function checkdec() As Integer
        Static result As Integer
        Dim need As Integer = 4196
        If is96 Then need = 8292

        result = 0
        If (bip = bop) Then Return result

        If (bop < bip) Then
            Dim d As Integer = bip - bop
            If (d > need) Then
                result = 1
            End If
        ElseIf (bop > bip) Then
            Dim d As Integer = 32768 - bop + bip
            If (d > need) Then
                result = 1
            End If
        End If

        Return result
    End Function


    ''' <summary>
    ''' Produces 1024 outputs into proc.buf2048(1024..2047), each the dot product of filt48 with 64
    ''' buffered samples, stepping 4 inputs between outputs. The window for output i starts at
    ''' bop-63+4i, so the first output ends at bop. Afterwards bop moves on by 4096; with bop=30000
    ''' it becomes 34096-32768=1328. n is wrapped before each read, so a window may straddle the
    ''' buffer end.
    ''' </summary>
    Friend Function dec2() As Integer
        Static n As Integer
        Static j As Integer
        Static f As Single

        j = bop - 63

        maxx = 0
        For i As Short = 0 To 1023
            f = 0
            n = j

            For k As Int16 = 0 To 63

                If (n < 0) Then
                    n = n + 32768
                ElseIf (n >= 32768) Then
                    n = n - 32768
                End If

                f = f + filt48(k) * buf(n)
                n = n + 1
            Next k

            f = f * gn

            proc.buf2048(1024 + i) = f
            If (Math.Abs(f) > maxx) Then maxx = Math.Abs(f)

            j = j + 4
        Next i

        bop = j + 63
        If (bop >= 32768) Then
            bop = bop - 32768
        End If

        Return 1

    End Function

    ''' <summary>
    ''' Works like dec2 but with the 80-tap filt96 and a step of 8, so 1024 outputs consume 8192
    ''' inputs. At 96000 Hz this gives 12000 outputs per second, the same as dec2 gives at 48000 Hz.
    ''' </summary>
    Friend Function dec96() As Integer
        Static n As Integer
        Static j As Integer
        Static f As Single

        j = bop - 79

        maxx = 0
        For i As Short = 0 To 1023
            f = 0
            n = j

            For k As Int16 = 0 To 79

                If (n < 0) Then
                    n = n + 32768
                ElseIf (n >= 32768) Then
                    n = n - 32768
                End If

                f = f + filt96(k) * buf(n)
                n = n + 1
            Next k

            f = f * gn

            proc.buf2048(1024 + i) = f
            If (Math.Abs(f) > maxx) Then maxx = Math.Abs(f)

            j = j + 8
        Next i

        bop = j + 79
        If (bop >= 32768) Then
            bop = bop - 32768
        End If

        Return 1

    End Function

    ''' <summary>
    ''' Raised for either capture object when recording stops.
    ''' </summary>
    Private Sub captur_RecordingStopped(sender As Object, e As RecordingStoppedEventArgs) Handles captur.Stopped, captureline.Stopped
        capstopped = True
    End Sub

    ''' <summary>
    ''' Each frame is 8 bytes: two 32-bit floats, matching the format getdevices insists on, and
    ''' only the channel chosen by useleft is kept. Data is ignored until getdevices succeeded and
    ''' starts ran, and after a stop event.
    ''' </summary>
    Private Sub captur_DataAvailable(ByVal sender As Object, ByVal e As DataAvailableEventArgs) Handles captur.DataAvailable, captureline.DataAvailable
        Static n As Single
        Static i As Integer

        If (cinit = False) Then Exit Sub

        If (iscapturing = False) Then Exit Sub
        If (capstopped = True) Then Exit Sub

        Dim bytecnt As Integer = e.ByteCount
        If (bytecnt < 8) Then Exit Sub

        countdown = 5

        For i = 0 To bytecnt - 1 Step 8
            If useleft Then
                n = BitConverter.ToSingle(e.Data, i)
            Else
                n = BitConverter.ToSingle(e.Data, i + 4)
            End If

            buf(bip) = n
            ' And 32767 wraps 32768 back to 0.
            bip = bip + 1 : bip = bip And 32767

        Next i
    End Sub

    Private Sub tim_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tim.Elapsed
        ' The capture is stopped after countdown reaches zero. The data handler sets it back to 5
        ' whenever data arrives.
        If countdown > 0 Then
            countdown = countdown - 1
            If countdown = 0 Then

                If (isline) Then
                    captureline.Stop()
                Else
                    captur.Stop()
                End If
                iscapturing = False

                tim.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string on success, otherwise a message saying why the device cannot be
    ''' used. With usesecond set, it takes the second device in the list; when only one exists, it
    ''' falls back to the first and clears usesecond. The capture object is initialized before the
    ''' checks so its actual format can be read.
    ''' </summary>
    Public Function getdevices() As String
        Dim d As String = ""
        Dim count As Integer = -1
        Dim devin As MMDeviceCollection
        Dim dev As MMDeviceCollection

        capdev = Nothing
        devin = MMDeviceEnumerator.EnumerateDevices(DataFlow.Capture, DeviceState.All)
        dev = MMDeviceEnumerator.EnumerateDevices(DataFlow.Render, DeviceState.All)

        Try
            If (isline = False) Then

                count = dev.Count
                If count < 1 Then Return "no render available"

                If usesecond And (count > 1) Then
                    capdev = dev(1)
                Else
                    capdev = dev(0)
                    usesecond = False
                End If
            Else
                count = devin.Count
                If count < 1 Then Return "no capture available"

                If usesecond And (count > 1) Then
                    capdev = devin(1)

                Else
                    capdev = devin(0)
                    usesecond = False
                End If
            End If
        Catch ex As Exception
            count = 0
        End Try

        If (isline) Then
            captureline = New WasapiCapture
            captureline.Device = capdev
            captureline.Initialize()
            proc.rate = captureline.WaveFormat.SampleRate
        Else
            captur = New WasapiLoopbackCapture
            captur.Device = capdev
            captur.Initialize()
            proc.rate = captur.WaveFormat.SampleRate
        End If

        ' Only 44100, 48000 and 96000 Hz are accepted. 96000 is reported to proc as 48000 because
        ' dec96 decimates twice as far, giving the same output rate that 48000 gives with dec2.
        If (proc.rate <> 48000) And (proc.rate <> 44100) And (proc.rate <> 96000) Then
            d = "Can't do " + proc.rate.ToString() + vbCrLf
        Else
            is44 = (proc.rate = 44100)
            is96 = False
            If proc.rate = 96000 Then
                is96 = True
                proc.rate = 48000
            End If
        End If

        ' The data handler reads 8-byte frames, so exactly two 32-bit channels are required.
        If isline Then
            If (captureline.WaveFormat.BitsPerSample <> 32) Or (captureline.WaveFormat.Channels <> 2) Then d = d + "Can't use " + capdev.FriendlyName
        Else
            If (captur.WaveFormat.BitsPerSample <> 32) Or (captur.WaveFormat.Channels <> 2) Then d = d + "Can't use " + capdev.FriendlyName
        End If

        ' On any failure the capture object is disposed and cinit is not set here.
        If d = "" Then
            cinit = True
        ElseIf isline Then
            captureline.Dispose()
        Else
            captur.Dispose()
        End If
        Return d
    End Function

    ''' <summary>
    ''' Resets the ring buffer so checkdec sees it empty, then starts capture and the one-second
    ''' idle timer. Nothing beyond the reset happens unless getdevices succeeded.
    ''' </summary>
    Friend Sub starts()
        Array.Clear(buf, 0, 32768)
        bip = 0
        bop = 0

        capstopped = False
        If (cinit = False) Then Exit Sub

        If (isline) Then
            captureline.Start()
        Else
            captur.Start()
        End If

        countdown = 5
        tim.Interval = 1000
        tim.Enabled = True
        tim.Start()
        iscapturing = True
    End Sub

    ''' <summary>
    ''' Stops capture without disposing it, so starts can resume with the same device.
    ''' </summary>
    Friend Sub stopp()
        If (cinit) Then
            If isline Then
                captureline.Stop()
            Else
                captur.Stop()
            End If
        End If
        iscapturing = False
        capstopped = False
        tim.Enabled = False
    End Sub

    ''' <summary>
    ''' Releases the capture object and the device and clears cinit, so getdevices must run again
    ''' before starts will capture.
    ''' </summary>
    Public Sub cleanup()

        iscapturing = False
        tim.Enabled = False

        If (cinit = False) Then Exit Sub


        If (isline) Then

            captureline.Stop()

            captureline.Dispose()
            captureline = Nothing

        Else
            captur.Stop()
            captur.Dispose()
            captur = Nothing
        End If
        capdev.Dispose()
        capdev = Nothing
        cinit = False
    End Sub

End Module
