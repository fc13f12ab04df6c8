Partial Class localRecPlaybackCtrl
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.zbtnSearch = New ZButton.ZButton
        Me.zbtnStopSearch = New ZButton.ZButton
        Me.zbtnPlay = New ZButton.ZButton
        Me.zbtnPause = New ZButton.ZButton
        Me.zbtnRewind = New ZButton.ZButton
        Me.zbtnForward = New ZButton.ZButton
        Me.zbtnClearPicture = New ZButton.ZButton
        Me.zbtnPrint = New ZButton.ZButton
        Me.zbtnSnapshot = New ZButton.ZButton
        Me.frames_Slider = New System.Windows.Forms.TrackBar
        Me.zbtnStop = New ZButton.ZButton
        Me.zBtnSingleStep = New ZButton.ZButton
        Me.jpegVideo_Picture1 = New System.Windows.Forms.PictureBox
        Me.framesPerSec_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.startDate_Lbl = New System.Windows.Forms.Label
        Me.startTime_Lbl = New System.Windows.Forms.Label
        Me.frameRate_Lbl = New System.Windows.Forms.Label
        Me.playbackSpeed_FPS_Lbl = New System.Windows.Forms.Label
        Me.timeStamp_Txt = New System.Windows.Forms.Label
        Me.image_print = New System.Drawing.Printing.PrintDocument
        Me.startDate_DT = New System.Windows.Forms.DateTimePicker
        Me.startTime_DT = New System.Windows.Forms.DateTimePicker
        Me.endDate_DT = New System.Windows.Forms.DateTimePicker
        Me.endTime_DT = New System.Windows.Forms.DateTimePicker
        Me.frameRate_Slider = New System.Windows.Forms.TrackBar
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.PanelFill = New System.Windows.Forms.Panel
        Me.jpegVideo_Picture = New System.Windows.Forms.PictureBox
        Me.AdMpegVideoCtrl = New PelneMex.VideoControls.ADMpegVideo
        Me.AccPlayback = New ACCPlaybackUIWrapperCtrl.ACCPlaybackUIWrapperCtrl
        Me.PanelRight = New System.Windows.Forms.Panel
        Me.lblImgPosition = New System.Windows.Forms.Label
        Me.comboZoom = New System.Windows.Forms.ComboBox
        Me.TimeSpan_Lbl = New System.Windows.Forms.Label
        Me.PanelTop = New System.Windows.Forms.Panel
        Me.lblProgress = New System.Windows.Forms.Label
        Me.endDate_Lbl = New System.Windows.Forms.Label
        Me.endTime_Lbl = New System.Windows.Forms.Label
        CType(Me.frames_Slider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.jpegVideo_Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.frameRate_Slider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBottom.SuspendLayout()
        Me.PanelFill.SuspendLayout()
        CType(Me.jpegVideo_Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRight.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'zbtnSearch
        '
        Me.zbtnSearch.BackColor = System.Drawing.Color.Transparent
        Me.zbtnSearch.BackgroundGradientBottomColor = System.Drawing.Color.DarkGray
        Me.zbtnSearch.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnSearch.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnSearch.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnSearch.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnSearch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnSearch.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnSearch.ForeColor = System.Drawing.Color.White
        Me.zbtnSearch.Location = New System.Drawing.Point(344, 8)
        Me.zbtnSearch.Name = "zbtnSearch"
        Me.zbtnSearch.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnSearch.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnSearch.ShadowLength = 3
        Me.zbtnSearch.Size = New System.Drawing.Size(64, 20)
        Me.zbtnSearch.TabIndex = 32
        Me.zbtnSearch.Text = "Search"
        Me.ToolTip1.SetToolTip(Me.zbtnSearch, "Search for video")
        Me.zbtnSearch.UseVisualStyleBackColor = False
        '
        'zbtnStopSearch
        '
        Me.zbtnStopSearch.BackColor = System.Drawing.Color.Transparent
        Me.zbtnStopSearch.BackgroundGradientBottomColor = System.Drawing.Color.DarkGray
        Me.zbtnStopSearch.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnStopSearch.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnStopSearch.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnStopSearch.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnStopSearch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnStopSearch.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnStopSearch.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnStopSearch.ForeColor = System.Drawing.Color.White
        Me.zbtnStopSearch.Location = New System.Drawing.Point(344, 32)
        Me.zbtnStopSearch.Name = "zbtnStopSearch"
        Me.zbtnStopSearch.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnStopSearch.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnStopSearch.ShadowLength = 3
        Me.zbtnStopSearch.Size = New System.Drawing.Size(64, 20)
        Me.zbtnStopSearch.TabIndex = 33
        Me.zbtnStopSearch.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.zbtnStopSearch, "Stop Search")
        Me.zbtnStopSearch.UseVisualStyleBackColor = False
        '
        'zbtnPlay
        '
        Me.zbtnPlay.BackColor = System.Drawing.Color.Gray
        Me.zbtnPlay.BackgroundGradientBottomColor = System.Drawing.Color.Silver
        Me.zbtnPlay.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnPlay.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnPlay.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnPlay.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnPlay.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnPlay.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnPlay.Enabled = False
        Me.zbtnPlay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnPlay.ForeColor = System.Drawing.Color.White
        Me.zbtnPlay.Location = New System.Drawing.Point(8, 32)
        Me.zbtnPlay.Name = "zbtnPlay"
        Me.zbtnPlay.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnPlay.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnPlay.ShadowLength = 3
        Me.zbtnPlay.Size = New System.Drawing.Size(48, 24)
        Me.zbtnPlay.TabIndex = 33
        Me.zbtnPlay.Text = "Play"
        Me.ToolTip1.SetToolTip(Me.zbtnPlay, "Play Video")
        Me.zbtnPlay.UseVisualStyleBackColor = False
        '
        'zbtnPause
        '
        Me.zbtnPause.BackColor = System.Drawing.Color.Transparent
        Me.zbtnPause.BackgroundGradientBottomColor = System.Drawing.Color.Silver
        Me.zbtnPause.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnPause.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnPause.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnPause.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnPause.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnPause.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnPause.Enabled = False
        Me.zbtnPause.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnPause.ForeColor = System.Drawing.Color.White
        Me.zbtnPause.Location = New System.Drawing.Point(56, 32)
        Me.zbtnPause.Name = "zbtnPause"
        Me.zbtnPause.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnPause.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnPause.ShadowLength = 3
        Me.zbtnPause.Size = New System.Drawing.Size(48, 24)
        Me.zbtnPause.TabIndex = 35
        Me.zbtnPause.Text = "Pause"
        Me.ToolTip1.SetToolTip(Me.zbtnPause, "Pause")
        Me.zbtnPause.UseVisualStyleBackColor = False
        '
        'zbtnRewind
        '
        Me.zbtnRewind.BackColor = System.Drawing.Color.Transparent
        Me.zbtnRewind.BackgroundGradientBottomColor = System.Drawing.Color.Silver
        Me.zbtnRewind.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnRewind.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnRewind.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnRewind.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnRewind.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnRewind.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnRewind.Enabled = False
        Me.zbtnRewind.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnRewind.ForeColor = System.Drawing.Color.White
        Me.zbtnRewind.Location = New System.Drawing.Point(160, 32)
        Me.zbtnRewind.Name = "zbtnRewind"
        Me.zbtnRewind.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnRewind.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnRewind.ShadowLength = 3
        Me.zbtnRewind.Size = New System.Drawing.Size(48, 24)
        Me.zbtnRewind.TabIndex = 36
        Me.zbtnRewind.Text = "Rew <<"
        Me.ToolTip1.SetToolTip(Me.zbtnRewind, "Rewind")
        Me.zbtnRewind.UseVisualStyleBackColor = False
        '
        'zbtnForward
        '
        Me.zbtnForward.BackColor = System.Drawing.Color.Transparent
        Me.zbtnForward.BackgroundGradientBottomColor = System.Drawing.Color.Silver
        Me.zbtnForward.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnForward.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnForward.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnForward.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnForward.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnForward.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnForward.Enabled = False
        Me.zbtnForward.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnForward.ForeColor = System.Drawing.Color.White
        Me.zbtnForward.Location = New System.Drawing.Point(208, 32)
        Me.zbtnForward.Name = "zbtnForward"
        Me.zbtnForward.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnForward.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnForward.ShadowLength = 3
        Me.zbtnForward.Size = New System.Drawing.Size(48, 24)
        Me.zbtnForward.TabIndex = 37
        Me.zbtnForward.Text = "Fwd >>"
        Me.ToolTip1.SetToolTip(Me.zbtnForward, "Forward")
        Me.zbtnForward.UseVisualStyleBackColor = False
        '
        'zbtnClearPicture
        '
        Me.zbtnClearPicture.BackColor = System.Drawing.Color.Transparent
        Me.zbtnClearPicture.BackgroundGradientBottomColor = System.Drawing.Color.DarkGray
        Me.zbtnClearPicture.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnClearPicture.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnClearPicture.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnClearPicture.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnClearPicture.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnClearPicture.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnClearPicture.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnClearPicture.ForeColor = System.Drawing.Color.White
        Me.zbtnClearPicture.Location = New System.Drawing.Point(0, 8)
        Me.zbtnClearPicture.Name = "zbtnClearPicture"
        Me.zbtnClearPicture.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnClearPicture.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnClearPicture.ShadowLength = 3
        Me.zbtnClearPicture.Size = New System.Drawing.Size(64, 18)
        Me.zbtnClearPicture.TabIndex = 38
        Me.zbtnClearPicture.Text = "Clear"
        Me.ToolTip1.SetToolTip(Me.zbtnClearPicture, "Clear")
        Me.zbtnClearPicture.UseVisualStyleBackColor = False
        '
        'zbtnPrint
        '
        Me.zbtnPrint.BackColor = System.Drawing.Color.Transparent
        Me.zbtnPrint.BackgroundGradientBottomColor = System.Drawing.Color.DarkGray
        Me.zbtnPrint.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnPrint.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnPrint.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnPrint.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnPrint.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnPrint.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnPrint.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnPrint.ForeColor = System.Drawing.Color.White
        Me.zbtnPrint.Location = New System.Drawing.Point(0, 32)
        Me.zbtnPrint.Name = "zbtnPrint"
        Me.zbtnPrint.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnPrint.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnPrint.ShadowLength = 3
        Me.zbtnPrint.Size = New System.Drawing.Size(64, 18)
        Me.zbtnPrint.TabIndex = 39
        Me.zbtnPrint.Text = "Print"
        Me.ToolTip1.SetToolTip(Me.zbtnPrint, "Print")
        Me.zbtnPrint.UseVisualStyleBackColor = False
        '
        'zbtnSnapshot
        '
        Me.zbtnSnapshot.BackColor = System.Drawing.Color.Transparent
        Me.zbtnSnapshot.BackgroundGradientBottomColor = System.Drawing.Color.DarkGray
        Me.zbtnSnapshot.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnSnapshot.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnSnapshot.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnSnapshot.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zbtnSnapshot.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zbtnSnapshot.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnSnapshot.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnSnapshot.ForeColor = System.Drawing.Color.White
        Me.zbtnSnapshot.Location = New System.Drawing.Point(0, 56)
        Me.zbtnSnapshot.Name = "zbtnSnapshot"
        Me.zbtnSnapshot.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnSnapshot.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnSnapshot.ShadowLength = 3
        Me.zbtnSnapshot.Size = New System.Drawing.Size(64, 18)
        Me.zbtnSnapshot.TabIndex = 40
        Me.zbtnSnapshot.Text = "Snapshot"
        Me.ToolTip1.SetToolTip(Me.zbtnSnapshot, "Snapshot")
        Me.zbtnSnapshot.UseVisualStyleBackColor = False
        '
        'frames_Slider
        '
        Me.frames_Slider.AutoSize = False
        Me.frames_Slider.BackColor = System.Drawing.Color.Gray
        Me.frames_Slider.Dock = System.Windows.Forms.DockStyle.Top
        Me.frames_Slider.Location = New System.Drawing.Point(0, 16)
        Me.frames_Slider.Name = "frames_Slider"
        Me.frames_Slider.Size = New System.Drawing.Size(516, 16)
        Me.frames_Slider.TabIndex = 31
        Me.frames_Slider.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me.frames_Slider, "Pause video before using scrollbar")
        Me.frames_Slider.Visible = False
        '
        'zbtnStop
        '
        Me.zbtnStop.BackColor = System.Drawing.Color.Transparent
        Me.zbtnStop.BackgroundGradientBottomColor = System.Drawing.Color.Silver
        Me.zbtnStop.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zbtnStop.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zbtnStop.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zbtnStop.ButtonHoverColor = System.Drawing.Color.Lime
        Me.zbtnStop.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zbtnStop.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zbtnStop.ForeColor = System.Drawing.Color.White
        Me.zbtnStop.Location = New System.Drawing.Point(104, 32)
        Me.zbtnStop.Name = "zbtnStop"
        Me.zbtnStop.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zbtnStop.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zbtnStop.ShadowLength = 3
        Me.zbtnStop.Size = New System.Drawing.Size(56, 24)
        Me.zbtnStop.TabIndex = 38
        Me.zbtnStop.Text = "Stop"
        Me.ToolTip1.SetToolTip(Me.zbtnStop, "Stop Playing Video")
        Me.zbtnStop.UseVisualStyleBackColor = False
        '
        'zBtnSingleStep
        '
        Me.zBtnSingleStep.BackColor = System.Drawing.Color.Transparent
        Me.zBtnSingleStep.BackgroundGradientBottomColor = System.Drawing.Color.Silver
        Me.zBtnSingleStep.BackgroundGradientTopColor = System.Drawing.Color.Black
        Me.zBtnSingleStep.BorderGradientBottomColor = System.Drawing.Color.DimGray
        Me.zBtnSingleStep.BorderGradientTopColor = System.Drawing.Color.Black
        Me.zBtnSingleStep.ButtonHoverColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.zBtnSingleStep.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.zBtnSingleStep.drawMode = ZButton.ZButton.BUTTON_STYLE.Normal
        Me.zBtnSingleStep.Enabled = False
        Me.zBtnSingleStep.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zBtnSingleStep.ForeColor = System.Drawing.Color.White
        Me.zBtnSingleStep.Location = New System.Drawing.Point(255, 32)
        Me.zBtnSingleStep.Name = "zBtnSingleStep"
        Me.zBtnSingleStep.PressedBackgroundGradientBottomColor = System.Drawing.Color.Navy
        Me.zBtnSingleStep.PressedBackgroundGradientTopColor = System.Drawing.Color.LightSteelBlue
        Me.zBtnSingleStep.ShadowLength = 3
        Me.zBtnSingleStep.Size = New System.Drawing.Size(48, 24)
        Me.zBtnSingleStep.TabIndex = 39
        Me.zBtnSingleStep.Text = "Step"
        Me.ToolTip1.SetToolTip(Me.zBtnSingleStep, "Forward")
        Me.zBtnSingleStep.UseVisualStyleBackColor = False
        '
        'jpegVideo_Picture1
        '
        Me.jpegVideo_Picture1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.jpegVideo_Picture1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.jpegVideo_Picture1.Cursor = System.Windows.Forms.Cursors.Default
        Me.jpegVideo_Picture1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.jpegVideo_Picture1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.jpegVideo_Picture1.Location = New System.Drawing.Point(479, 32)
        Me.jpegVideo_Picture1.Name = "jpegVideo_Picture1"
        Me.jpegVideo_Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.jpegVideo_Picture1.Size = New System.Drawing.Size(25, 24)
        Me.jpegVideo_Picture1.TabIndex = 11
        Me.jpegVideo_Picture1.TabStop = False
        Me.jpegVideo_Picture1.Visible = False
        '
        'framesPerSec_Timer
        '
        Me.framesPerSec_Timer.Enabled = True
        Me.framesPerSec_Timer.Interval = 1
        '
        'startDate_Lbl
        '
        Me.startDate_Lbl.BackColor = System.Drawing.Color.Transparent
        Me.startDate_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.startDate_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.startDate_Lbl.ForeColor = System.Drawing.Color.White
        Me.startDate_Lbl.Location = New System.Drawing.Point(16, 10)
        Me.startDate_Lbl.Name = "startDate_Lbl"
        Me.startDate_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.startDate_Lbl.Size = New System.Drawing.Size(56, 16)
        Me.startDate_Lbl.TabIndex = 19
        Me.startDate_Lbl.Text = "Start Date"
        Me.startDate_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'startTime_Lbl
        '
        Me.startTime_Lbl.BackColor = System.Drawing.Color.Transparent
        Me.startTime_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.startTime_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.startTime_Lbl.ForeColor = System.Drawing.Color.White
        Me.startTime_Lbl.Location = New System.Drawing.Point(176, 10)
        Me.startTime_Lbl.Name = "startTime_Lbl"
        Me.startTime_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.startTime_Lbl.Size = New System.Drawing.Size(56, 16)
        Me.startTime_Lbl.TabIndex = 17
        Me.startTime_Lbl.Text = "Start Time"
        Me.startTime_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frameRate_Lbl
        '
        Me.frameRate_Lbl.BackColor = System.Drawing.Color.Gray
        Me.frameRate_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.frameRate_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameRate_Lbl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.frameRate_Lbl.Location = New System.Drawing.Point(382, 35)
        Me.frameRate_Lbl.Name = "frameRate_Lbl"
        Me.frameRate_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frameRate_Lbl.Size = New System.Drawing.Size(25, 17)
        Me.frameRate_Lbl.TabIndex = 15
        Me.frameRate_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'playbackSpeed_FPS_Lbl
        '
        Me.playbackSpeed_FPS_Lbl.BackColor = System.Drawing.Color.Transparent
        Me.playbackSpeed_FPS_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.playbackSpeed_FPS_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.playbackSpeed_FPS_Lbl.ForeColor = System.Drawing.Color.White
        Me.playbackSpeed_FPS_Lbl.Location = New System.Drawing.Point(314, 37)
        Me.playbackSpeed_FPS_Lbl.Name = "playbackSpeed_FPS_Lbl"
        Me.playbackSpeed_FPS_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.playbackSpeed_FPS_Lbl.Size = New System.Drawing.Size(71, 23)
        Me.playbackSpeed_FPS_Lbl.TabIndex = 14
        Me.playbackSpeed_FPS_Lbl.Text = "Speed"
        Me.playbackSpeed_FPS_Lbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'timeStamp_Txt
        '
        Me.timeStamp_Txt.AllowDrop = True
        Me.timeStamp_Txt.BackColor = System.Drawing.Color.Transparent
        Me.timeStamp_Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.timeStamp_Txt.Dock = System.Windows.Forms.DockStyle.Top
        Me.timeStamp_Txt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.timeStamp_Txt.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.timeStamp_Txt.Location = New System.Drawing.Point(0, 0)
        Me.timeStamp_Txt.Name = "timeStamp_Txt"
        Me.timeStamp_Txt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.timeStamp_Txt.Size = New System.Drawing.Size(516, 16)
        Me.timeStamp_Txt.TabIndex = 13
        Me.timeStamp_Txt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'startDate_DT
        '
        Me.startDate_DT.CalendarForeColor = System.Drawing.Color.Black
        Me.startDate_DT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.startDate_DT.Location = New System.Drawing.Point(80, 8)
        Me.startDate_DT.Name = "startDate_DT"
        Me.startDate_DT.Size = New System.Drawing.Size(88, 20)
        Me.startDate_DT.TabIndex = 26
        Me.startDate_DT.Value = New Date(2006, 1, 25, 0, 0, 0, 0)
        '
        'startTime_DT
        '
        Me.startTime_DT.CalendarForeColor = System.Drawing.Color.Black
        Me.startTime_DT.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.startTime_DT.Location = New System.Drawing.Point(240, 8)
        Me.startTime_DT.Name = "startTime_DT"
        Me.startTime_DT.ShowUpDown = True
        Me.startTime_DT.Size = New System.Drawing.Size(96, 20)
        Me.startTime_DT.TabIndex = 27
        Me.startTime_DT.Value = New Date(2006, 2, 6, 12, 0, 0, 0)
        '
        'endDate_DT
        '
        Me.endDate_DT.CalendarForeColor = System.Drawing.Color.Black
        Me.endDate_DT.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.endDate_DT.Location = New System.Drawing.Point(80, 32)
        Me.endDate_DT.Name = "endDate_DT"
        Me.endDate_DT.Size = New System.Drawing.Size(88, 20)
        Me.endDate_DT.TabIndex = 28
        Me.endDate_DT.Value = New Date(2006, 1, 25, 0, 0, 0, 0)
        '
        'endTime_DT
        '
        Me.endTime_DT.CalendarForeColor = System.Drawing.Color.Black
        Me.endTime_DT.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.endTime_DT.Location = New System.Drawing.Point(240, 32)
        Me.endTime_DT.Name = "endTime_DT"
        Me.endTime_DT.ShowUpDown = True
        Me.endTime_DT.Size = New System.Drawing.Size(96, 20)
        Me.endTime_DT.TabIndex = 29
        Me.endTime_DT.Value = New Date(2006, 2, 6, 12, 0, 0, 0)
        '
        'frameRate_Slider
        '
        Me.frameRate_Slider.AutoSize = False
        Me.frameRate_Slider.BackColor = System.Drawing.Color.Gray
        Me.frameRate_Slider.Location = New System.Drawing.Point(411, 35)
        Me.frameRate_Slider.Maximum = 4
        Me.frameRate_Slider.Minimum = 1
        Me.frameRate_Slider.Name = "frameRate_Slider"
        Me.frameRate_Slider.Size = New System.Drawing.Size(40, 16)
        Me.frameRate_Slider.TabIndex = 30
        Me.frameRate_Slider.TickStyle = System.Windows.Forms.TickStyle.None
        Me.frameRate_Slider.Value = 1
        '
        'PanelBottom
        '
        Me.PanelBottom.AllowDrop = True
        Me.PanelBottom.BackColor = System.Drawing.Color.Transparent
        Me.PanelBottom.Controls.Add(Me.zBtnSingleStep)
        Me.PanelBottom.Controls.Add(Me.zbtnStop)
        Me.PanelBottom.Controls.Add(Me.frameRate_Slider)
        Me.PanelBottom.Controls.Add(Me.frameRate_Lbl)
        Me.PanelBottom.Controls.Add(Me.frames_Slider)
        Me.PanelBottom.Controls.Add(Me.jpegVideo_Picture1)
        Me.PanelBottom.Controls.Add(Me.timeStamp_Txt)
        Me.PanelBottom.Controls.Add(Me.zbtnPlay)
        Me.PanelBottom.Controls.Add(Me.zbtnPause)
        Me.PanelBottom.Controls.Add(Me.zbtnRewind)
        Me.PanelBottom.Controls.Add(Me.zbtnForward)
        Me.PanelBottom.Controls.Add(Me.playbackSpeed_FPS_Lbl)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 442)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(516, 58)
        Me.PanelBottom.TabIndex = 32
        '
        'PanelFill
        '
        Me.PanelFill.AllowDrop = True
        Me.PanelFill.BackColor = System.Drawing.Color.Transparent
        Me.PanelFill.Controls.Add(Me.jpegVideo_Picture)
        Me.PanelFill.Controls.Add(Me.AdMpegVideoCtrl)
        Me.PanelFill.Controls.Add(Me.AccPlayback)
        Me.PanelFill.Controls.Add(Me.PanelRight)
        Me.PanelFill.Controls.Add(Me.TimeSpan_Lbl)
        Me.PanelFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFill.Location = New System.Drawing.Point(0, 56)
        Me.PanelFill.Name = "PanelFill"
        Me.PanelFill.Size = New System.Drawing.Size(516, 386)
        Me.PanelFill.TabIndex = 33
        '
        'jpegVideo_Picture
        '
        Me.jpegVideo_Picture.BackColor = System.Drawing.Color.Black
        Me.jpegVideo_Picture.Cursor = System.Windows.Forms.Cursors.Default
        Me.jpegVideo_Picture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.jpegVideo_Picture.Location = New System.Drawing.Point(0, 24)
        Me.jpegVideo_Picture.Name = "jpegVideo_Picture"
        Me.jpegVideo_Picture.Size = New System.Drawing.Size(452, 362)
        Me.jpegVideo_Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.jpegVideo_Picture.TabIndex = 25
        Me.jpegVideo_Picture.TabStop = False
        '
        'AdMpegVideoCtrl
        '
        Me.AdMpegVideoCtrl.AbortPlayback = False
        Me.AdMpegVideoCtrl.AllowDrop = True
        Me.AdMpegVideoCtrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.AdMpegVideoCtrl.CameraBrand = Nothing
        Me.AdMpegVideoCtrl.CameraName = Nothing
        Me.AdMpegVideoCtrl.CamIndex = 0
        Me.AdMpegVideoCtrl.CANDISPSEC = False
        Me.AdMpegVideoCtrl.ClickEnabled = False
        Me.AdMpegVideoCtrl.CURR_DISP_TIME = New Date(CType(0, Long))
        Me.AdMpegVideoCtrl.CURRSPEED = 0
        Me.AdMpegVideoCtrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.AdMpegVideoCtrl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdMpegVideoCtrl.DownsampleWidth = 160
        Me.AdMpegVideoCtrl.Encrypted = False
        Me.AdMpegVideoCtrl.FIN_DISP_SEC = False
        Me.AdMpegVideoCtrl.FishEyeCam = 0
        Me.AdMpegVideoCtrl.FishEyePan = 0.0!
        Me.AdMpegVideoCtrl.FishEyeTilt = 0.0!
        Me.AdMpegVideoCtrl.FishEyeViewMode = 1
        Me.AdMpegVideoCtrl.FishEyeZoom = 0.5!
        Me.AdMpegVideoCtrl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.AdMpegVideoCtrl.FORWARD = True
        Me.AdMpegVideoCtrl.FPSLimit = 30
        Me.AdMpegVideoCtrl.IsDownsample = False
        Me.AdMpegVideoCtrl.Location = New System.Drawing.Point(0, 24)
        Me.AdMpegVideoCtrl.MegaPixelCamera = False
        Me.AdMpegVideoCtrl.Name = "AdMpegVideoCtrl"
        Me.AdMpegVideoCtrl.NvrIP = Nothing
        Me.AdMpegVideoCtrl.Password = Nothing
        Me.AdMpegVideoCtrl.PAUSE = False
        Me.AdMpegVideoCtrl.SELECTED = False
        Me.AdMpegVideoCtrl.SHOWLIVEVIDEO = False
        Me.AdMpegVideoCtrl.ShowNextFrame = False
        Me.AdMpegVideoCtrl.ShowNextSecond = False
        Me.AdMpegVideoCtrl.SHOWPBCTRLS = False
        Me.AdMpegVideoCtrl.Size = New System.Drawing.Size(452, 362)
        Me.AdMpegVideoCtrl.StatusLblBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.AdMpegVideoCtrl.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AdMpegVideoCtrl.SyncPlayback = False
        Me.AdMpegVideoCtrl.TabIndex = 0
        Me.AdMpegVideoCtrl.THEME = CType(0, Short)
        Me.AdMpegVideoCtrl.UserName = Nothing
        Me.AdMpegVideoCtrl.ViewFR = 0
        Me.AdMpegVideoCtrl.ZerverIP = Nothing
        '
        'AccPlayback
        '
        Me.AccPlayback.BackColor = System.Drawing.Color.Black
        Me.AccPlayback.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AccPlayback.Location = New System.Drawing.Point(0, 24)
        Me.AccPlayback.Name = "AccPlayback"
        Me.AccPlayback.RaiseOnFinishedPlayingSecond = True
        Me.AccPlayback.Size = New System.Drawing.Size(452, 362)
        Me.AccPlayback.TabIndex = 42
        '
        'PanelRight
        '
        Me.PanelRight.AllowDrop = True
        Me.PanelRight.BackColor = System.Drawing.Color.Transparent
        Me.PanelRight.Controls.Add(Me.lblImgPosition)
        Me.PanelRight.Controls.Add(Me.comboZoom)
        Me.PanelRight.Controls.Add(Me.zbtnClearPicture)
        Me.PanelRight.Controls.Add(Me.zbtnPrint)
        Me.PanelRight.Controls.Add(Me.zbtnSnapshot)
        Me.PanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelRight.Location = New System.Drawing.Point(452, 24)
        Me.PanelRight.Name = "PanelRight"
        Me.PanelRight.Size = New System.Drawing.Size(64, 362)
        Me.PanelRight.TabIndex = 41
        '
        'lblImgPosition
        '
        Me.lblImgPosition.BackColor = System.Drawing.Color.Transparent
        Me.lblImgPosition.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblImgPosition.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImgPosition.ForeColor = System.Drawing.Color.White
        Me.lblImgPosition.Location = New System.Drawing.Point(4, 88)
        Me.lblImgPosition.Name = "lblImgPosition"
        Me.lblImgPosition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblImgPosition.Size = New System.Drawing.Size(56, 16)
        Me.lblImgPosition.TabIndex = 42
        Me.lblImgPosition.Text = "Position"
        Me.lblImgPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'comboZoom
        '
        Me.comboZoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.comboZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboZoom.Items.AddRange(New Object() {"Center", "Stretch", "Zoom"})
        Me.comboZoom.Location = New System.Drawing.Point(3, 104)
        Me.comboZoom.Name = "comboZoom"
        Me.comboZoom.Size = New System.Drawing.Size(58, 22)
        Me.comboZoom.TabIndex = 41
        '
        'TimeSpan_Lbl
        '
        Me.TimeSpan_Lbl.AllowDrop = True
        Me.TimeSpan_Lbl.BackColor = System.Drawing.Color.Gray
        Me.TimeSpan_Lbl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TimeSpan_Lbl.Font = New System.Drawing.Font("Trebuchet MS", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeSpan_Lbl.ForeColor = System.Drawing.Color.White
        Me.TimeSpan_Lbl.Location = New System.Drawing.Point(0, 0)
        Me.TimeSpan_Lbl.Name = "TimeSpan_Lbl"
        Me.TimeSpan_Lbl.Size = New System.Drawing.Size(516, 24)
        Me.TimeSpan_Lbl.TabIndex = 35
        Me.TimeSpan_Lbl.Text = "Duration: "
        Me.TimeSpan_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelTop
        '
        Me.PanelTop.AllowDrop = True
        Me.PanelTop.BackColor = System.Drawing.Color.Transparent
        Me.PanelTop.Controls.Add(Me.lblProgress)
        Me.PanelTop.Controls.Add(Me.zbtnSearch)
        Me.PanelTop.Controls.Add(Me.endDate_Lbl)
        Me.PanelTop.Controls.Add(Me.startDate_Lbl)
        Me.PanelTop.Controls.Add(Me.startTime_Lbl)
        Me.PanelTop.Controls.Add(Me.startDate_DT)
        Me.PanelTop.Controls.Add(Me.startTime_DT)
        Me.PanelTop.Controls.Add(Me.endDate_DT)
        Me.PanelTop.Controls.Add(Me.endTime_DT)
        Me.PanelTop.Controls.Add(Me.zbtnStopSearch)
        Me.PanelTop.Controls.Add(Me.endTime_Lbl)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(516, 56)
        Me.PanelTop.TabIndex = 30
        '
        'lblProgress
        '
        Me.lblProgress.ForeColor = System.Drawing.Color.White
        Me.lblProgress.Location = New System.Drawing.Point(424, 16)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(80, 24)
        Me.lblProgress.TabIndex = 44
        '
        'endDate_Lbl
        '
        Me.endDate_Lbl.BackColor = System.Drawing.Color.Transparent
        Me.endDate_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.endDate_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.endDate_Lbl.ForeColor = System.Drawing.Color.White
        Me.endDate_Lbl.Location = New System.Drawing.Point(16, 32)
        Me.endDate_Lbl.Name = "endDate_Lbl"
        Me.endDate_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.endDate_Lbl.Size = New System.Drawing.Size(56, 16)
        Me.endDate_Lbl.TabIndex = 30
        Me.endDate_Lbl.Text = "End Date"
        Me.endDate_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'endTime_Lbl
        '
        Me.endTime_Lbl.BackColor = System.Drawing.Color.Transparent
        Me.endTime_Lbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.endTime_Lbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.endTime_Lbl.ForeColor = System.Drawing.Color.White
        Me.endTime_Lbl.Location = New System.Drawing.Point(176, 34)
        Me.endTime_Lbl.Name = "endTime_Lbl"
        Me.endTime_Lbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.endTime_Lbl.Size = New System.Drawing.Size(56, 16)
        Me.endTime_Lbl.TabIndex = 31
        Me.endTime_Lbl.Text = "End Time"
        Me.endTime_Lbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'localRecPlaybackCtrl
        '
        Me.AllowDrop = True
        Me.BackColor = System.Drawing.Color.DimGray
        Me.Controls.Add(Me.PanelFill)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "localRecPlaybackCtrl"
        Me.Size = New System.Drawing.Size(516, 500)
        CType(Me.frames_Slider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.jpegVideo_Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.frameRate_Slider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelFill.ResumeLayout(False)
        CType(Me.jpegVideo_Picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRight.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
