' Runs a live spectrum display: each timer tick drains the column queues filled by proc into two
' 300×300 ring bitmaps, coloring each bin through a selectable palette, and the PictureBox paint
' handler unrolls the ring so the newest data sits at one edge. Capture lives in CScapturer, which
' the form starts, stops, sets gain on and polls. A .wav named on the command line is played
' through WasapiOut alongside the capture, and when playback stops the run stops too. Load
' restores settings and arguments. Shown must then run init, makpal, getgain and the proc setup
' before Start is enabled. FormClosing stops everything, releases playback, capture and plans in
' that order, and saves settings.
Imports System.IO
Imports CSCore
Imports CSCore.Codecs
Imports CSCore.SoundOut


Public Class Form1 'nb copy fftw3.dll binary

    ''' <summary>
    ''' Each palette table holds 256 levels by three bytes in R, G, B order, and the tick handlers
    ''' index it by the computed level ix.
    ''' </summary>
    Dim turbo(0 To 255, 0 To 2) As Byte
    Dim fosphor(0 To 255, 0 To 2) As Byte
    Dim viridis(0 To 255, 0 To 2) As Byte
    Dim inferno(0 To 255, 0 To 2) As Byte
    Dim magma(0 To 255, 0 To 2) As Byte
    Dim jet(0 To 255, 0 To 2) As Byte
    Dim binary(0 To 255, 0 To 2) As Byte
    ''' <summary>
    ''' Packed ARGB for a black-to-blue-to-white ramp. Only palette code 10 uses it, and it
    ''' overrides the alpha with ix.
    ''' </summary>
    Dim blue_argb(255) As Int32

    Dim pal(255) As Color
    ''' <summary>
    ''' pali is a black-red-yellow-white ramp as packed ARGB. pal holds the same colors as Color
    ''' values and serves every palette code from 12 upward.
    ''' </summary>
    Dim pali(255) As Int32
    Dim huey(255) As Color

    ''' <summary>
    ''' Both bitmaps are 300×300 rings. bm_h is written one column at a time at xp, and bm_v one row
    ''' at a time at bm_V_y.
    ''' </summary>
    Friend bm_h, bm_v As Bitmap
    Dim res As String
    Dim bm_V_y, xp As Int32
    ''' <summary>
    ''' gate is True while a tick is writing the bitmaps, so Paint skips drawing half-updated
    ''' images.
    ''' </summary>
    Dim gate As Boolean
    Dim fnt As Font
    Dim wfn As String


    Private WithEvents _soundOut As ISoundOut 'nb mustn't keep changing these once set up
    Private _waveSource As IWaveSource      'ditto
    Dim playstopped As Boolean

    Dim ipma As Single
    ''' <summary>
    ''' Level mapping constants: ix = NGAIN2*(NOFF + log10(NGAIN1*power)). Each factor of 10 in
    ''' power moves ix by 102 steps.
    ''' </summary>
    Const NGAIN1 As Single = 10
    Const NGAIN2 As Single = 102
    Const NOFF As Single = 1.5
    ''' <summary>
    ''' norm is the progress bar's designed location and normu is 4 pixels lower; the overload
    ''' jiggle alternates between them.
    ''' </summary>
    Dim norm, normu As Point
    ''' <summary>
    ''' Palette codes for each view. The absolute value picks the palette, and a positive sign makes
    ''' weak levels transparent by using ix as alpha.
    ''' </summary>
    Dim vp, hp As Int32


    Sub makpal()
        Dim f0 As Int32
        ' turbo, viridis, inferno and magma within 2 steps of the published maps, from RRGGBB
        ' knots every K entries; jet, binary and the program's own ramps from their formulas.
        fillramp(turbo, "2f123b3c338d4355c74674f04292ff2eb1f51accd617e2b830f1985bfa6d8dff49adf835ccec32e6d537f8be39fda02ffa7c1fef5910de3d07c62601a914008305007a0403", 12)
        fillramp(viridis, "430053481f71423a8339538b2d698c287e8d1d938a21a7833dbb726acc5ca1da35dbe116fde725", 22)
        fillramp(inferno, "00000207051d190b4134085d480a6b5f126c761b6d8b2167a22d61b73354cb4047dc5037ea6429f47b13fa9404fab012f8c933f0e75ff6fa98fcffa4", 14)
        fillramp(magma, "0000020b0a27241157440e7963187f7f24819e2e7dbd3877dc4667f1605bfb835efca771ffcb8dfaecaefcfdbf", 19)
        For f0 = 0 To 255
            ' fosphor goes black to green to white, since red and blue only start rising once
            ' green saturates at f0=128.
            fosphor(f0, 0) = clip(2 * f0 - 255) : fosphor(f0, 1) = clip(2 * f0) : fosphor(f0, 2) = clip(2 * f0 - 255)
            blue_argb(f0) = Color.FromArgb(clip(2 * f0 - 255), clip(2 * f0 - 255), clip(2 * f0)).ToArgb
            ' Example for f0=100: red=255, green=45, blue=0, an orange on the
            ' black-red-yellow-white ramp.
            pali(f0) = Color.FromArgb(clip(3 * f0), clip(3 * f0 - 255), clip(3 * f0 - 510)).ToArgb
            For c As Int32 = 0 To 2
                ' binary is an inverted grey ramp, so quiet levels draw white.
                binary(f0, c) = 255 - f0
                ' Each jet channel is a triangle centred at f0 = 255*(3-c)/4: blue at 63.75, green
                ' at 127.5, red at 191.25. It is full within about 32 of its centre and zero
                ' beyond about 96. At f0=0 blue gets 127.5, which rounds to 128.
                jet(f0, c) = clip(382.5 - Math.Abs(4 * f0 - 255 * (3 - c)))
            Next c
        Next f0

        For f0 = 0 To 255 'argb int to Color
            pal(f0) = Color.FromArgb(pali(f0))
        Next f0

        Dim red, green, blue As Byte 'huey
        ' Four 64-wide bands: blue rising into green, blue fading out, red rising, then green
        ' rising again. For example, f0=160 gives red 130 and green 255.
        For f0 = 0 To 255
            red = 0 : green = 0 : blue = 0
            If f0 <= 63.75 Then
                blue = 255 : green = f0 * 4
            ElseIf f0 <= 127.5 Then
                blue = (127.5 - f0) * 4 : green = 2 * f0
            ElseIf f0 <= 191.25 Then
                green = 255 : red = (f0 - 127.5) * 4
            Else
                green = (f0 - 191.25) * 4 : red = f0
            End If
            ' f0=0 gives pure blue and f0=255 gives yellow.
            huey(f0) = Color.FromArgb(red, green, blue)
        Next f0
    End Sub

    Function clip(ByVal v As Double) As Byte
        ' Math.Min/Max clamp to 0..255, and the Double result is rounded into the Byte on return,
        ' so 127.5 becomes 128.
        Return Math.Max(0, Math.Min(255, v))
    End Function

    ''' <summary>
    ''' Fills tbl by linear interpolation between RRGGBB knots at 0, K, 2K, ... and 255.
    ''' </summary>
    Sub fillramp(ByVal tbl(,) As Byte, ByVal knots As String, ByVal K As Int32)
        ' Each knot takes six hex characters, so the string length must be a multiple of six; n is
        ' the knot count.
        Dim n As Int32 = knots.Length \ 6
        For f0 As Int32 = 0 To 255
            ' Clamping i to n-2 keeps knot i+1 inside the string. For example, with K=22 and
            ' f0=50, i=2 and t=(50-44)/22≈0.27.
            Dim i As Int32 = Math.Min(f0 \ K, n - 2)
            ' A segment spans i*K to i*K+K, with its end capped at 255 so the final segment
            ' finishes on entry 255.
            Dim t As Double = (f0 - i * K) / (Math.Min(i * K + K, 255) - i * K)
            For c As Int32 = 0 To 2
                ' Channel c sits at characters c*2..c*2+1 of the knot and is parsed as base-16.
                Dim v0 As Int32 = Convert.ToInt32(knots.Substring(i * 6 + c * 2, 2), 16)
                Dim v1 As Int32 = Convert.ToInt32(knots.Substring(i * 6 + 6 + c * 2, 2), 16)
                tbl(f0, c) = CByte(v0 + (v1 - v0) * t)
            Next c
        Next f0
    End Sub

    Sub init()
        If WasapiOut.IsSupportedOnCurrentPlatform Then
            ' getdevices returns an empty string on success or an error text, which init checks
            ' below.
            res = CScapturer.getdevices
            If CScapturer.usesecond Then Text = Text & " 2"
        Else
            res = "No WASAPI available"
        End If
        ' A non-empty res holds the error text. The Start click and Form1_Shown test it too, so
        ' nothing runs without a device.
        If res <> "" Then
            MessageBox.Show(res, "Error", MessageBoxButtons.OK)
            ' Application.Exit only queues shutdown, so Form1_Shown still checks res itself before
            ' building anything.
            Application.Exit()
        End If
    End Sub

    Private Sub Button_Start_Click(sender As Object, e As EventArgs) Handles Button_Start.Click
        If res <> "" Then Exit Sub
        ' Several boxes are worded the opposite way to the proc flags they drive, hence the Not on
        ' Vslow, FastH and both Wide boxes. All flags are copied before capture starts.
        proc.fastV = Not Cb_Vslow.Checked
        proc.slowH = Not Cb_FastH.Checked
        proc.filt_h = Cb_H_filter.Checked
        proc.filt_v = CB_v_filter.Checked
        proc.ave_v = Cb_v_average.Checked
        proc.ave_h = Cb_h_average.Checked
        proc.vis5 = Not Cb_v_wide.Checked
        proc.his5 = Not Cb_h_wide.Checked
        CScapturer.starts()
        Timer1.Start()
        Label_stat.Text = "Started"
        Button_Start.Enabled = False
        Button_stop.Enabled = True
        ' startplay clears wfn if it failed, so this branch only touches a _soundOut that was set
        ' up. Setting Position to 0 restarts the file in step with the capture.
        If wfn <> "" Then
            playstopped = False
            _waveSource.Position = 0
            _soundOut.Play()
        End If
    End Sub

    Private Sub Button_stop_Click(sender As Object, e As EventArgs) Handles Button_stop.Click
        If wfn <> "" AndAlso Not IsNothing(_soundOut) Then
            ' Skipped when playback has already ended, because the Stopped handler set playstopped
            ' before clicking this button.
            If Not playstopped Then _soundOut.Stop()
        End If
        CScapturer.stopp()
        Timer1.Enabled = False
        Button_Start.Enabled = True
        Button_stop.Enabled = False
        ProgressBar1.Value = 0
        Label_stat.Text = "Stopped"
        ' Puts the level bar back in case the stop landed mid-jiggle at normu.
        ProgressBar1.Location = norm
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ProgressBar1.Value = 0
        Timer1.Enabled = False
        ' A Stop button that is still enabled means a run is active, so it is stopped through the
        ' normal path before teardown.
        If Button_stop.Enabled Then
            Button_stop.PerformClick()
            Label_stat.Text = "Exit"
            Form3.ShowDialog()
        ElseIf CScapturer.iscapturing Then
            CScapturer.stopp()
        End If
        ' Teardown runs playback first, then capture, then proc's plans.
        playcleanup()
        CScapturer.cleanup()
        proc.destroy_plans()
        My.Settings.gn = VScrollBar1.Value
        My.Settings.ofs = VScrollBar2_offs.Value
        My.Settings.hp = hp
        My.Settings.vp = vp
        My.Settings.acb = Cb_att.Checked
        ' Horizontal options are packed as bits: 8 Fast, 4 average, 2 wide, 1 filter. Fast plus
        ' filter, for example, saves 9. Form1_Load unpacks the same layout.
        Dim vb As Int32 = 0
        If Cb_FastH.Checked Then vb = 8
        If Cb_h_average.Checked Then vb += 4
        If Cb_h_wide.Checked Then vb += 2
        If Cb_H_filter.Checked Then vb += 1
        My.Settings.hst = vb
        vb = 0
        ' The vertical word uses bits 4, 2 and 1 only; Cb_Vslow is not saved.
        If Cb_v_average.Checked Then vb = 4
        If Cb_v_wide.Checked Then vb += 2
        If CB_v_filter.Checked Then vb += 1
        My.Settings.vst = vb
    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        If gate Then Exit Sub
        Dim g1 As Graphics = e.Graphics
        Dim rs As Rectangle
        Dim x1, y1 As Single
        If RB_Vert.Checked Then
            x1 = 0 : y1 = 0
            ' bm_V_y is the newest row. Rows bm_V_y..299 are drawn first at the top, then rows
            ' 0..bm_V_y-1 below. With bm_V_y=100, rows 100..299 land at y 0..199, so the display
            ' scrolls downward with the newest row on top.
            rs.X = 0 : rs.Y = bm_V_y
            rs.Width = 300 : rs.Height = 300 - bm_V_y
            If rs.Height > 0 Then g1.DrawImage(bm_v, x1, y1, rs, GraphicsUnit.Pixel)
            x1 = 0 : y1 = rs.Height
            rs.X = 0 : rs.Y = 0
            rs.Width = 300 : rs.Height = bm_V_y
            If rs.Height > 0 Then g1.DrawImage(bm_v, x1, y1, rs, GraphicsUnit.Pixel)

            If Cb_marker.Checked Then
                ' Axis labels for the left edge, middle and right edge: 300 bins from start_v,
                ' each step_v wide. start_v=0 with step_v=10 gives 0, 1500 and 3000.
                Dim dat1 As Int32 = proc.start_v * proc.step_v
                Dim dat2 As Int32 = (300 + proc.start_v) * proc.step_v
                g1.DrawString(dat1.ToString, fnt, Brushes.White, 10, 10)
                g1.DrawString(((dat1 + dat2) / 2).ToString, fnt, Brushes.White, 140, 10)
                g1.DrawString(dat2.ToString, fnt, Brushes.White, 260, 10)
            End If
        Else
            x1 = 0 : y1 = 0
            ' xp is the next column to write, so columns xp..299 (the oldest) go at the left and
            ' 0..xp-1 follow. The newest column ends at the right edge.
            rs.X = xp : rs.Y = 0
            rs.Width = 300 - xp : rs.Height = 301
            If rs.Width > 0 Then g1.DrawImage(bm_h, x1, y1, rs, GraphicsUnit.Pixel)
            x1 = 300 - xp : y1 = 0
            rs.X = 0 : rs.Y = 0
            rs.Width = xp : rs.Height = 301
            If rs.Width > 0 Then g1.DrawImage(bm_h, x1, y1, rs, GraphicsUnit.Pixel)

            If Cb_marker.Checked Then
                Dim dat1 As Int32 = proc.start_h * proc.step_h
                Dim dat2 As Int32 = (300 + proc.start_h) * proc.step_h
                ' The same three values, placed top, middle and bottom because bin 0 is drawn at
                ' the bottom row.
                g1.DrawString(dat2.ToString, fnt, Brushes.White, 260, 10)
                g1.DrawString(((dat1 + dat2) / 2).ToString, fnt, Brushes.White, 260, 140)
                g1.DrawString(dat1.ToString, fnt, Brushes.White, 260, 280)
            End If
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The bitmap size of 300 matches the hard-coded 300s in Paint and the tick handlers.
        bm_h = New Bitmap(300, 300) : bm_v = New Bitmap(300, 300)
        fnt = New Font(FontFamily.GenericSansSerif, 8)
        norm = ProgressBar1.Location : normu = norm + New Size(0, 4)
        hp = My.Settings.hp : vp = My.Settings.vp
        VScrollBar1.Value = My.Settings.gn
        VScrollBar2_offs.Value = My.Settings.ofs
        Cb_att.Checked = My.Settings.acb
        Dim ival As Int32 = My.Settings.hst
        ' Fast, checked in the designer, follows its bit. The other lines only check a box, since
        ' the rest start unchecked.
        Cb_FastH.Checked = (ival And 8) <> 0
        If (ival And 4) <> 0 Then Cb_h_average.Checked = True
        If (ival And 2) <> 0 Then Cb_h_wide.Checked = True
        If (ival And 1) <> 0 Then Cb_H_filter.Checked = True
        ival = My.Settings.vst
        If (ival And 4) <> 0 Then Cb_v_average.Checked = True
        If (ival And 2) <> 0 Then Cb_v_wide.Checked = True
        If (ival And 1) <> 0 Then CB_v_filter.Checked = True

        ' Arguments are compared in lower case, and the last one containing ".wav" wins.
        For Each argument As String In My.Application.CommandLineArgs()
            If argument.ToLower = "line" Then CScapturer.isline = True
            If argument.ToLower = "-2" Then CScapturer.usesecond = True
            If argument.ToLower.Contains(".wav") Then wfn = argument.ToLower
        Next

        If wfn <> "" Then ' cmline for existing .wav file
            If File.Exists(wfn) Then
                ' Starting at Length-3 takes the last four characters.
                If Mid(wfn, wfn.Length - 3) = ".wav" Then
                    ' A usable file clears the line and second-device flags before init reads
                    ' usesecond.
                    CScapturer.isline = False
                    CScapturer.usesecond = False
                Else
                    wfn = ""
                End If
            Else
                wfn = ""
            End If
        End If
        If CScapturer.isline Then Text = Text & " [line]"
    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        init()
        If res <> "" Then Exit Sub
        ' Palettes must be filled before the first tick indexes them, and the gain must be pushed
        ' into CScapturer before Start.
        makpal()
        getgain()
        proc.createw()
        proc.create_plans()
        Button_Start.Enabled = True
        If wfn <> "" Then 'automate
            Text = Text & " .wav"
            ' Playback starts here, and the Start click then rewinds it to 0 as capture begins.
            startplay()
            Button_Start.PerformClick()
        End If
    End Sub

    Sub startplay()
        Try
            _waveSource = CodecFactory.Instance.GetCodec(wfn)
            _soundOut = New WasapiOut()
            _soundOut.Initialize(_waveSource)
            _soundOut.Play()
        Catch ex As Exception
            ' Any failure opening or playing the file turns wfn off, so the rest of the program
            ' runs as a plain capture.
            wfn = ""
        End Try
    End Sub

    Sub playcleanup()
        If Not IsNothing(_soundOut) Then
            ' The output is disposed before the source it was initialized with.
            _soundOut.Dispose()
            _soundOut = Nothing
        End If
        If Not IsNothing(_waveSource) Then
            _waveSource.Dispose()
            _waveSource = Nothing
        End If
    End Sub

    Private Sub _soundOut_Stopped(sender As Object, e As PlaybackStoppedEventArgs) Handles _soundOut.Stopped
        playstopped = True
        ' Ending the file stops the whole run, not just playback.
        Button_stop.PerformClick()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' p counts the remaining steps of the overload jiggle and keeps its value across ticks.
        Static p As UInteger
        ' The timer is stopped for the whole handler and restarted at the end, so ticks cannot
        ' overlap however long the drain takes.
        Timer1.Stop()
        gate = True
        If CScapturer.checkdec Then
            If CScapturer.is96 Then CScapturer.dec96() Else CScapturer.dec2()
            proc.u()
        End If

        Dim dat As Byte(,) = Nothing
        Dim cmp As Boolean = False
        Dim xoff As Single = VScrollBar2_offs.Value
        ' Takes item 1 of the queue and removes it, until empty, so every queued column is drawn
        ' this tick. Each column needs at most 300 bins to fit the bitmap height.
        While proc.magcol_H.Count > 0
            If proc.magcol_H.Count > 0 Then
                Dim mr() As Single = proc.magcol_H(1)
                cmp = True
                For ff As Int32 = 0 To mr.Length - 1
                    Dim xs As Single = mr(ff) * mr(ff)
                    Dim cl As Color
                    If xs = 0 Then
                        cl = Color.Black
                    Else
                        ' Worked values: a magnitude of 1 gives power 1 and 102*(1.5+1)=255, full
                        ' scale. The level reaches 0 at power 10^-2.5, about magnitude 0.056, so
                        ' the scale covers 2.5 decades of power. The offset scrollbar value is
                        ' then subtracted.
                        xs = NGAIN2 * (NOFF + Math.Log10(xs * NGAIN1))
                        Dim ix As Int32 = Int(xs)
                        ix -= xoff
                        If ix < 1 Then ix = 0
                        If ix > 255 Then ix = 255
                        dat = Nothing
                        ' Codes 0 and 1 both use turbo. Codes 8–11 build the color directly;
                        ' anything else falls to pal.
                        Select Case Math.Abs(hp)
                            Case 0, 1
                                dat = turbo
                            Case 2
                                dat = fosphor
                            Case 3
                                dat = viridis
                            Case 4
                                dat = inferno
                            Case 5
                                dat = magma
                            Case 6
                                dat = jet
                            Case 7
                                dat = binary
                            Case 8
                                cl = Color.FromArgb(ix, ix, ix)
                            Case 9
                                cl = Color.FromArgb(ix >> 3, ix, ix >> 3)
                            Case 10
                                cl = Color.FromArgb(blue_argb(ix))
                                cl = Color.FromArgb(ix, cl)
                            Case 11
                                cl = huey(ix)
                            Case Else
                                cl = pal(ix)
                        End Select
                        ' Table palettes (codes below 8) are looked up here, after the Select has
                        ' chosen dat.
                        If Math.Abs(hp) < 8 Then cl = Color.FromArgb(dat(ix, 0), dat(ix, 1), dat(ix, 2))
                        ' A positive code sets alpha to the level, so quiet bins fade toward the
                        ' picture box background; a negative code keeps them opaque.
                        If hp > 0 Then cl = Color.FromArgb(ix, cl)
                    End If
                    ' Frequency bin ff is plotted upward from the bottom row.
                    bm_h.SetPixel(xp, 299 - ff, cl)
                Next ff
                proc.magcol_H.Remove(1)
                xp += 1
                If xp >= 300 Then xp = 0
            End If
        End While

        While proc.magcol_V.Count > 0
            If proc.magcol_V.Count > 0 Then
                Dim mr() As Single = proc.magcol_V(1)
                ' The row index steps back before writing, wrapping 0 to 299, which keeps bm_V_y
                ' pointing at the newest row for Paint.
                bm_V_y -= 1
                If bm_V_y < 0 Then bm_V_y = 299
                cmp = True
                For ff As Int32 = 0 To mr.Length - 1
                    Dim xs As Single = mr(ff) * mr(ff)
                    Dim cl As Color
                    If xs = 0 Then
                        cl = Color.Black
                    Else
                        xs = NGAIN2 * (NOFF + Math.Log10(xs * NGAIN1))
                        Dim ix As Int32 = Int(xs)
                        ix -= xoff
                        If ix < 1 Then ix = 0
                        If ix > 255 Then ix = 255
                        dat = Nothing
                        ' Same mapping as the horizontal view, driven by vp.
                        Select Case Math.Abs(vp)
                            Case 0, 1
                                dat = turbo
                            Case 2
                                dat = fosphor
                            Case 3
                                dat = viridis
                            Case 4
                                dat = inferno
                            Case 5
                                dat = magma
                            Case 6
                                dat = jet
                            Case 7
                                dat = binary
                            Case 8
                                cl = Color.FromArgb(ix, ix, ix)
                            Case 9
                                cl = Color.FromArgb(ix >> 3, ix, ix >> 3)
                            Case 10
                                cl = Color.FromArgb(blue_argb(ix))
                                cl = Color.FromArgb(ix, cl)
                            Case 11
                                cl = huey(ix)
                            Case Else
                                cl = pal(ix)
                        End Select
                        If Math.Abs(vp) < 8 Then cl = Color.FromArgb(dat(ix, 0), dat(ix, 1), dat(ix, 2))
                        If vp > 0 Then cl = Color.FromArgb(ix, cl)
                    End If
                    bm_v.SetPixel(ff, bm_V_y, cl)
                Next ff
                proc.magcol_V.Remove(1)
            End If
        End While
        gate = False
        Dim ipmf As Int32 = 0
        If cmp Then 'something new so update bar
            ' Exponential average, 80% old and 20% new, of the capture's latest peak.
            ipma = ipma * 0.8 + CScapturer.maxx * 0.2
            ' 50*(3+log10) puts 0.001 at 0 and 0.1 at 100, so 0.01 reads 50. Anything at or above
            ' 0.1 is clipped to 100 and triggers the jiggle.
            If ipma > 0 Then ipmf = 50 * (3 + Math.Log10(ipma))
            If ipmf > 100 Then
                ipmf = 100
                If p = 0 Then p = 4
            ElseIf ipmf < 0 Then
                ipmf = 0
            End If
            ProgressBar1.Value = ipmf

            If p > 0 Then
                p -= 1
                ' Starting at p=4, the bar is drawn at normu, norm, normu, then norm on successive
                ' ticks with new data, finishing in place.
                If p And 1 Then ProgressBar1.Location = normu Else ProgressBar1.Location = norm
            End If
            PictureBox1.Invalidate()

        ElseIf CScapturer.capstopped Then
            CScapturer.iscapturing = False
            CScapturer.capstopped = False
            Button_stop.PerformClick()
            Label_stat.Text = "stopped"
        ElseIf CScapturer.iscapturing Then
            Label_stat.Text = "listening"
        End If
        Timer1.Start()
    End Sub

    Private Sub RB_Vert_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Vert.CheckedChanged
        ' The wide flags are refreshed on every view switch; the lines after it swap which control
        ' group and offset scrollbar are shown.
        proc.vis5 = Not Cb_v_wide.Checked
        proc.his5 = Not Cb_h_wide.Checked
        GroupBoxV.Visible = RB_Vert.Checked
        VScrollBar_H.Visible = Not RB_Vert.Checked
        GroupBoxH.Visible = Not RB_Vert.Checked
        HScrollBar_V.Visible = RB_Vert.Checked
    End Sub

    Private Sub CB_left_CheckedChanged(sender As Object, e As EventArgs) Handles CB_left.CheckedChanged
        CScapturer.useleft = CB_left.Checked
    End Sub

    Private Sub HScrollBar_V_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar_V.ValueChanged
        ' The slider is negated before it becomes vert_off, unlike the horizontal offset below.
        proc.vert_off = -HScrollBar_V.Value
    End Sub

    Private Sub VScrollBar_H_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar_H.ValueChanged
        proc.horiz_off = VScrollBar_H.Value
    End Sub

    Private Sub Cb_v_wide_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_v_wide.CheckedChanged
        proc.vis5 = Not Cb_v_wide.Checked
    End Sub

    Private Sub Cb_h_wide_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_h_wide.CheckedChanged
        proc.his5 = Not Cb_h_wide.Checked
    End Sub

    Private Sub Cb_att_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_att.CheckedChanged
        getgain()
    End Sub

    Private Sub Cb_v_average_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_v_average.CheckedChanged
        proc.ave_v = Cb_v_average.Checked
    End Sub

    Private Sub Cb_h_average_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_h_average.CheckedChanged
        proc.ave_h = Cb_h_average.Checked
    End Sub

    Private Sub ContextMenuStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        Dim coll As ToolStripItemCollection = ContextMenuStrip1.Items
        Dim index As Int32 = coll.IndexOf(e.ClickedItem)
        If index >= 0 Then
            If index = 0 Then 'bright up 
                ' Item 0 flips the sign of the current view's code, toggling alpha fading without
                ' changing the palette.
                If RB_Vert.Checked Then vp = -vp Else hp = -hp
                Exit Sub
            End If

            If RB_Vert.Checked Then
                ' Items from 1 up set the palette code to their index and keep the current sign. A
                ' code of 0 counts as negative here.
                If vp > 0 Then vp = index Else vp = -index
            Else
                If hp > 0 Then hp = index Else hp = -index
            End If
        End If
    End Sub

    Private Sub ContextMenuStrip1_MouseLeave(sender As Object, e As EventArgs) Handles ContextMenuStrip1.MouseLeave
        ContextMenuStrip1.Close()
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim coll As ToolStripItemCollection = ContextMenuStrip1.Items
        Dim nitems, ci, cin As Int32
        nitems = coll.Count
        If RB_Vert.Checked Then ci = vp Else ci = hp
        cin = ci
        If cin < 0 Then cin = -ci

        For f0 As Int32 = 0 To nitems - 1
            ' Every item is cast to ToolStripMenuItem, so the menu must hold only that type.
            Dim clitem As ToolStripMenuItem = CType(coll(f0), ToolStripMenuItem)
            If f0 = 0 Then 'bright up negative
                ' Item 0 shows as checked when fading is off (negative code), and the item whose
                ' index equals the absolute code is checked as the current palette.
                If ci < 0 Then clitem.Checked = True Else clitem.Checked = False
            Else
                If f0 = cin Then
                    clitem.Checked = True
                Else
                    clitem.Checked = False
                End If
            End If
        Next
    End Sub

    Private Sub VScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles VScrollBar1.ValueChanged
        getgain()
    End Sub

    Sub getgain()
        Dim attg As Single = 0
        ' The attenuate box takes 20 dB off the slider value.
        If Cb_att.Checked Then attg = -20
        attg = attg + VScrollBar1.Value

        Dim neg As Boolean = False

        If attg < 0 Then neg = True

        Dim ipv As Single = Math.Abs(attg / 20)
        ' ipv = 10^(|dB|/20), inverted for negative dB, which equals 10^(dB/20). A slider of 6
        ' with attenuation gives -14 dB and about 0.2.
        ipv = 10 ^ ipv
        If neg Then CScapturer.gn = 1 / ipv Else CScapturer.gn = ipv
    End Sub

    Private Sub Cb_H_filter_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_H_filter.CheckedChanged
        proc.filt_h = Cb_H_filter.Checked
    End Sub

    Private Sub CB_v_filter_CheckedChanged(sender As Object, e As EventArgs) Handles CB_v_filter.CheckedChanged
        proc.filt_v = CB_v_filter.Checked
    End Sub

    Private Sub Cb_FastH_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_FastH.CheckedChanged
        proc.slowH = Not Cb_FastH.Checked
    End Sub

    Private Sub Cb_Vslow_CheckedChanged(sender As Object, e As EventArgs) Handles Cb_Vslow.CheckedChanged
        proc.fastV = Not Cb_Vslow.Checked
    End Sub

End Class
