<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button_Start = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.CB_left = New System.Windows.Forms.CheckBox()
        Me.GroupBoxH = New System.Windows.Forms.GroupBox()
        Me.Cb_FastH = New System.Windows.Forms.CheckBox()
        Me.Cb_H_filter = New System.Windows.Forms.CheckBox()
        Me.Cb_h_average = New System.Windows.Forms.CheckBox()
        Me.Cb_h_wide = New System.Windows.Forms.CheckBox()
        Me.GroupBoxV = New System.Windows.Forms.GroupBox()
        Me.Cb_Vslow = New System.Windows.Forms.CheckBox()
        Me.Cb_v_average = New System.Windows.Forms.CheckBox()
        Me.Cb_v_wide = New System.Windows.Forms.CheckBox()
        Me.CB_v_filter = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RB_Vert = New System.Windows.Forms.RadioButton()
        Me.RB_Horiz = New System.Windows.Forms.RadioButton()
        Me.Button_stop = New System.Windows.Forms.Button()
        Me.Label_stat = New System.Windows.Forms.Label()
        Me.VScrollBar_H = New System.Windows.Forms.VScrollBar()
        Me.HScrollBar_V = New System.Windows.Forms.HScrollBar()
        Me.VScrollBar2_offs = New System.Windows.Forms.VScrollBar()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cb_att = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Cb_marker = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBoxH.SuspendLayout()
        Me.GroupBoxV.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Start
        '
        Me.Button_Start.Enabled = False
        Me.Button_Start.Location = New System.Drawing.Point(10, 13)
        Me.Button_Start.Name = "Button_Start"
        Me.Button_Start.Size = New System.Drawing.Size(57, 23)
        Me.Button_Start.TabIndex = 22
        Me.Button_Start.Text = "Start"
        Me.Button_Start.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox1.Location = New System.Drawing.Point(129, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(300, 300)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem0, Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowCheckMargin = True
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(148, 290)
        '
        'ToolStripMenuItem0
        '
        Me.ToolStripMenuItem0.Name = "ToolStripMenuItem0"
        Me.ToolStripMenuItem0.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem0.Text = "Bright Up"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem1.Text = "turbo"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem2.Text = "phosphor"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem3.Text = "viridis"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem4.Text = "inferno"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem5.Text = "magma"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem6.Text = "jet"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem7.Text = "binary"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem8.Text = "Gray"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem9.Text = "Green"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem10.Text = "Blue"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem11.Text = "Huey"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem12.Text = "pali"
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'VScrollBar1
        '
        Me.VScrollBar1.LargeChange = 2
        Me.VScrollBar1.Location = New System.Drawing.Point(59, 19)
        Me.VScrollBar1.Maximum = 25
        Me.VScrollBar1.Minimum = -25
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 168)
        Me.VScrollBar1.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.VScrollBar1, "Gain")
        '
        'CB_left
        '
        Me.CB_left.AutoSize = True
        Me.CB_left.Location = New System.Drawing.Point(7, 19)
        Me.CB_left.Name = "CB_left"
        Me.CB_left.Size = New System.Drawing.Size(44, 17)
        Me.CB_left.TabIndex = 13
        Me.CB_left.Text = "Left"
        Me.CB_left.UseVisualStyleBackColor = True
        '
        'GroupBoxH
        '
        Me.GroupBoxH.Controls.Add(Me.Cb_FastH)
        Me.GroupBoxH.Controls.Add(Me.Cb_H_filter)
        Me.GroupBoxH.Controls.Add(Me.Cb_h_average)
        Me.GroupBoxH.Controls.Add(Me.Cb_h_wide)
        Me.GroupBoxH.Location = New System.Drawing.Point(12, 75)
        Me.GroupBoxH.Name = "GroupBoxH"
        Me.GroupBoxH.Size = New System.Drawing.Size(87, 106)
        Me.GroupBoxH.TabIndex = 4
        Me.GroupBoxH.TabStop = False
        Me.GroupBoxH.Text = "Horiz"
        '
        'Cb_FastH
        '
        Me.Cb_FastH.AutoSize = True
        Me.Cb_FastH.Checked = True
        Me.Cb_FastH.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cb_FastH.Location = New System.Drawing.Point(6, 85)
        Me.Cb_FastH.Name = "Cb_FastH"
        Me.Cb_FastH.Size = New System.Drawing.Size(46, 17)
        Me.Cb_FastH.TabIndex = 8
        Me.Cb_FastH.Text = "Fast"
        Me.ToolTip1.SetToolTip(Me.Cb_FastH, "Check for Beacon Text")
        Me.Cb_FastH.UseVisualStyleBackColor = True
        '
        'Cb_H_filter
        '
        Me.Cb_H_filter.AutoSize = True
        Me.Cb_H_filter.Location = New System.Drawing.Point(6, 62)
        Me.Cb_H_filter.Name = "Cb_H_filter"
        Me.Cb_H_filter.Size = New System.Drawing.Size(48, 17)
        Me.Cb_H_filter.TabIndex = 7
        Me.Cb_H_filter.Text = "Filter"
        Me.Cb_H_filter.UseVisualStyleBackColor = True
        '
        'Cb_h_average
        '
        Me.Cb_h_average.AutoSize = True
        Me.Cb_h_average.Location = New System.Drawing.Point(6, 39)
        Me.Cb_h_average.Name = "Cb_h_average"
        Me.Cb_h_average.Size = New System.Drawing.Size(66, 17)
        Me.Cb_h_average.TabIndex = 6
        Me.Cb_h_average.Text = "Average"
        Me.Cb_h_average.UseVisualStyleBackColor = True
        '
        'Cb_h_wide
        '
        Me.Cb_h_wide.AutoSize = True
        Me.Cb_h_wide.Location = New System.Drawing.Point(6, 16)
        Me.Cb_h_wide.Name = "Cb_h_wide"
        Me.Cb_h_wide.Size = New System.Drawing.Size(62, 17)
        Me.Cb_h_wide.TabIndex = 5
        Me.Cb_h_wide.Text = "Expand"
        Me.ToolTip1.SetToolTip(Me.Cb_h_wide, "Zoom")
        Me.Cb_h_wide.UseVisualStyleBackColor = True
        '
        'GroupBoxV
        '
        Me.GroupBoxV.Controls.Add(Me.Cb_Vslow)
        Me.GroupBoxV.Controls.Add(Me.Cb_v_average)
        Me.GroupBoxV.Controls.Add(Me.Cb_v_wide)
        Me.GroupBoxV.Controls.Add(Me.CB_v_filter)
        Me.GroupBoxV.Location = New System.Drawing.Point(12, 75)
        Me.GroupBoxV.Name = "GroupBoxV"
        Me.GroupBoxV.Size = New System.Drawing.Size(87, 112)
        Me.GroupBoxV.TabIndex = 8
        Me.GroupBoxV.TabStop = False
        Me.GroupBoxV.Text = "Vert"
        Me.GroupBoxV.Visible = False
        '
        'Cb_Vslow
        '
        Me.Cb_Vslow.AutoSize = True
        Me.Cb_Vslow.Checked = True
        Me.Cb_Vslow.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cb_Vslow.Location = New System.Drawing.Point(6, 85)
        Me.Cb_Vslow.Name = "Cb_Vslow"
        Me.Cb_Vslow.Size = New System.Drawing.Size(49, 17)
        Me.Cb_Vslow.TabIndex = 12
        Me.Cb_Vslow.Text = "Slow"
        Me.ToolTip1.SetToolTip(Me.Cb_Vslow, "Check for pic2wf")
        Me.Cb_Vslow.UseVisualStyleBackColor = True
        '
        'Cb_v_average
        '
        Me.Cb_v_average.AutoSize = True
        Me.Cb_v_average.Location = New System.Drawing.Point(6, 39)
        Me.Cb_v_average.Name = "Cb_v_average"
        Me.Cb_v_average.Size = New System.Drawing.Size(66, 17)
        Me.Cb_v_average.TabIndex = 10
        Me.Cb_v_average.Text = "Average"
        Me.Cb_v_average.UseVisualStyleBackColor = True
        '
        'Cb_v_wide
        '
        Me.Cb_v_wide.AutoSize = True
        Me.Cb_v_wide.Location = New System.Drawing.Point(6, 16)
        Me.Cb_v_wide.Name = "Cb_v_wide"
        Me.Cb_v_wide.Size = New System.Drawing.Size(62, 17)
        Me.Cb_v_wide.TabIndex = 9
        Me.Cb_v_wide.Text = "Expand"
        Me.ToolTip1.SetToolTip(Me.Cb_v_wide, "Zoom")
        Me.Cb_v_wide.UseVisualStyleBackColor = True
        '
        'CB_v_filter
        '
        Me.CB_v_filter.AutoSize = True
        Me.CB_v_filter.Location = New System.Drawing.Point(6, 62)
        Me.CB_v_filter.Name = "CB_v_filter"
        Me.CB_v_filter.Size = New System.Drawing.Size(48, 17)
        Me.CB_v_filter.TabIndex = 11
        Me.CB_v_filter.Text = "Filter"
        Me.CB_v_filter.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB_Vert)
        Me.GroupBox1.Controls.Add(Me.RB_Horiz)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(87, 66)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Scroll"
        '
        'RB_Vert
        '
        Me.RB_Vert.AutoSize = True
        Me.RB_Vert.Location = New System.Drawing.Point(7, 42)
        Me.RB_Vert.Name = "RB_Vert"
        Me.RB_Vert.Size = New System.Drawing.Size(44, 17)
        Me.RB_Vert.TabIndex = 3
        Me.RB_Vert.Text = "Vert"
        Me.RB_Vert.UseVisualStyleBackColor = True
        '
        'RB_Horiz
        '
        Me.RB_Horiz.AutoSize = True
        Me.RB_Horiz.Checked = True
        Me.RB_Horiz.Location = New System.Drawing.Point(7, 19)
        Me.RB_Horiz.Name = "RB_Horiz"
        Me.RB_Horiz.Size = New System.Drawing.Size(49, 17)
        Me.RB_Horiz.TabIndex = 2
        Me.RB_Horiz.TabStop = True
        Me.RB_Horiz.Text = "Horiz"
        Me.RB_Horiz.UseVisualStyleBackColor = True
        '
        'Button_stop
        '
        Me.Button_stop.Enabled = False
        Me.Button_stop.Location = New System.Drawing.Point(10, 42)
        Me.Button_stop.Name = "Button_stop"
        Me.Button_stop.Size = New System.Drawing.Size(57, 23)
        Me.Button_stop.TabIndex = 23
        Me.Button_stop.Text = "Stop"
        Me.Button_stop.UseVisualStyleBackColor = True
        '
        'Label_stat
        '
        Me.Label_stat.AutoSize = True
        Me.Label_stat.Location = New System.Drawing.Point(17, 72)
        Me.Label_stat.Name = "Label_stat"
        Me.Label_stat.Size = New System.Drawing.Size(41, 13)
        Me.Label_stat.TabIndex = 12
        Me.Label_stat.Text = "Wating"
        '
        'VScrollBar_H
        '
        Me.VScrollBar_H.Location = New System.Drawing.Point(109, 92)
        Me.VScrollBar_H.Minimum = -100
        Me.VScrollBar_H.Name = "VScrollBar_H"
        Me.VScrollBar_H.Size = New System.Drawing.Size(17, 123)
        Me.VScrollBar_H.SmallChange = 10
        Me.VScrollBar_H.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.VScrollBar_H, "Adjust Centre Frequency")
        '
        'HScrollBar_V
        '
        Me.HScrollBar_V.Location = New System.Drawing.Point(211, 321)
        Me.HScrollBar_V.Minimum = -100
        Me.HScrollBar_V.Name = "HScrollBar_V"
        Me.HScrollBar_V.Size = New System.Drawing.Size(123, 17)
        Me.HScrollBar_V.SmallChange = 10
        Me.HScrollBar_V.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.HScrollBar_V, "Adjust Centre Frequency")
        Me.HScrollBar_V.Visible = False
        '
        'VScrollBar2_offs
        '
        Me.VScrollBar2_offs.LargeChange = 20
        Me.VScrollBar2_offs.Location = New System.Drawing.Point(19, 19)
        Me.VScrollBar2_offs.Maximum = 200
        Me.VScrollBar2_offs.Name = "VScrollBar2_offs"
        Me.VScrollBar2_offs.Size = New System.Drawing.Size(17, 168)
        Me.VScrollBar2_offs.SmallChange = 5
        Me.VScrollBar2_offs.TabIndex = 19
        Me.ToolTip1.SetToolTip(Me.VScrollBar2_offs, "Offset" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(noise reject)")
        Me.VScrollBar2_offs.Value = 2
        '
        'Cb_att
        '
        Me.Cb_att.AutoSize = True
        Me.Cb_att.Location = New System.Drawing.Point(6, 42)
        Me.Cb_att.Name = "Cb_att"
        Me.Cb_att.Size = New System.Drawing.Size(39, 17)
        Me.Cb_att.TabIndex = 14
        Me.Cb_att.Text = "Att"
        Me.Cb_att.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CB_left)
        Me.GroupBox2.Controls.Add(Me.Cb_att)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 247)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(87, 65)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Audio Input"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.VScrollBar2_offs)
        Me.GroupBox3.Controls.Add(Me.VScrollBar1)
        Me.GroupBox3.Location = New System.Drawing.Point(446, 42)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(95, 193)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button_Start)
        Me.GroupBox4.Controls.Add(Me.Button_stop)
        Me.GroupBox4.Controls.Add(Me.Label_stat)
        Me.GroupBox4.Location = New System.Drawing.Point(455, 241)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(86, 97)
        Me.GroupBox4.TabIndex = 21
        Me.GroupBox4.TabStop = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.SystemColors.Control
        Me.ProgressBar1.Location = New System.Drawing.Point(446, 13)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(95, 23)
        Me.ProgressBar1.TabIndex = 21
        '
        'Cb_marker
        '
        Me.Cb_marker.AutoSize = True
        Me.Cb_marker.Location = New System.Drawing.Point(129, 321)
        Me.Cb_marker.Name = "Cb_marker"
        Me.Cb_marker.Size = New System.Drawing.Size(59, 17)
        Me.Cb_marker.TabIndex = 16
        Me.Cb_marker.Text = "Marker"
        Me.Cb_marker.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 347)
        Me.Controls.Add(Me.Cb_marker)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.HScrollBar_V)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.VScrollBar_H)
        Me.Controls.Add(Me.GroupBoxV)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBoxH)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(569, 385)
        Me.MinimumSize = New System.Drawing.Size(569, 385)
        Me.Name = "Form1"
        Me.Text = "nSpecaz ver 1.0"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBoxH.ResumeLayout(False)
        Me.GroupBoxH.PerformLayout()
        Me.GroupBoxV.ResumeLayout(False)
        Me.GroupBoxV.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Start As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents CB_left As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxH As System.Windows.Forms.GroupBox
    Friend WithEvents Cb_h_wide As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_h_average As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxV As System.Windows.Forms.GroupBox
    Friend WithEvents Cb_v_average As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_v_wide As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Vert As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Horiz As System.Windows.Forms.RadioButton
    Friend WithEvents Button_stop As System.Windows.Forms.Button
    Friend WithEvents Label_stat As System.Windows.Forms.Label
    Friend WithEvents VScrollBar_H As System.Windows.Forms.VScrollBar
    Friend WithEvents HScrollBar_V As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBar2_offs As System.Windows.Forms.VScrollBar
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Cb_att As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ToolStripMenuItem12 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem0 As ToolStripMenuItem
    Friend WithEvents CB_v_filter As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_H_filter As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_marker As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_FastH As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_Vslow As System.Windows.Forms.CheckBox
End Class
