<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ACCPlaybackUIWrapperCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ACCPlaybackUIWrapperCtrl))
        Me.ACCDownloader = New com.mivibex.Download.MivibexRecorder()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.panelStatusBar = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.VelnerioPlaybackInteropCtrl = New AxNVRPLAYERUILib.AxVelnerioPlayerUI()
        Me.panelStatusBar.SuspendLayout()
        CType(Me.VelnerioPlaybackInteropCtrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ACCDownloader
        '
        Me.ACCDownloader.ADD_OVERLAY_TEXT = False
        Me.ACCDownloader.AllowDrop = True
        Me.ACCDownloader.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ACCDownloader.CameraBrand = Nothing
        Me.ACCDownloader.CameraName = Nothing
        Me.ACCDownloader.CamIndex = 0
        Me.ACCDownloader.ClickEnabled = False
        Me.ACCDownloader.CONVERSION_CTRLS_VISIBLE = False
        Me.ACCDownloader.CURR_DISP_TIME = New Date(CType(0, Long))
        Me.ACCDownloader.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACCDownloader.Encrypted = False
        Me.ACCDownloader.EXPORT_PANEL_HOVER = False
        Me.ACCDownloader.FOR_EXPORT_ONLY = False
        Me.ACCDownloader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ACCDownloader.Location = New System.Drawing.Point(342, 277)
        Me.ACCDownloader.MegaPixelCamera = False
        Me.ACCDownloader.Name = "ACCDownloader"
        Me.ACCDownloader.Password = Nothing
        Me.ACCDownloader.SELECTED = False
        Me.ACCDownloader.SHOWPBCTRLS = True
        Me.ACCDownloader.Size = New System.Drawing.Size(19, 37)
        Me.ACCDownloader.StatusLblBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ACCDownloader.StatusLblBorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ACCDownloader.TabIndex = 1
        Me.ACCDownloader.THEME = CType(0, Short)
        Me.ACCDownloader.UserName = Nothing
        Me.ACCDownloader.ViewFR = 0
        Me.ACCDownloader.Visible = False
        Me.ACCDownloader.ZerverIP = Nothing
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.Transparent
        Me.lblTime.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblTime.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime.ForeColor = System.Drawing.Color.White
        Me.lblTime.Location = New System.Drawing.Point(0, 0)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(378, 14)
        Me.lblTime.TabIndex = 3
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panelStatusBar
        '
        Me.panelStatusBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.panelStatusBar.Controls.Add(Me.lblTime)
        Me.panelStatusBar.Controls.Add(Me.lblStatus)
        Me.panelStatusBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelStatusBar.ForeColor = System.Drawing.Color.White
        Me.panelStatusBar.Location = New System.Drawing.Point(0, 320)
        Me.panelStatusBar.Name = "panelStatusBar"
        Me.panelStatusBar.Size = New System.Drawing.Size(378, 14)
        Me.panelStatusBar.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.White
        Me.lblStatus.Location = New System.Drawing.Point(298, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 14)
        Me.lblStatus.TabIndex = 8
        '
        'VelnerioPlaybackInteropCtrl
        '
        Me.VelnerioPlaybackInteropCtrl.Enabled = True
        Me.VelnerioPlaybackInteropCtrl.Location = New System.Drawing.Point(0, 0)
        Me.VelnerioPlaybackInteropCtrl.Name = "VelnerioPlaybackInteropCtrl"
        Me.VelnerioPlaybackInteropCtrl.OcxState = CType(resources.GetObject("VelnerioPlaybackInteropCtrl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.VelnerioPlaybackInteropCtrl.Size = New System.Drawing.Size(400, 300)
        Me.VelnerioPlaybackInteropCtrl.TabIndex = 7
        '
        'ACCPlaybackUIWrapperCtrl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.panelStatusBar)
        Me.Controls.Add(Me.VelnerioPlaybackInteropCtrl)
        Me.Controls.Add(Me.ACCDownloader)
        Me.Name = "ACCPlaybackUIWrapperCtrl"
        Me.Size = New System.Drawing.Size(378, 334)
        Me.panelStatusBar.ResumeLayout(False)
        Me.panelStatusBar.PerformLayout()
        CType(Me.VelnerioPlaybackInteropCtrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ACCDownloader As com.mivibex.Download.MivibexRecorder
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Private WithEvents panelStatusBar As System.Windows.Forms.Panel
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents VelnerioPlaybackInteropCtrl As AxNVRPLAYERUILib.AxVelnerioPlayerUI

End Class
