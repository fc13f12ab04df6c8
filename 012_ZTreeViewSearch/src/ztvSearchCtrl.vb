Imports ZTreeViewControl

Public Class ztvSearchCtrl
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Kept separately from ZTreeView1.TreeView_SearchResultFont. doSearch reads only this field.
    ''' </summary>
    Private mSearchResFont As Font
    Private mSearchResForeColor As Color
    ''' <summary>
    ''' Starts as True to match ZTreeView1.ToolTipVisible in the designer, because the getter
    ''' returns this field and does not read the tree.
    ''' </summary>
    Private mToolTipVisible As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Events"
    ''' <summary>
    ''' These events are passed on with the inner ZTreeView1 as sender, not this control, so
    ''' handlers that cast sender get the tree view.
    ''' </summary>
    Public Event TreeView_Clicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event TreeView_DoubleClicked(ByVal sender As Object, ByVal e As EventArgs)
    Public Event TreeView_ItemDragged(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
    Public Event TreeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event TreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
    Public Event TreeView_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs)
    Public Event TreeView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Event TreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
#End Region

#Region "Properties"

    ''' <summary>
    ''' Sets or gets the searchpanel visibility. If you don't want the end-user to see any kind of search widgets just set this property to False.
    ''' </summary>
    Public Property SearchPanelVisible() As Boolean
        Get
            Return Panel1.Visible
        End Get
        Set(ByVal Value As Boolean)
            Panel1.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or get the font of the nodes that met the search criteria after performing the Find operation
    ''' </summary>
    ''' <remarks>By default if this property is not set it will have the value = Nothing and the node's font will not be changed </remarks>
    Public Property TreeView_SearchResultFont() As Font
        Get
            Return mSearchResFont
        End Get
        Set(ByVal Value As Font)
            mSearchResFont = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or get the forecolor of the nodes that met the search criteria after performing the Find operation
    ''' </summary>
    ''' <remarks>By default if this property is not set it will have the value = Empty and the node's forecolor will not be changed </remarks>
    Public Property TreeView_SearchResultForeColor() As Color
        Get
            Return mSearchResForeColor
        End Get
        Set(ByVal Value As Color)
            mSearchResForeColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or get the ZTreeViewControl configurable cursor while dragging
    ''' </summary>
    ''' <remarks>You must create a cursor named Document.cur in your project and set CURSOR_FILE property to Document.cur or "Document.cur"</remarks>
    Public Property TreeView_CURSOR_FILE() As String
        Get
            Return ZTreeView1.CURSOR_FILE
        End Get
        Set(ByVal Value As String)
            ZTreeView1.CURSOR_FILE = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets or gets the tooltip visibility
    ''' </summary>
    ''' <remarks>When hovering ontop of the end nodes for which DragDrop is restricted the tooltip text is automatically added to the disabled node. 
    ''' Those tooltips need to be enabled to be manipulated</remarks>
    Public Property ToolTipVisible() As Boolean
        Get
            Return mToolTipVisible
        End Get
        Set(ByVal Value As Boolean)
            mToolTipVisible = Value
            ZTreeView1.ToolTipVisible = mToolTipVisible
        End Set
    End Property

    ''' <summary>
    ''' Set or get the slected node of the TreeView control. Needed for drag&drop operations and Undo/Redo operations
    ''' </summary>
    ''' <remarks>You can use this property to set from the solution level which is the slected node </remarks>
    Public Property TreeView_SelectedNode() As TreeNode
        Get
            Return ZTreeView1.SelectedNode
        End Get
        Set(ByVal Value As TreeNode)
            ZTreeView1.SelectedNode = Value
        End Set
    End Property

    ''' <summary>
    ''' Set or get the AllowDrop property value
    ''' </summary>
    ''' <remarks>Set this property to true to be able to drag or drop nodes inside the TreeView control </remarks>
    Public Property TreeView_AllowDrop() As Boolean
        Get
            Return ZTreeView1.AllowDrop
        End Get
        Set(ByVal Value As Boolean)
            ZTreeView1.AllowDrop = Value
        End Set
    End Property
#End Region

#Region "Auxiliary public procedures"


    ''' <summary>
    ''' Retrieves this ZTreeView Nodes collection
    ''' </summary>
    Public Function getTreeViewNodes() As System.Windows.Forms.TreeNodeCollection
        Return ZTreeView1.Nodes
    End Function

#End Region

#Region "Private methods"
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        doSearch(txtSearchTxt.Text, False, True, False)
    End Sub

    ''' <summary>
    ''' Adds the input menuItem to the ContextMenu1
    ''' </summary>
    ''' <param name="mnuItm"></param>
    Public Sub addCntxtMenuItem(ByVal mnuItm As MenuItem)
        ContextMenu1.MenuItems.Add(mnuItm)
    End Sub

    Public Enum EOperation
        Add = 1
        Remove = 2
        Enable = 3
        Disable = 4
        Checked = 5
        UnChecked = 6
    End Enum

    ''' <summary>
    ''' Adds/Removes/Enables/Disables Context Menu Items
    ''' </summary>
    ''' <param name="mnuItm"></param>
    ''' <param name="Oper"></param>
    Public Sub editContextMenu(ByVal mnuItm As MenuItem, ByVal Oper As EOperation)
        ' Values outside EOperation, such as 0, match no case and leave the menu unchanged.
        Select Case Oper
            Case EOperation.Add
                ' Only top-level items of ContextMenu1 are searched, so items inside a submenu are
                ' never found. Adding an item that is already there does nothing.
                If ContextMenu1.MenuItems.Contains(mnuItm) = False Then
                    ContextMenu1.MenuItems.Add(mnuItm)
                End If
            Case EOperation.Remove
                If ContextMenu1.MenuItems.Contains(mnuItm) Then
                    ContextMenu1.MenuItems.Remove(mnuItm)
                End If
            ' Enable, Disable, Checked and UnChecked do nothing for an item that is not in the
            ' menu.
            Case EOperation.Enable
                If ContextMenu1.MenuItems.Contains(mnuItm) Then
                    Dim nInd As Integer = ContextMenu1.MenuItems.IndexOf(mnuItm)
                    ContextMenu1.MenuItems(nInd).Enabled = True
                End If
            Case EOperation.Disable
                If ContextMenu1.MenuItems.Contains(mnuItm) Then
                    Dim nInd As Integer = ContextMenu1.MenuItems.IndexOf(mnuItm)
                    ContextMenu1.MenuItems(nInd).Enabled = False
                End If
            Case EOperation.Checked
                If ContextMenu1.MenuItems.Contains(mnuItm) Then
                    Dim nInd As Integer = ContextMenu1.MenuItems.IndexOf(mnuItm)
                    ContextMenu1.MenuItems(nInd).Checked = True
                End If
            Case EOperation.UnChecked
                If ContextMenu1.MenuItems.Contains(mnuItm) Then
                    Dim nInd As Integer = ContextMenu1.MenuItems.IndexOf(mnuItm)
                    ContextMenu1.MenuItems(nInd).Checked = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The old highlighting is cleared before the empty-text check, so an empty search still
    ''' removes earlier highlights unless bPreserveOld is True.
    ''' </summary>
    Public Sub doSearch(ByVal txtStr As String, ByVal matchCase As Boolean, Optional ByVal bShowMsgBox As Boolean = True, Optional ByVal bPreserveOld As Boolean = False)
        If bPreserveOld.Equals(False) Then
            setAllNodesToDefaultFont(ZTreeView1.Nodes)
        End If
        ' A Nothing txtStr is not handled here and fails on Length.
        If txtStr.Length = 0 Then
            If bShowMsgBox.Equals(True) Then
                MessageBox.Show("Search text cannot be empty!", "Empty text", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Exit Sub
        End If
        ' Every item FindByName returns must be a ZTreeNode, or the cast below throws.
        Dim arrNodes As ArrayList = ZTreeView1.FindByName(txtStr, matchCase)
        If arrNodes IsNot Nothing AndAlso arrNodes.Count <> 0 Then
            Dim nodeTree As ZTreeNode
            Dim i As Integer
            For i = 0 To arrNodes.Count - 1
                nodeTree = CType(arrNodes(i), ZTreeNode)
                ' When the search style properties were never set, Nothing and Color.Empty make a
                ' WinForms node fall back to the tree's own font and forecolor.
                nodeTree.NodeFont = mSearchResFont
                nodeTree.ForeColor = mSearchResForeColor
                ' Each match's parents are expanded and the tree scrolls to it, so with several
                ' matches the last one ends up in view.
                nodeTree.EnsureVisible()
            Next i
        Else
            If bShowMsgBox.Equals(True) Then
                MessageBox.Show("No matches found", "Search finished!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Resets the font and forecolor of all nodes in the collection and their children to the TreeView defaults
    ''' </summary>
    ''' <param name="tnColl">This will be ZTreeView1.Nodes.</param>
    Public Sub setAllNodesToDefaultFont(ByVal tnColl As TreeNodeCollection)
        Dim trvNode As ZTreeNode
        ' Walks the whole subtree depth first, and every node must be a ZTreeNode or the loop
        ' throws.
        For Each trvNode In tnColl
            ' This gives the node an explicit font and color copied from the tree, not Nothing, so
            ' later changes to the tree's Font or ForeColor do not reach these nodes.
            trvNode.NodeFont = Me.ZTreeView1.Font
            trvNode.ForeColor = Me.ZTreeView1.ForeColor
            setAllNodesToDefaultFont(trvNode.Nodes)
        Next
    End Sub

    Public Sub setContextMenuVisible(ByVal bCheckBoxes As Boolean)
        ' This affects only the two checkbox items. The mnuSepCheckBox separator above them stays
        ' visible.
        mnuShowCheckBoxes.Visible = bCheckBoxes
        mnuHideCheckBoxes.Visible = bCheckBoxes
    End Sub

    Public Sub setNodeToDefaultFont(ByVal treeNode As TreeNode)
        treeNode.NodeFont = ZTreeView1.Font
        treeNode.ForeColor = ZTreeView1.ForeColor
    End Sub
#End Region

#Region "Event handlers"

    Private Sub ZTreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZTreeView1.DoubleClick
        RaiseEvent TreeView_DoubleClicked(sender, e)
    End Sub

    Private Sub ZTreeView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZTreeView1.Click
        RaiseEvent TreeView_Clicked(sender, e)
    End Sub

    Private Sub ZTreeView1_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ZTreeView1.ItemDrag
        RaiseEvent TreeView_ItemDragged(sender, e)
    End Sub

    Private Sub ZTreeView1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ZTreeView1.DragEnter
        RaiseEvent TreeView_DragEnter(sender, e)
    End Sub

    Private Sub ZTreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZTreeView1.MouseDown
        RaiseEvent TreeView_MouseDown(sender, e)
    End Sub

    Private Sub mnuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        Dim strTextVal As String
        strTextVal = InputBox("Find what: ", "Find")
        ' InputBox returns an empty string when the user cancels, so Cancel ends here silently
        ' without the empty-text message.
        If strTextVal.Length = 0 Then
            Exit Sub
        End If
        doSearch(strTextVal, False)
    End Sub

    Private Sub Panel1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel1.VisibleChanged
        ' This runs on every visibility change while the parent is shown, including one made
        ' through SearchPanelVisible, which keeps the menu checkmark in step with the panel.
        If Panel1.Parent IsNot Nothing AndAlso Not Panel1.Parent.Visible Then
            Exit Sub
        End If
        setPanelVisibility(Panel1.Visible)
    End Sub

    ''' <summary>
    ''' Shows or hides the search panel and updates the related menu item
    ''' </summary>
    ''' <param name="isVisible"></param>
    Private Sub setPanelVisibility(ByVal isVisible As Boolean)
        ' Assigning the value the panel already has does not raise VisibleChanged again, so
        ' calling this from the VisibleChanged handler does not recurse.
        Panel1.Visible = isVisible
        If isVisible.Equals(False) Then
            Panel1.Dock = DockStyle.None
            Panel1.SendToBack()
            mnuShowSearchPnl.Checked = False
        Else
            Panel1.Dock = DockStyle.Bottom
            Panel1.BringToFront()
            mnuShowSearchPnl.Checked = True
        End If
    End Sub

    Private Sub mnuShowSearchPnl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowSearchPnl.Click
        ' The checkmark is flipped first and then used as the new visibility. For example, a
        ' checked item becomes unchecked and the panel is hidden.
        mnuShowSearchPnl.Checked = Not mnuShowSearchPnl.Checked
        setPanelVisibility(mnuShowSearchPnl.Checked)
    End Sub

    Private Sub ZTreeView1_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles ZTreeView1.GiveFeedback
        RaiseEvent TreeView_GiveFeedback(sender, e)
    End Sub

    Private Sub ZTreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ZTreeView1.AfterSelect
        RaiseEvent TreeView_AfterSelect(sender, e)
    End Sub

    Private Sub mnuCheckAllNodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCheckAllNodes.Click
        setAllTreeNodesChecked(True)
    End Sub

    ''' <param name="bIsChecked">The value of the Checked property of the TopNode property of the ZTreeView</param>
    Private Sub setAllTreeNodesChecked(ByVal bIsChecked As Boolean)
        ' An empty tree has no TopNode, so without this check the next line would throw.
        If ZTreeView1.GetNodeCount(True) > 0 Then
            ' Only TopNode, the first node in view, is set here. Whether other nodes follow it
            ' depends on ZTreeView.
            ZTreeView1.TopNode.Checked = bIsChecked
        End If
    End Sub

    Private Sub mnuUncheckAllNodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUncheckAllNodes.Click
        setAllTreeNodesChecked(False)
    End Sub

    Private Sub mnuShowCheckBoxes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShowCheckBoxes.Click
        ' Check All, Uncheck All and their separator are hidden at design time and appear only
        ' once checkboxes are shown.
        ZTreeView1.CheckBoxes = True
        mnuSepCheckAll.Visible = True
        mnuCheckAllNodes.Visible = True
        mnuUncheckAllNodes.Visible = True
    End Sub

    Private Sub mnuHideCheckBoxes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHideCheckBoxes.Click
        ZTreeView1.CheckBoxes = False
        mnuSepCheckAll.Visible = False
        mnuCheckAllNodes.Visible = False
        mnuUncheckAllNodes.Visible = False
    End Sub

    Private Sub ZTreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ZTreeView1.DragDrop
        RaiseEvent TreeView_DragDrop(sender, e)
    End Sub

#End Region

End Class
