Imports PelneMex
Imports com.mivibex.Playback

Partial Class openCameraCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            UserControl_Terminate()
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents recStatus_Pic As System.Windows.Forms.PictureBox
    Friend WithEvents lockStat_Pic As System.Windows.Forms.PictureBox
    Friend WithEvents currLocalRecStatus_Txt As System.Windows.Forms.TextBox
    Friend WithEvents currVZRecStatus_Txt As System.Windows.Forms.TextBox
    Friend WithEvents currRecStatus_Txt As System.Windows.Forms.TextBox

    Friend WithEvents camBrowserBorder As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents httpReqSecs_Timer As System.Windows.Forms.Timer
    Friend WithEvents browserProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BlinkBorderTimer As System.Windows.Forms.Timer

    Dim alertToolTip As System.Windows.Forms.ToolTip

    Friend WithEvents alertLabel As System.Windows.Forms.Label
    Friend WithEvents alert_CntxtMnu As System.Windows.Forms.ContextMenu
    Friend WithEvents playAlertVideo_MnuItm As System.Windows.Forms.MenuItem
    Friend WithEvents ackAlert_MnItm As System.Windows.Forms.MenuItem
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents statusTextBox As System.Windows.Forms.Panel
    Friend WithEvents PanelcurrTimeTxt As System.Windows.Forms.Panel
    Friend WithEvents currTime_Txt As System.Windows.Forms.Label
    Friend WithEvents imgListColors As System.Windows.Forms.ImageList
    Friend WithEvents Red_PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Green_PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Orange_PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents Yellow_PicBox As System.Windows.Forms.PictureBox
    Friend WithEvents MJPGPlaybackCtrl As com.mivibex.Playback.PelreTec
    Friend WithEvents MPEGACCCtrl As PelneMex.VideoControls.BelmeTra
    Private WithEvents MJPGLiveVideoCtrl As com.mivibex.SoldeRen.MivibexMJPGControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(openCameraCtrl))
        Me.alertToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.alertLabel = New System.Windows.Forms.Label
        Me.alert_CntxtMnu = New System.Windows.Forms.ContextMenu
        Me.playAlertVideo_MnuItm = New System.Windows.Forms.MenuItem
        Me.ackAlert_MnItm = New System.Windows.Forms.MenuItem
        Me.recStatus_Pic = New System.Windows.Forms.PictureBox
        Me.lockStat_Pic = New System.Windows.Forms.PictureBox
        Me.currLocalRecStatus_Txt = New System.Windows.Forms.TextBox
        Me.currVZRecStatus_Txt = New System.Windows.Forms.TextBox
        Me.currRecStatus_Txt = New System.Windows.Forms.TextBox
        Me.camBrowserBorder = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.MJPGLiveVideoCtrl = New com.mivibex.SoldeRen.MivibexMJPGControl
        Me.httpReqSecs_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.browserProgressBar = New System.Windows.Forms.ProgressBar
        Me.BlinkBorderTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label
        Me.statusTextBox = New System.Windows.Forms.Panel
        Me.Yellow_PicBox = New System.Windows.Forms.PictureBox
        Me.Orange_PicBox = New System.Windows.Forms.PictureBox
        Me.Red_PicBox = New System.Windows.Forms.PictureBox
        Me.PanelcurrTimeTxt = New System.Windows.Forms.Panel
        Me.currTime_Txt = New System.Windows.Forms.Label
        Me.MJPGPlaybackCtrl = New com.mivibex.Playback.PelreTec
        Me.imgListColors = New System.Windows.Forms.ImageList(Me.components)
        Me.Green_PicBox = New System.Windows.Forms.PictureBox
        Me.MPEGACCCtrl = New PelneMex.VideoControls.BelmeTra
        CType(Me.recStatus_Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lockStat_Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.statusTextBox.SuspendLayout()
        CType(Me.Yellow_PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Orange_PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Red_PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelcurrTimeTxt.SuspendLayout()
        CType(Me.Green_PicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'alertLabel
        '
        Me.alertLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.alertLabel.BackColor = System.Drawing.Color.Transparent
        Me.alertLabel.ContextMenu = Me.alert_CntxtMnu
        Me.alertLabel.Location = New System.Drawing.Point(0, 208)
        Me.alertLabel.Name = "alertLabel"
        Me.alertLabel.Size = New System.Drawing.Size(16, 16)
        Me.alertLabel.TabIndex = 17
        Me.alertToolTip.SetToolTip(Me.alertLabel, "Alert detected - Click to acknowledge alert")
        Me.alertLabel.Visible = False
        '
        'alert_CntxtMnu
        '
        Me.alert_CntxtMnu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.playAlertVideo_MnuItm, Me.ackAlert_MnItm})
        '
        'playAlertVideo_MnuItm
        '
        Me.playAlertVideo_MnuItm.Index = 0
        Me.playAlertVideo_MnuItm.Text = "View current alert video"
        '
        'ackAlert_MnItm
        '
        Me.ackAlert_MnItm.Index = 1
        Me.ackAlert_MnItm.Text = "Acknowledge alert"
        '
        'recStatus_Pic
        '
        Me.recStatus_Pic.BackColor = System.Drawing.Color.Gray
        Me.recStatus_Pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.recStatus_Pic.Cursor = System.Windows.Forms.Cursors.Default
        Me.recStatus_Pic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.recStatus_Pic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.recStatus_Pic.Image = CType(resources.GetObject("recStatus_Pic.Image"), System.Drawing.Image)
        Me.recStatus_Pic.Location = New System.Drawing.Point(256, 8)
        Me.recStatus_Pic.Name = "recStatus_Pic"
        Me.recStatus_Pic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.recStatus_Pic.Size = New System.Drawing.Size(14, 14)
        Me.recStatus_Pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.recStatus_Pic.TabIndex = 9
        Me.recStatus_Pic.TabStop = False
        Me.recStatus_Pic.Visible = False
        '
        'lockStat_Pic
        '
        Me.lockStat_Pic.BackColor = System.Drawing.Color.Transparent
        Me.lockStat_Pic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lockStat_Pic.Cursor = System.Windows.Forms.Cursors.Default
        Me.lockStat_Pic.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lockStat_Pic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lockStat_Pic.Image = CType(resources.GetObject("lockStat_Pic.Image"), System.Drawing.Image)
        Me.lockStat_Pic.Location = New System.Drawing.Point(288, 8)
        Me.lockStat_Pic.Name = "lockStat_Pic"
        Me.lockStat_Pic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lockStat_Pic.Size = New System.Drawing.Size(14, 15)
        Me.lockStat_Pic.TabIndex = 8
        Me.lockStat_Pic.TabStop = False
        Me.lockStat_Pic.Visible = False
        '
        'currLocalRecStatus_Txt
        '
        Me.currLocalRecStatus_Txt.AcceptsReturn = True
        Me.currLocalRecStatus_Txt.BackColor = System.Drawing.Color.Navy
        Me.currLocalRecStatus_Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.currLocalRecStatus_Txt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.currLocalRecStatus_Txt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.currLocalRecStatus_Txt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.currLocalRecStatus_Txt.Location = New System.Drawing.Point(272, 8)
        Me.currLocalRecStatus_Txt.MaxLength = 0
        Me.currLocalRecStatus_Txt.Name = "currLocalRecStatus_Txt"
        Me.currLocalRecStatus_Txt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.currLocalRecStatus_Txt.Size = New System.Drawing.Size(17, 13)
        Me.currLocalRecStatus_Txt.TabIndex = 5
        Me.currLocalRecStatus_Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.currLocalRecStatus_Txt.Visible = False
        '
        'currVZRecStatus_Txt
        '
        Me.currVZRecStatus_Txt.AcceptsReturn = True
        Me.currVZRecStatus_Txt.BackColor = System.Drawing.Color.Navy
        Me.currVZRecStatus_Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.currVZRecStatus_Txt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.currVZRecStatus_Txt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.currVZRecStatus_Txt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.currVZRecStatus_Txt.Location = New System.Drawing.Point(240, 8)
        Me.currVZRecStatus_Txt.MaxLength = 0
        Me.currVZRecStatus_Txt.Name = "currVZRecStatus_Txt"
        Me.currVZRecStatus_Txt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.currVZRecStatus_Txt.Size = New System.Drawing.Size(17, 13)
        Me.currVZRecStatus_Txt.TabIndex = 4
        Me.currVZRecStatus_Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.currVZRecStatus_Txt.Visible = False
        '
        'currRecStatus_Txt
        '
        Me.currRecStatus_Txt.AcceptsReturn = True
        Me.currRecStatus_Txt.BackColor = System.Drawing.Color.Navy
        Me.currRecStatus_Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.currRecStatus_Txt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.currRecStatus_Txt.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.currRecStatus_Txt.ForeColor = System.Drawing.Color.White
        Me.currRecStatus_Txt.Location = New System.Drawing.Point(216, 8)
        Me.currRecStatus_Txt.MaxLength = 0
        Me.currRecStatus_Txt.Name = "currRecStatus_Txt"
        Me.currRecStatus_Txt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.currRecStatus_Txt.Size = New System.Drawing.Size(25, 13)
        Me.currRecStatus_Txt.TabIndex = 3
        Me.currRecStatus_Txt.Text = "REC:"
        Me.currRecStatus_Txt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.currRecStatus_Txt.Visible = False
        '
        'camBrowserBorder
        '
        Me.camBrowserBorder.AllowDrop = True
        Me.camBrowserBorder.BackColor = System.Drawing.Color.Red
        Me.camBrowserBorder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.camBrowserBorder.Location = New System.Drawing.Point(0, 0)
        Me.camBrowserBorder.Name = "camBrowserBorder"
        Me.camBrowserBorder.Size = New System.Drawing.Size(304, 216)
        Me.camBrowserBorder.TabIndex = 13
        Me.camBrowserBorder.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(20, 163)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'MJPGLiveVideoCtrl
        '
        Me.MJPGLiveVideoCtrl.AutoStart = False
        Me.MJPGLiveVideoCtrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MJPGLiveVideoCtrl.CameraBrand = Nothing
        Me.MJPGLiveVideoCtrl.CameraName = Nothing
        Me.MJPGLiveVideoCtrl.CamIndex = 0
        Me.MJPGLiveVideoCtrl.ClickEnabled = True
        Me.MJPGLiveVideoCtrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MJPGLiveVideoCtrl.DispSpeedTest = False
        Me.MJPGLiveVideoCtrl.DownsampleWidth = 160
        Me.MJPGLiveVideoCtrl.Encrypted = False
        Me.MJPGLiveVideoCtrl.errorStreamWriter = Nothing
        Me.MJPGLiveVideoCtrl.FetchSpeedTest = False
        Me.MJPGLiveVideoCtrl.FisheyeCam = 0
        Me.MJPGLiveVideoCtrl.FisheyePan = 0.0!
        Me.MJPGLiveVideoCtrl.FisheyeTilt = 0.0!
        Me.MJPGLiveVideoCtrl.FisheyeViewMode = 1
        Me.MJPGLiveVideoCtrl.FisheyeZoom = 0.5!
        Me.MJPGLiveVideoCtrl.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MJPGLiveVideoCtrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MJPGLiveVideoCtrl.IsDownsample = False
        Me.MJPGLiveVideoCtrl.Location = New System.Drawing.Point(5, 10)
        Me.MJPGLiveVideoCtrl.MegaPixelCamera = False
        Me.MJPGLiveVideoCtrl.Name = "MJPGLiveVideoCtrl"
        Me.MJPGLiveVideoCtrl.NvrIP = Nothing
        Me.MJPGLiveVideoCtrl.Password = Nothing
        Me.MJPGLiveVideoCtrl.PTZType = PelneMex.CommonLib.EPtzType.Optical
        Me.MJPGLiveVideoCtrl.Size = New System.Drawing.Size(288, 200)
        Me.MJPGLiveVideoCtrl.StatusLblBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MJPGLiveVideoCtrl.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MJPGLiveVideoCtrl.TabIndex = 14
        Me.MJPGLiveVideoCtrl.Theme = 0
        Me.MJPGLiveVideoCtrl.TotalReconnAttempts = 10
        Me.MJPGLiveVideoCtrl.UseDispose = True
        Me.MJPGLiveVideoCtrl.UserName = Nothing
        Me.MJPGLiveVideoCtrl.ViewFR = 0
        '
        'httpReqSecs_Timer
        '
        Me.httpReqSecs_Timer.Interval = 1000
        '
        'browserProgressBar
        '
        Me.browserProgressBar.Location = New System.Drawing.Point(136, 8)
        Me.browserProgressBar.Name = "browserProgressBar"
        Me.browserProgressBar.Size = New System.Drawing.Size(72, 8)
        Me.browserProgressBar.TabIndex = 15
        Me.browserProgressBar.Visible = False
        '
        'BlinkBorderTimer
        '
        Me.BlinkBorderTimer.Interval = 500
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.White
        Me.lblStatus.Location = New System.Drawing.Point(0, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(304, 12)
        Me.lblStatus.TabIndex = 18
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'statusTextBox
        '
        Me.statusTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.statusTextBox.BackgroundImage = CType(resources.GetObject("statusTextBox.BackgroundImage"), System.Drawing.Image)
        Me.statusTextBox.Controls.Add(Me.Yellow_PicBox)
        Me.statusTextBox.Controls.Add(Me.Orange_PicBox)
        Me.statusTextBox.Controls.Add(Me.Red_PicBox)
        Me.statusTextBox.Controls.Add(Me.lblStatus)
        Me.statusTextBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.statusTextBox.ForeColor = System.Drawing.Color.White
        Me.statusTextBox.Location = New System.Drawing.Point(0, 212)
        Me.statusTextBox.Name = "statusTextBox"
        Me.statusTextBox.Size = New System.Drawing.Size(304, 12)
        Me.statusTextBox.TabIndex = 19
        Me.statusTextBox.Visible = False
        '
        'Yellow_PicBox
        '
        Me.Yellow_PicBox.BackColor = System.Drawing.Color.Gray
        Me.Yellow_PicBox.Image = CType(resources.GetObject("Yellow_PicBox.Image"), System.Drawing.Image)
        Me.Yellow_PicBox.Location = New System.Drawing.Point(188, -4)
        Me.Yellow_PicBox.Name = "Yellow_PicBox"
        Me.Yellow_PicBox.Size = New System.Drawing.Size(16, 16)
        Me.Yellow_PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Yellow_PicBox.TabIndex = 24
        Me.Yellow_PicBox.TabStop = False
        Me.Yellow_PicBox.Visible = False
        '
        'Orange_PicBox
        '
        Me.Orange_PicBox.BackColor = System.Drawing.Color.Gray
        Me.Orange_PicBox.Image = CType(resources.GetObject("Orange_PicBox.Image"), System.Drawing.Image)
        Me.Orange_PicBox.Location = New System.Drawing.Point(166, -4)
        Me.Orange_PicBox.Name = "Orange_PicBox"
        Me.Orange_PicBox.Size = New System.Drawing.Size(16, 16)
        Me.Orange_PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Orange_PicBox.TabIndex = 24
        Me.Orange_PicBox.TabStop = False
        Me.Orange_PicBox.Visible = False
        '
        'Red_PicBox
        '
        Me.Red_PicBox.BackColor = System.Drawing.Color.Gray
        Me.Red_PicBox.Image = CType(resources.GetObject("Red_PicBox.Image"), System.Drawing.Image)
        Me.Red_PicBox.Location = New System.Drawing.Point(118, -4)
        Me.Red_PicBox.Name = "Red_PicBox"
        Me.Red_PicBox.Size = New System.Drawing.Size(16, 16)
        Me.Red_PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Red_PicBox.TabIndex = 22
        Me.Red_PicBox.TabStop = False
        Me.Red_PicBox.Visible = False
        '
        'PanelcurrTimeTxt
        '
        Me.PanelcurrTimeTxt.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PanelcurrTimeTxt.BackgroundImage = CType(resources.GetObject("PanelcurrTimeTxt.BackgroundImage"), System.Drawing.Image)
        Me.PanelcurrTimeTxt.Controls.Add(Me.currTime_Txt)
        Me.PanelcurrTimeTxt.Location = New System.Drawing.Point(2, 0)
        Me.PanelcurrTimeTxt.Name = "PanelcurrTimeTxt"
        Me.PanelcurrTimeTxt.Size = New System.Drawing.Size(136, 13)
        Me.PanelcurrTimeTxt.TabIndex = 20
        Me.PanelcurrTimeTxt.Visible = False
        '
        'currTime_Txt
        '
        Me.currTime_Txt.BackColor = System.Drawing.Color.Transparent
        Me.currTime_Txt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.currTime_Txt.ForeColor = System.Drawing.Color.White
        Me.currTime_Txt.Location = New System.Drawing.Point(0, 0)
        Me.currTime_Txt.Name = "currTime_Txt"
        Me.currTime_Txt.Size = New System.Drawing.Size(136, 13)
        Me.currTime_Txt.TabIndex = 21
        '
        'MJPGPlaybackCtrl
        '
        Me.MJPGPlaybackCtrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MJPGPlaybackCtrl.CameraBrand = Nothing
        Me.MJPGPlaybackCtrl.CameraName = Nothing
        Me.MJPGPlaybackCtrl.CamIndex = 0
        Me.MJPGPlaybackCtrl.CANDISPSEC = False
        Me.MJPGPlaybackCtrl.ClickEnabled = False
        Me.MJPGPlaybackCtrl.CURR_DISP_TIME = New Date(CType(0, Long))
        Me.MJPGPlaybackCtrl.CURRSPEED = 0
        Me.MJPGPlaybackCtrl.Cursor = System.Windows.Forms.Cursors.Default
        Me.MJPGPlaybackCtrl.DownsampleWidth = 160
        Me.MJPGPlaybackCtrl.Encrypted = False
        Me.MJPGPlaybackCtrl.FIN_DISP_SEC = False
        Me.MJPGPlaybackCtrl.FishEyeCam = 0
        Me.MJPGPlaybackCtrl.FishEyePan = 0.0!
        Me.MJPGPlaybackCtrl.FishEyeTilt = 0.0!
        Me.MJPGPlaybackCtrl.FishEyeViewMode = 1
        Me.MJPGPlaybackCtrl.FishEyeZoom = 0.5!
        Me.MJPGPlaybackCtrl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MJPGPlaybackCtrl.FORWARD = True
        Me.MJPGPlaybackCtrl.FPSLimit = 30
        Me.MJPGPlaybackCtrl.IsDownsample = False
        Me.MJPGPlaybackCtrl.Location = New System.Drawing.Point(5, 22)
        Me.MJPGPlaybackCtrl.MegaPixelCamera = False
        Me.MJPGPlaybackCtrl.Name = "MJPGPlaybackCtrl"
        Me.MJPGPlaybackCtrl.Password = Nothing
        Me.MJPGPlaybackCtrl.PAUSE = False
        Me.MJPGPlaybackCtrl.SELECTED = False
        Me.MJPGPlaybackCtrl.SHOWLIVEVIDEO = False
        Me.MJPGPlaybackCtrl.ShowNextFrame = False
        Me.MJPGPlaybackCtrl.Size = New System.Drawing.Size(288, 176)
        Me.MJPGPlaybackCtrl.StatusLblBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MJPGPlaybackCtrl.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MJPGPlaybackCtrl.SyncPlayback = False
        Me.MJPGPlaybackCtrl.TabIndex = 21
        Me.MJPGPlaybackCtrl.THEME = CType(0, Short)
        Me.MJPGPlaybackCtrl.UserName = Nothing
        Me.MJPGPlaybackCtrl.ViewFR = 0
        Me.MJPGPlaybackCtrl.ZerverIP = Nothing
        '
        'imgListColors
        '
        Me.imgListColors.ImageStream = CType(resources.GetObject("imgListColors.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListColors.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListColors.Images.SetKeyName(0, "")
        Me.imgListColors.Images.SetKeyName(1, "")
        '
        'Green_PicBox
        '
        Me.Green_PicBox.BackColor = System.Drawing.Color.Gray
        Me.Green_PicBox.Image = CType(resources.GetObject("Green_PicBox.Image"), System.Drawing.Image)
        Me.Green_PicBox.Location = New System.Drawing.Point(144, 208)
        Me.Green_PicBox.Name = "Green_PicBox"
        Me.Green_PicBox.Size = New System.Drawing.Size(16, 16)
        Me.Green_PicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Green_PicBox.TabIndex = 23
        Me.Green_PicBox.TabStop = False
        Me.Green_PicBox.Visible = False
        '
        'MPEGACCCtrl
        '
        Me.MPEGACCCtrl.AutoStart = False
        Me.MPEGACCCtrl.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MPEGACCCtrl.CameraBrand = Nothing
        Me.MPEGACCCtrl.CameraName = Nothing
        Me.MPEGACCCtrl.CamIndex = 0
        Me.MPEGACCCtrl.ClickEnabled = False
        Me.MPEGACCCtrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MPEGACCCtrl.DownsampleWidth = 160
        Me.MPEGACCCtrl.Encrypted = False
        Me.MPEGACCCtrl.errorStreamWriter = Nothing
        Me.MPEGACCCtrl.FisheyeCam = 0
        Me.MPEGACCCtrl.FisheyePan = 0.0!
        Me.MPEGACCCtrl.FisheyeTilt = 0.0!
        Me.MPEGACCCtrl.FisheyeViewMode = 1
        Me.MPEGACCCtrl.FisheyeZoom = 0.5!
        Me.MPEGACCCtrl.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MPEGACCCtrl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.MPEGACCCtrl.IsDownsample = False
        Me.MPEGACCCtrl.Location = New System.Drawing.Point(12, 20)
        Me.MPEGACCCtrl.MegaPixelCamera = False
        Me.MPEGACCCtrl.Name = "MPEGACCCtrl"
        Me.MPEGACCCtrl.NVRIP = Nothing
        Me.MPEGACCCtrl.Password = Nothing
        Me.MPEGACCCtrl.PTZType = PelneMex.CommonLib.EPtzType.Optical
        Me.MPEGACCCtrl.RaiseEventForEverySecond = False
        Me.MPEGACCCtrl.Size = New System.Drawing.Size(277, 182)
        Me.MPEGACCCtrl.StatusLblBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.MPEGACCCtrl.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MPEGACCCtrl.SyncPlayback = False
        Me.MPEGACCCtrl.TabIndex = 24
        Me.MPEGACCCtrl.Theme = 0
        Me.MPEGACCCtrl.TotalReconnAttempts = 5
        Me.MPEGACCCtrl.UseDispose = True
        Me.MPEGACCCtrl.UserName = Nothing
        Me.MPEGACCCtrl.ViewFR = 0
        Me.MPEGACCCtrl.VZTimeOffset = CType(0, Long)
        '
        'openCameraCtrl
        '
        Me.AllowDrop = True
        Me.BackColor = System.Drawing.Color.Gray
        Me.Controls.Add(Me.Green_PicBox)
        Me.Controls.Add(Me.PanelcurrTimeTxt)
        Me.Controls.Add(Me.alertLabel)
        Me.Controls.Add(Me.browserProgressBar)
        Me.Controls.Add(Me.recStatus_Pic)
        Me.Controls.Add(Me.lockStat_Pic)
        Me.Controls.Add(Me.currLocalRecStatus_Txt)
        Me.Controls.Add(Me.currVZRecStatus_Txt)
        Me.Controls.Add(Me.currRecStatus_Txt)
        Me.Controls.Add(Me.statusTextBox)
        Me.Controls.Add(Me.MPEGACCCtrl)
        Me.Controls.Add(Me.MJPGPlaybackCtrl)
        Me.Controls.Add(Me.MJPGLiveVideoCtrl)
        Me.Controls.Add(Me.camBrowserBorder)
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "openCameraCtrl"
        Me.Size = New System.Drawing.Size(304, 224)
        CType(Me.recStatus_Pic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lockStat_Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.statusTextBox.ResumeLayout(False)
        CType(Me.Yellow_PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Orange_PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Red_PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelcurrTimeTxt.ResumeLayout(False)
        CType(Me.Green_PicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
