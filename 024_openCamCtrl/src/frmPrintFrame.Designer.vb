Partial Class frmPrintFrame
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents panelTop As System.Windows.Forms.Panel
    Friend WithEvents picCurrentFrame As System.Windows.Forms.PictureBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents sfdSaveFrame As System.Windows.Forms.SaveFileDialog
    Friend WithEvents pdPrintFrame As System.Windows.Forms.PrintDialog
    Friend WithEvents ToolTipPrint As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmPrintFrame))
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.picCurrentFrame = New System.Windows.Forms.PictureBox()
        Me.sfdSaveFrame = New System.Windows.Forms.SaveFileDialog()
        Me.pdPrintFrame = New System.Windows.Forms.PrintDialog()
        Me.ToolTipPrint = New System.Windows.Forms.ToolTip(Me.components)
        Me.panelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelTop
        '
        Me.panelTop.Controls.Add(Me.btnSave)
        Me.panelTop.Controls.Add(Me.btnPrint)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(424, 24)
        Me.panelTop.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(360, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(32, 24)
        Me.btnSave.TabIndex = 1
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipPrint.SetToolTip(Me.btnSave, "Save Image")
        '
        'btnPrint
        '
        Me.btnPrint.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Location = New System.Drawing.Point(392, 0)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(32, 24)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTipPrint.SetToolTip(Me.btnPrint, "Print Image")
        '
        'picCurrentFrame
        '
        Me.picCurrentFrame.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picCurrentFrame.Location = New System.Drawing.Point(0, 24)
        Me.picCurrentFrame.Name = "picCurrentFrame"
        Me.picCurrentFrame.Size = New System.Drawing.Size(424, 310)
        Me.picCurrentFrame.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picCurrentFrame.TabIndex = 1
        Me.picCurrentFrame.TabStop = False
        '
        'frmPrintFrame
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(424, 334)
        Me.Controls.Add(picCurrentFrame)
        Me.Controls.Add(panelTop)
        Me.MaximizeBox = False
        Me.Name = "frmPrintFrame"
        Me.Text = "Video Frame"
        Me.panelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
