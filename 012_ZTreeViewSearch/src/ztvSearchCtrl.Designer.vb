Partial Class ztvSearchCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents btnSearch As System.Windows.Forms.Button
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Public WithEvents txtSearchTxt As System.Windows.Forms.TextBox
    Public WithEvents ZTreeView1 As ZTreeViewControl.ZTreeView
    Friend WithEvents mnuFind As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuShowSearchPnl As System.Windows.Forms.MenuItem
    Friend WithEvents chkBx_MatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents mnuCheckAllNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUncheckAllNodes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowCheckBoxes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHideCheckBoxes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepCheckBox As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepCheckAll As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ztvSearchCtrl))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.mnuFind = New System.Windows.Forms.MenuItem()
        Me.mnuShowSearchPnl = New System.Windows.Forms.MenuItem()
        Me.mnuSepCheckBox = New System.Windows.Forms.MenuItem()
        Me.mnuShowCheckBoxes = New System.Windows.Forms.MenuItem()
        Me.mnuHideCheckBoxes = New System.Windows.Forms.MenuItem()
        Me.mnuCheckAllNodes = New System.Windows.Forms.MenuItem()
        Me.mnuUncheckAllNodes = New System.Windows.Forms.MenuItem()
        Me.txtSearchTxt = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkBx_MatchCase = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ZTreeView1 = New ZTreeViewControl.ZTreeView()
        Me.mnuSepCheckAll = New System.Windows.Forms.MenuItem()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFind, Me.mnuShowSearchPnl, Me.mnuSepCheckBox, Me.mnuShowCheckBoxes, Me.mnuHideCheckBoxes, Me.mnuSepCheckAll, Me.mnuCheckAllNodes, Me.mnuUncheckAllNodes})
        '
        'mnuFind
        '
        Me.mnuFind.Index = 0
        Me.mnuFind.Text = "Find"
        '
        'mnuShowSearchPnl
        '
        Me.mnuShowSearchPnl.Index = 1
        Me.mnuShowSearchPnl.Text = "Show Search Panel"
        '
        'mnuSepCheckBox
        '
        Me.mnuSepCheckBox.Index = 2
        Me.mnuSepCheckBox.Text = "-"
        '
        'mnuShowCheckBoxes
        '
        Me.mnuShowCheckBoxes.Index = 3
        Me.mnuShowCheckBoxes.Text = "Show Checkboxes"
        '
        'mnuHideCheckBoxes
        '
        Me.mnuHideCheckBoxes.Index = 4
        Me.mnuHideCheckBoxes.Text = "Hide Checkboxes"
        '
        'mnuCheckAllNodes
        '
        Me.mnuCheckAllNodes.Index = 6
        Me.mnuCheckAllNodes.Text = "Check All"
        Me.mnuCheckAllNodes.Visible = False
        '
        'mnuUncheckAllNodes
        '
        Me.mnuUncheckAllNodes.Index = 7
        Me.mnuUncheckAllNodes.Text = "Uncheck All"
        Me.mnuUncheckAllNodes.Visible = False
        '
        'txtSearchTxt
        '
        Me.txtSearchTxt.Location = New System.Drawing.Point(32, 8)
        Me.txtSearchTxt.MaxLength = 100
        Me.txtSearchTxt.Name = "txtSearchTxt"
        Me.txtSearchTxt.Size = New System.Drawing.Size(120, 20)
        Me.txtSearchTxt.TabIndex = 1
        Me.txtSearchTxt.Text = ""
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.btnSearch.Image = CType(resources.GetObject("btnSearch.Image"), System.Drawing.Image)
        Me.btnSearch.Location = New System.Drawing.Point(160, 8)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(32, 24)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.btnSearch, "Find")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.Panel1.Controls.Add(Me.chkBx_MatchCase)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtSearchTxt)
        Me.Panel1.Controls.Add(Me.btnSearch)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 192)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(264, 32)
        Me.Panel1.TabIndex = 3
        Me.Panel1.Visible = False
        '
        'chkBx_MatchCase
        '
        Me.chkBx_MatchCase.ForeColor = System.Drawing.Color.Black
        Me.chkBx_MatchCase.Location = New System.Drawing.Point(200, 8)
        Me.chkBx_MatchCase.Name = "chkBx_MatchCase"
        Me.chkBx_MatchCase.Size = New System.Drawing.Size(64, 24)
        Me.chkBx_MatchCase.TabIndex = 4
        Me.chkBx_MatchCase.Text = "Match case"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Find:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZTreeView1
        '
        Me.ZTreeView1.BackColor = System.Drawing.SystemColors.Window
        Me.ZTreeView1.ContextMenu = Me.ContextMenu1
        Me.ZTreeView1.CURSOR_FILE = Nothing
        Me.ZTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZTreeView1.ImageIndex = -1
        Me.ZTreeView1.Location = New System.Drawing.Point(0, 0)
        Me.ZTreeView1.Name = "ZTreeView1"
        Me.ZTreeView1.SelectedImageIndex = -1
        Me.ZTreeView1.Size = New System.Drawing.Size(264, 192)
        Me.ZTreeView1.TabIndex = 4
        Me.ZTreeView1.ToolTipVisible = True
        Me.ZTreeView1.TreeView_SearchResultFont = Nothing
        Me.ZTreeView1.TreeView_SearchResultForeColor = System.Drawing.Color.Empty
        '
        'mnuSepCheckAll
        '
        Me.mnuSepCheckAll.Index = 5
        Me.mnuSepCheckAll.Text = "-"
        Me.mnuSepCheckAll.Visible = False
        '
        'ztvSearchCtrl
        '
        Me.Controls.Add(Me.ZTreeView1)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ztvSearchCtrl"
        Me.Size = New System.Drawing.Size(264, 224)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
