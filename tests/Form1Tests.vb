''' <summary>
''' One test a feature of the program, through Form1 as the program opens it, on the
''' stand-in's devices fed with WAV files.
''' </summary>
Public Class Form1Tests

    ' The picture as the PictureBox paints it, over its black background.
    Private Function Shot(ByVal f As Form1) As Bitmap
        Dim bm As New Bitmap(300, 300)
        Using g As Graphics = Graphics.FromImage(bm)
            g.Clear(Color.Black)
            ' Calls the protected Control.OnPaint through reflection with a Graphics over the
            ' bitmap, so the PictureBox paints its image and its Paint handlers' drawing into bm
            ' without the form being on screen.
            GetType(Control).GetMethod("OnPaint", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.PictureBox1, {New PaintEventArgs(g, New Rectangle(0, 0, 300, 300))})
        End Using
        Return bm
    End Function

    ' Clicks item i of the picture's right-click menu as the menu reports a mouse click.
    Private Sub Pick(ByVal f As Form1, ByVal i As Integer)
        ' OnItemClicked raises the ToolStrip's ItemClicked event, so the form's menu handler runs
        ' just as it would for a real click on item i.
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.ContextMenuStrip1, {New ToolStripItemClickedEventArgs(f.ContextMenuStrip1.Items(i))})
    End Sub

    ''' <summary>
    ''' Starts, lets messages and the capture run for ms milliseconds, then stops, so the bitmaps
    ''' keep what was drawn meanwhile.
    ''' </summary>
    Private Sub Run(ByVal f As Form1, ByVal ms As Integer)
        f.Button_Start.PerformClick()
        Pump(ms)
        f.Button_stop.PerformClick()
    End Sub

    <Fact>
    Public Sub StartOpensThePlaybackDeviceAndEnablesStart()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        Assert.True(f.Button_Start.Enabled)
        ' The rate is taken from the playback device, which here is fed a 48000 Hz file.
        Assert.Equal(48000, proc.rate)
        f.Close()
    End Sub

    <Fact>
    Public Sub StartDrawsTheHorizontalWaterfallAndStopStops()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        f.Button_Start.PerformClick()
        Pump(1500)
        Assert.Equal("listening", f.Label_stat.Text)
        ' Each call of proc.u takes 1024 new samples at rate/4, which is 12000 Hz here, so about
        ' 11.7 columns arrive each second and about 17 in 1.5 s.
        Dim bin As Integer = Expected(f, 1000)
        Assert.InRange(Peak(f), bin - 1, bin + 1)
        Dim bm As Bitmap = Shot(f)
        ' The newest column is at x = 299 and low bins are at the bottom, so the tone is at row
        ' 299 - bin. Column 0 stays black because far fewer than 300 columns have arrived.
        Assert.InRange(bm.GetPixel(299, 299 - bin).R, 100, 255)
        Assert.Equal(0, bm.GetPixel(0, 299 - bin).R)
        f.Button_stop.PerformClick()
        Assert.Equal("Stopped", f.Label_stat.Text)
        Assert.Equal(0, f.ProgressBar1.Value)
        Assert.False(CScapturer.iscapturing)
        f.Close()
    End Sub

    <Fact>
    Public Sub VerticalWaterfallHasTheNewestRowAtTheTop()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        f.RB_Vert.Checked = True
        f.Button_Start.PerformClick()
        Pump(1500)
        Dim bin As Integer = Expected(f, 1000)
        Assert.InRange(Peak(f), bin - 1, bin + 1)
        Dim bm As Bitmap = Shot(f)
        ' The vertical display puts bin numbers across and the newest row at y = 0. Its bottom row
        ' is still empty after 1.5 s.
        Assert.InRange(bm.GetPixel(bin, 0).R, 100, 255)
        Assert.Equal(0, bm.GetPixel(bin, 299).R)
        f.Close()
    End Sub

    <Fact>
    Public Sub ExpandAndSlowActOnTheirOwnDisplay()
        Feeds(Tone(48000, 1500))
        Dim f As Form1 = Open()
        f.Cb_h_wide.Checked = True
        Run(f, 2000)
        ' stp = rate / 4 / (last * 2). With Expand, last is 2048 and step_h is 48000 / 4 / 4096 ≈
        ' 2.93 Hz; without it, last is 1024 and step_v ≈ 5.86 Hz.
        Assert.Equal(proc.step_v / 2, proc.step_h, 3)
        ' start = CInt(1500 / stp) - 150 - off, so with no offset a 1500 Hz tone lands on index
        ' 150 of the 300.
        Assert.InRange(Peak(f), 149, 151)
        Dim cols, rows As Integer
        For i As Integer = 0 To 299
            If f.bm_h.GetPixel(i, 0).A > 0 Then cols += 1
            If f.bm_v.GetPixel(0, i).A > 0 Then rows += 1
        Next i
        ' With slow set, addcol adds one mean array for every two calls. The test expects the
        ' horizontal display to gain about twice as many columns as the vertical one has rows.
        Assert.InRange(cols / rows, 1.6, 2.5)
        f.Close()
    End Sub

    <Fact>
    Public Sub ScrollBarsMoveTheShownBand()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        f.VScrollBar_H.Value = -50
        f.HScrollBar_V.Value = 50
        Run(f, 1200)
        ' With the 2048-point transform, 1500 / 5.859375 = 256, giving start = 256 - 150 - off =
        ' 106 - off. The expected 156 is that start moved by 50 bins.
        Assert.Equal(156, proc.start_h)
        Assert.Equal(156, proc.start_v)
        ' A 1000 Hz tone is at bin 1000 / 5.859375 ≈ 170.7, which is index ≈ 14.7 past start 156.
        Assert.InRange(Peak(f), 14, 16)
        f.RB_Vert.Checked = True
        Assert.InRange(Peak(f), 14, 16)
        f.Close()
    End Sub

    <Fact>
    Public Sub MarkerDrawsFrequencyLabels()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        Run(f, 600)
        Dim white As Func(Of Integer) = Function()
                                            Dim bm As Bitmap = Shot(f)
                                            Dim n As Integer
                                            For x As Integer = 255 To 299
                                                For y As Integer = 270 To 299
                                                    If bm.GetPixel(x, y).R > 128 Then n += 1
                                                Next y
                                            Next x
                                            Return n
                                        End Function
        ' The region checked is the bottom-right corner, 45 by 30 pixels. It holds no bright
        ' pixels until the marker is on.
        Assert.Equal(0, white())
        f.Cb_marker.Checked = True
        Assert.InRange(white(), 10, 1000)
        f.Close()
    End Sub

    <Fact>
    Public Sub EachPaletteAndBrightUpPaintTheirColours()
        ' Colours at levels 0, 128 and 255 of each menu item; the published maps' own values.
        Dim want(,) As Integer = {{48, 18, 59, 164, 252, 60, 122, 4, 3}, {0, 0, 0, 1, 255, 1, 255, 255, 255},
            {68, 1, 84, 33, 145, 140, 253, 231, 37}, {0, 0, 4, 188, 55, 84, 252, 255, 164},
            {0, 0, 4, 183, 55, 121, 252, 253, 191}, {0, 0, 128, 130, 255, 126, 128, 0, 0},
            {255, 255, 255, 127, 127, 127, 0, 0, 0}, {0, 0, 0, 128, 128, 128, 255, 255, 255},
            {0, 0, 0, 16, 128, 16, 31, 255, 31}, {0, 0, 0, 1, 1, 255, 255, 255, 255},
            {0, 0, 255, 2, 255, 0, 255, 255, 0}, {0, 0, 0, 255, 129, 0, 255, 255, 255}}
        Feeds(Nothing)
        Dim f As Form1 = Open()
        f.VScrollBar2_offs.Value = 0
        f.Button_Start.PerformClick()
        ' A column whose bin t has the magnitude that maps to colour index t.
        Dim col(299) As Single
        For t As Integer = 0 To 255
            ' The power here is 10^((t + 0.5) / 102 - 2.5), so each colour index is 1/102 of a
            ' decade of power, and the + 0.5 puts the value mid-step. For t = 255 the power is
            ' about 1, a magnitude near 1.
            col(t) = Math.Sqrt(10 ^ ((t + 0.5) / 102 - 2.5))
        Next t
        For k As Integer = 1 To 13
            ' Passes 1 to 12 pick the twelve palette items in turn. Pass 13 picks item 0, Bright
            ' Up, and keeps the last palette, which is why p is 11 there.
            Pick(f, If(k = 13, 0, k))
            proc.magcol_H.Add(col.Clone())
            Pump(200)
            For j As Integer = 0 To 2
                ' Column k - 1 is the one added in pass k. For j = 0, 1 and 2, y is 299, 171 and
                ' 44, which are bins 0, 128 and 255, and level is 0, 128 and 255.
                Dim c As Color = f.bm_h.GetPixel(k - 1, 299 - j * 128 + j \ 2)
                Dim p As Integer = If(k = 13, 11, k - 1)
                Assert.InRange(c.R, want(p, j * 3) - 2, want(p, j * 3) + 2)
                Assert.InRange(c.G, want(p, j * 3 + 1) - 2, want(p, j * 3 + 1) + 2)
                Assert.InRange(c.B, want(p, j * 3 + 2) - 2, want(p, j * 3 + 2) + 2)
                ' Bright Up is opaque but for Blue; without it (the last pass) alpha is the level.
                Dim level As Integer = j * 128 - j \ 2
                If k = 10 Or k = 13 Then Assert.Equal(level, CInt(c.A)) Else Assert.Equal(255, CInt(c.A))
            Next j
        Next k
        f.Close()
    End Sub

    <Fact>
    Public Sub GainAttAndOffsetSetTheLevels()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        f.VScrollBar1.Value = 6
        ' The gain is 10^(dB / 20): 6 gives 1.995. Att divides it by 10, giving 0.1995.
        Assert.Equal(1.995, CScapturer.gn, 3)
        f.Cb_att.Checked = True
        Assert.Equal(0.1995, CScapturer.gn, 4)
        f.Cb_att.Checked = False
        f.VScrollBar1.Value = 0
        Run(f, 1000)
        Dim loud As Integer = Shot(f).GetPixel(299, 299 - Peak(f)).R
        f.VScrollBar1.Value = -10
        f.VScrollBar2_offs.Value = 30
        Run(f, 1000)
        Dim soft As Integer = Shot(f).GetPixel(299, 299 - Peak(f)).R
        ' A gain of -10 dB cuts power tenfold, one decade, which is 102 colour levels. The offset
        ' of 30 accounts for the other 28 expected, with 8 levels of slack.
        Assert.InRange(loud - soft, 102 + 28 - 8, 102 + 28 + 8)
        f.Close()
    End Sub

    <Fact>
    Public Sub LeftAnalysesTheLeftChannel()
        ' Only the left channel carries the tone, at amplitude 0.5. The right channel is silent.
        Feeds(Wav("left", 48000, 2, 8, Function(i, c) If(c = 0, CSng(0.5 * Math.Sin(2 * Math.PI * 1000 * i / 48000)), 0)))
        Dim f As Form1 = Open()
        f.Button_Start.PerformClick()
        Pump(1000)
        ' Before Left is checked, the tone's row in column 5 stays black.
        Assert.Equal(0, f.bm_h.GetPixel(5, 299 - Expected(f, 1000)).R)
        f.CB_left.Checked = True
        Pump(1000)
        Assert.InRange(Peak(f), Expected(f, 1000) - 1, Expected(f, 1000) + 1)
        f.Close()
    End Sub

    <Fact>
    Public Sub LevelBarFlashesAtTheTopAndRestsInPlace()
        Feeds(Tone(48000))
        Dim f As Form1 = Open()
        Dim norm As Point = f.ProgressBar1.Location
        Dim seen As New HashSet(Of Point)
        f.VScrollBar1.Value = 25
        f.Button_Start.PerformClick()
        For i As Integer = 1 To 150
            Pump(10)
            seen.Add(f.ProgressBar1.Location)
        Next i
        ' At 25 dB of gain the tone fills the level bar.
        Assert.Equal(100, f.ProgressBar1.Value)
        ' Exactly two locations are seen: the resting one and the one where the bar flashes.
        Assert.Equal(2, seen.Count)
        f.Button_stop.PerformClick()
        Assert.Equal(norm, f.ProgressBar1.Location)
        f.Close()
    End Sub

    <Fact>
    Public Sub LineCapturesTheInputDevice()
        Feeds(Nothing, Tone(48000))
        Dim f As Form1 = Open("line")
        Assert.EndsWith(" [line]", f.Text)
        Run(f, 1200)
        Assert.InRange(Peak(f), Expected(f, 1000) - 1, Expected(f, 1000) + 1)
        f.Close()
    End Sub

    <Fact>
    Public Sub MinusTwoUsesTheSecondDevice()
        Feeds(Tone(48000) & ";" & Tone(48000, 2000))
        Dim f As Form1 = Open("-2")
        Assert.EndsWith(" 2", f.Text)
        Run(f, 1200)
        Assert.InRange(Peak(f), Expected(f, 2000) - 1, Expected(f, 2000) + 1)
        f.Close()
    End Sub

    <Fact>
    Public Sub WavFilePlaysDrawsAndStopsAtItsEnd()
        Feeds(Nothing)
        Dim f As Form1 = Open(Tone(48000, 1000, 2))
        Assert.EndsWith(" .wav", f.Text)
        Assert.True(f.Button_stop.Enabled)
        ' Waits up to 5000 ms, returning once Start is enabled again, which here comes when the
        ' file's playback ends.
        Pump(5000, Function() f.Button_Start.Enabled)
        Assert.Equal("Stopped", f.Label_stat.Text)
        Assert.InRange(Peak(f), Expected(f, 1000) - 1, Expected(f, 1000) + 1)
        f.Close()
    End Sub

    <Fact>
    Public Sub CaptureStopsAfterFiveSecondsWithoutData()
        Feeds(Nothing)
        Dim f As Form1 = Open()
        f.Button_Start.PerformClick()
        ' Nothing is fed, so no data arrives. The 8000 ms leaves room for the five-second limit,
        ' after which the status reads "stopped" in lower case, unlike the Stop button's
        ' "Stopped".
        Pump(8000, Function() f.Button_Start.Enabled)
        Assert.Equal("stopped", f.Label_stat.Text)
        Assert.False(CScapturer.iscapturing)
        f.Close()
    End Sub

    <Fact>
    Public Sub SettingsAreSavedOnCloseAndReadAtStart()
        Feeds(Nothing)
        Dim f As Form1 = Open()
        f.VScrollBar1.Value = 7
        f.VScrollBar2_offs.Value = 30
        f.Cb_att.Checked = True
        f.Cb_h_average.Checked = True
        f.Cb_H_filter.Checked = True
        f.Cb_v_wide.Checked = True
        Pick(f, 3)
        f.Close()
        ' Saving and reloading makes the new Form1 read the values written on close rather than
        ' ones still held in memory.
        Global.nSpecaz.My.MySettings.Default.Save()
        Global.nSpecaz.My.MySettings.Default.Reload()
        Dim g As New Form1
        g.Show()
        Pump(300)
        Assert.Equal(7, g.VScrollBar1.Value)
        Assert.Equal(30, g.VScrollBar2_offs.Value)
        Assert.True(g.Cb_att.Checked And g.Cb_h_average.Checked And g.Cb_H_filter.Checked And g.Cb_v_wide.Checked)
        Assert.False(g.Cb_h_wide.Checked Or g.Cb_v_average.Checked Or g.CB_v_filter.Checked)
        g.ContextMenuStrip1.Show(g, Point.Empty)
        Assert.True(CType(g.ContextMenuStrip1.Items(3), ToolStripMenuItem).Checked)
        ' Both item 3, the palette picked, and item 0 keep their check marks after the restart.
        Assert.True(CType(g.ContextMenuStrip1.Items(0), ToolStripMenuItem).Checked)
        g.ContextMenuStrip1.Close()
        g.Close()
    End Sub

    <Fact>
    Public Sub ClosingWhileRunningStopsShowsForm3AndReleases()
        Feeds(Nothing)
        Dim f As Form1 = Open(Tone(48000, 1000, 4))
        Pump(500)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        f.Close()
        ' Close does not return until Form3 has shown and its timer has closed it, so it takes at
        ' least about a second.
        Assert.InRange(sw.ElapsedMilliseconds, 900, 5000)
        Assert.True(f.IsDisposed)
        Assert.False(CScapturer.iscapturing)
        ' Starting again after the form has gone leaves nothing capturing.
        CScapturer.starts()
        Assert.False(CScapturer.iscapturing)
    End Sub

    <Fact>
    Public Sub DeviceErrorsGiveTheirMessages()
        Feeds(Tone(22050))
        Assert.Equal("Can't do 22050" & vbCrLf, CScapturer.getdevices())
        Feeds(Tone(48000, channels:=1))
        Assert.StartsWith("Can't use ", CScapturer.getdevices())
        Feeds(";")
        Assert.Equal("no render available", CScapturer.getdevices())
        ' The playback list is unset, which gives one device, while the input list gives none.
        ' With isline set, the missing input device is what gets reported.
        Feeds(Nothing, ";")
        CScapturer.isline = True
        Assert.Equal("no capture available", CScapturer.getdevices())
    End Sub

    <Theory>
    <InlineData(48000)>
    <InlineData(44100)>
    <InlineData(96000)>
    Public Sub EachRateShowsAToneAsAThinLine(ByVal rate As Integer)
        ' A 96000 Hz device opened before leaves no trace.
        Feeds(Tone(96000))
        ' Opening and cleaning up a 96000 Hz device first checks that its state does not carry
        ' over to the rate under test.
        CScapturer.getdevices()
        CScapturer.cleanup()
        Feeds(Tone(rate))
        Dim f As Form1 = Open()
        f.VScrollBar1.Value = 10
        Run(f, 1500)
        Dim bin As Integer = Peak(f)
        Assert.InRange(bin, Expected(f, 1000) - 1, Expected(f, 1000) + 1)
        ' Bins a few away from the tone's stay far below its peak.
        Assert.Equal(255, CInt(f.bm_h.GetPixel(5, 299 - bin).R))
        For Each d As Integer In {-6, -4, 4, 6}
            Assert.InRange(f.bm_h.GetPixel(5, 299 - bin - d).R, 0, 60)
        Next d
        f.Close()
    End Sub

End Class
