<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class localRecPlaybackCtrln
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Friend WithEvents cmdClearPicture As System.Windows.Forms.Button
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdStopSearch As System.Windows.Forms.Button
    Friend WithEvents jpegVideo_Picture1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSearchPlayback As System.Windows.Forms.Button
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdPause As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdFwd As System.Windows.Forms.Button
    Friend WithEvents framesPerSec_Timer As System.Windows.Forms.Timer
    Friend WithEvents cmdPlay As System.Windows.Forms.Button
    Friend WithEvents filenamelbl As System.Windows.Forms.Label
    Friend WithEvents jpegVideo_Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents frameRate_Lbl As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents timeStamp_Txt As System.Windows.Forms.Label
    Friend WithEvents img_prnt As System.Drawing.Printing.PrintDocument
    Friend WithEvents frameRate_Slider As System.Windows.Forms.TrackBar
    Friend WithEvents startDate_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents startTime_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents endDate_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents endTime_DT As System.Windows.Forms.DateTimePicker
    Friend WithEvents frames_Slider As System.Windows.Forms.TrackBar
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(localRecPlaybackCtrln))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdClearPicture = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdStopSearch = New System.Windows.Forms.Button()
        Me.cmdSearchPlayback = New System.Windows.Forms.Button()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdPause = New System.Windows.Forms.Button()
        Me.cmdFwd = New System.Windows.Forms.Button()
        Me.cmdPlay = New System.Windows.Forms.Button()
        Me.jpegVideo_Picture1 = New System.Windows.Forms.PictureBox()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.framesPerSec_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.filenamelbl = New System.Windows.Forms.Label()
        Me.jpegVideo_Picture = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.frameRate_Lbl = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.timeStamp_Txt = New System.Windows.Forms.Label()
        Me.img_prnt = New System.Drawing.Printing.PrintDocument()
        Me.frameRate_Slider = New System.Windows.Forms.TrackBar()
        Me.startDate_DT = New System.Windows.Forms.DateTimePicker()
        Me.startTime_DT = New System.Windows.Forms.DateTimePicker()
        Me.endDate_DT = New System.Windows.Forms.DateTimePicker()
        Me.endTime_DT = New System.Windows.Forms.DateTimePicker()
        Me.frames_Slider = New System.Windows.Forms.TrackBar()
        CType(Me.frameRate_Slider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.frames_Slider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdClearPicture
        '
        Me.cmdClearPicture.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearPicture.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClearPicture.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearPicture.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearPicture.Image = CType(resources.GetObject("cmdClearPicture.Image"), System.Drawing.Image)
        Me.cmdClearPicture.Location = New System.Drawing.Point(370, 60)
        Me.cmdClearPicture.Name = "cmdClearPicture"
        Me.cmdClearPicture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearPicture.Size = New System.Drawing.Size(30, 26)
        Me.cmdClearPicture.TabIndex = 22
        Me.cmdClearPicture.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdClearPicture, "Clear video panel contents")
        '
        'cmdPrint
        '
        Me.cmdPrint.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPrint.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPrint.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.Location = New System.Drawing.Point(370, 96)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPrint.Size = New System.Drawing.Size(30, 21)
        Me.cmdPrint.TabIndex = 21
        Me.cmdPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdPrint, "Print picture contents")
        '
        'cmdStopSearch
        '
        Me.cmdStopSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdStopSearch.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStopSearch.Enabled = False
        Me.cmdStopSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStopSearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStopSearch.Image = CType(resources.GetObject("cmdStopSearch.Image"), System.Drawing.Image)
        Me.cmdStopSearch.Location = New System.Drawing.Point(328, 32)
        Me.cmdStopSearch.Name = "cmdStopSearch"
        Me.cmdStopSearch.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStopSearch.Size = New System.Drawing.Size(33, 17)
        Me.cmdStopSearch.TabIndex = 20
        Me.cmdStopSearch.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdStopSearch, "Stop search")
        '
        'cmdSearchPlayback
        '
        Me.cmdSearchPlayback.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSearchPlayback.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSearchPlayback.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearchPlayback.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSearchPlayback.Image = CType(resources.GetObject("cmdSearchPlayback.Image"), System.Drawing.Image)
        Me.cmdSearchPlayback.Location = New System.Drawing.Point(328, 8)
        Me.cmdSearchPlayback.Name = "cmdSearchPlayback"
        Me.cmdSearchPlayback.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSearchPlayback.Size = New System.Drawing.Size(33, 25)
        Me.cmdSearchPlayback.TabIndex = 10
        Me.cmdSearchPlayback.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.cmdSearchPlayback, "Search for video")
        '
        'cmdStop
        '
        Me.cmdStop.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStop.Enabled = False
        Me.cmdStop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStop.Location = New System.Drawing.Point(40, 336)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStop.Size = New System.Drawing.Size(40, 25)
        Me.cmdStop.TabIndex = 5
        Me.cmdStop.Text = "Stop"
        Me.ToolTip1.SetToolTip(Me.cmdStop, "Stop")
        '
        'cmdPause
        '
        Me.cmdPause.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPause.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPause.Enabled = False
        Me.cmdPause.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPause.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPause.Location = New System.Drawing.Point(80, 336)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPause.Size = New System.Drawing.Size(48, 25)
        Me.cmdPause.TabIndex = 4
        Me.cmdPause.Text = "Pause"
        Me.ToolTip1.SetToolTip(Me.cmdPause, "Pause")
        '
        'cmdFwd
        '
        Me.cmdFwd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFwd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFwd.Enabled = False
        Me.cmdFwd.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFwd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFwd.Location = New System.Drawing.Point(176, 336)
        Me.cmdFwd.Name = "cmdFwd"
        Me.cmdFwd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFwd.Size = New System.Drawing.Size(48, 25)
        Me.cmdFwd.TabIndex = 2
        Me.cmdFwd.Text = "Fwd>>"
        Me.ToolTip1.SetToolTip(Me.cmdFwd, "Fwd >>")
        '
        'cmdPlay
        '
        Me.cmdPlay.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPlay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPlay.Enabled = False
        Me.cmdPlay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPlay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPlay.Location = New System.Drawing.Point(8, 336)
        Me.cmdPlay.Name = "cmdPlay"
        Me.cmdPlay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPlay.Size = New System.Drawing.Size(33, 25)
        Me.cmdPlay.TabIndex = 0
        Me.cmdPlay.Text = "Play"
        Me.ToolTip1.SetToolTip(Me.cmdPlay, "Play")
        '
        'jpegVideo_Picture1
        '
        Me.jpegVideo_Picture1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.jpegVideo_Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.jpegVideo_Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.jpegVideo_Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jpegVideo_Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.jpegVideo_Picture1.Location = New System.Drawing.Point(368, 288)
        Me.jpegVideo_Picture1.Name = "jpegVideo_Picture1"
        Me.jpegVideo_Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jpegVideo_Picture1.Size = New System.Drawing.Size(25, 25)
        Me.jpegVideo_Picture1.TabIndex = 11
        Me.jpegVideo_Picture1.TabStop = False
        Me.jpegVideo_Picture1.Visible = False
        '
        'cmdBack
        '
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.Enabled = False
        Me.cmdBack.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(128, 336)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(49, 25)
        Me.cmdBack.TabIndex = 3
        Me.cmdBack.Text = "Rev <<"
        '
        'framesPerSec_Timer
        '
        Me.framesPerSec_Timer.Enabled = True
        Me.framesPerSec_Timer.Interval = 1
        '
        'filenamelbl
        '
        Me.filenamelbl.BackColor = System.Drawing.Color.Transparent
        Me.filenamelbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.filenamelbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.filenamelbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.filenamelbl.Location = New System.Drawing.Point(8, 368)
        Me.filenamelbl.Name = "filenamelbl"
        Me.filenamelbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.filenamelbl.Size = New System.Drawing.Size(377, 17)
        Me.filenamelbl.TabIndex = 23
        '
        'jpegVideo_Picture
        '
        Me.jpegVideo_Picture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.jpegVideo_Picture.Cursor = System.Windows.Forms.Cursors.Default
        Me.jpegVideo_Picture.Location = New System.Drawing.Point(8, 56)
        Me.jpegVideo_Picture.Name = "jpegVideo_Picture"
        Me.jpegVideo_Picture.Size = New System.Drawing.Size(353, 241)
        Me.jpegVideo_Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.jpegVideo_Picture.TabIndex = 24
        Me.jpegVideo_Picture.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(57, 17)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Start date"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(8, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(57, 17)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "End date"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(160, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(56, 17)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Start time"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(168, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(49, 17)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "End time"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frameRate_Lbl
        '
        Me.frameRate_Lbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.frameRate_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameRate_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameRate_Lbl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.frameRate_Lbl.Location = New System.Drawing.Point(272, 336)
        Me.frameRate_Lbl.Name = "frameRate_Lbl"
        Me.frameRate_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameRate_Lbl.Size = New System.Drawing.Size(25, 17)
        Me.frameRate_Lbl.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(232, 336)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(41, 33)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Speed (FPS)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'timeStamp_Txt
        '
        Me.timeStamp_Txt.BackColor = System.Drawing.Color.Black
        Me.timeStamp_Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.timeStamp_Txt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.timeStamp_Txt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.timeStamp_Txt.Location = New System.Drawing.Point(8, 296)
        Me.timeStamp_Txt.Name = "timeStamp_Txt"
        Me.timeStamp_Txt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.timeStamp_Txt.Size = New System.Drawing.Size(353, 17)
        Me.timeStamp_Txt.TabIndex = 13
        Me.timeStamp_Txt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frameRate_Slider
        '
        Me.frameRate_Slider.AutoSize = False
        Me.frameRate_Slider.BackColor = System.Drawing.Color.DimGray
        Me.frameRate_Slider.Location = New System.Drawing.Point(304, 336)
        Me.frameRate_Slider.Maximum = 30
        Me.frameRate_Slider.Minimum = 1
        Me.frameRate_Slider.Name = "frameRate_Slider"
        Me.frameRate_Slider.Size = New System.Drawing.Size(56, 16)
        Me.frameRate_Slider.TabIndex = 25
        Me.frameRate_Slider.TickStyle = System.Windows.Forms.TickStyle.None
        Me.frameRate_Slider.Value = 1
        '
        'startDate_DT
        '
        Me.startDate_DT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.startDate_DT.Location = New System.Drawing.Point(72, 8)
        Me.startDate_DT.Name = "startDate_DT"
        Me.startDate_DT.Size = New System.Drawing.Size(88, 20)
        Me.startDate_DT.TabIndex = 26
        '
        'startTime_DT
        '
        Me.startTime_DT.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.startTime_DT.Location = New System.Drawing.Point(224, 8)
        Me.startTime_DT.Name = "startTime_DT"
        Me.startTime_DT.ShowUpDown = True
        Me.startTime_DT.Size = New System.Drawing.Size(88, 20)
        Me.startTime_DT.TabIndex = 27
        '
        'endDate_DT
        '
        Me.endDate_DT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.endDate_DT.Location = New System.Drawing.Point(72, 32)
        Me.endDate_DT.Name = "endDate_DT"
        Me.endDate_DT.Size = New System.Drawing.Size(88, 20)
        Me.endDate_DT.TabIndex = 28
        '
        'endTime_DT
        '
        Me.endTime_DT.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.endTime_DT.Location = New System.Drawing.Point(224, 32)
        Me.endTime_DT.Name = "endTime_DT"
        Me.endTime_DT.ShowUpDown = True
        Me.endTime_DT.Size = New System.Drawing.Size(88, 20)
        Me.endTime_DT.TabIndex = 29
        '
        'frames_Slider
        '
        Me.frames_Slider.AutoSize = False
        Me.frames_Slider.Location = New System.Drawing.Point(8, 312)
        Me.frames_Slider.Name = "frames_Slider"
        Me.frames_Slider.Size = New System.Drawing.Size(352, 16)
        Me.frames_Slider.TabIndex = 30
        Me.frames_Slider.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'localRecPlaybackCtrln
        '
        Me.BackColor = System.Drawing.Color.Gray
        Me.Controls.Add(Me.frames_Slider)
        Me.Controls.Add(Me.endTime_DT)
        Me.Controls.Add(Me.endDate_DT)
        Me.Controls.Add(Me.startTime_DT)
        Me.Controls.Add(Me.startDate_DT)
        Me.Controls.Add(Me.frameRate_Slider)
        Me.Controls.Add(Me.cmdClearPicture)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdStopSearch)
        Me.Controls.Add(Me.jpegVideo_Picture1)
        Me.Controls.Add(Me.cmdSearchPlayback)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.cmdPause)
        Me.Controls.Add(Me.cmdBack)
        Me.Controls.Add(Me.cmdFwd)
        Me.Controls.Add(Me.cmdPlay)
        Me.Controls.Add(Me.filenamelbl)
        Me.Controls.Add(Me.jpegVideo_Picture)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.frameRate_Lbl)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.timeStamp_Txt)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "localRecPlaybackCtrln"
        Me.Size = New System.Drawing.Size(404, 390)
        CType(Me.frameRate_Slider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.frames_Slider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
