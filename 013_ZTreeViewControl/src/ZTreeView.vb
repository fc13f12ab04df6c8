' Extends the WinForms TreeView with text search that restyles matching nodes, key lookup across
' all roots, a drag cursor loaded from a file, check boxes that cascade to descendants, and an
' option to turn off node tooltips. A search first resets every node's font and color. It then
' runs the recursive ZTreeNode search on each root and restyles the hits with the configured
' result font and color. The cached drag cursor is shared between drag feedback and disposal. The
' Find menu item's handler asks for text and calls doSearch, which callers can also use directly.
Imports System.Windows.Forms


<Serializable()> Partial Public Class ZTreeView
    Inherits TreeView


    ''' <summary>
    ''' Path set through CURSOR_FILE; GiveFeedback reads it on every call, so a change takes effect
    ''' during the next drag.
    ''' </summary>
    Dim strCURSOR_FILE As String
    Private mToolTipVisible As Boolean = True
    ''' <summary>
    ''' Win32 tree-view window style that suppresses node tooltips.
    ''' </summary>
    Private Const TVS_NOTOOLTIPS As Integer = &H80
    Private mSearchResFont As Font
    Private mSearchResForeColor As Color
    ''' <summary>
    ''' Cursor loaded from the file named in mDragCursorFile; it is kept across GiveFeedback calls
    ''' so each path is loaded once, and it is disposed by this control.
    ''' </summary>
    Private mDragCursor As Cursor
    Private mDragCursorFile As String


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' FileNameEditor gives this property a file picker in the designer's property grid.
    ''' </summary>
    <System.ComponentModel.Description("Display the image while Dragging "), _
     System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.FileNameEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property CURSOR_FILE() _
            As String
        Get
            Return strCURSOR_FILE
        End Get
        Set(ByVal value As String)
            strCURSOR_FILE = value
        End Set
    End Property

    ''' <summary>
    ''' Font that doSearch applies to matches; left as Nothing, matches keep the tree's font.
    ''' </summary>
    Public Property TreeView_SearchResultFont() As Font
        Get
            Return mSearchResFont
        End Get
        Set(ByVal value As Font)
            mSearchResFont = value
        End Set
    End Property

    Public Property TreeView_SearchResultForeColor() As Color
        Get
            Return mSearchResForeColor
        End Get
        Set(ByVal value As Color)
            mSearchResForeColor = value
        End Set
    End Property

    Public Property ToolTipVisible() As Boolean
        Set(ByVal value As Boolean)
            mToolTipVisible = value
        End Set
        Get
            Return mToolTipVisible
        End Get
    End Property

    ''' <summary>
    ''' The style bit is read only when the window handle is created. Setting ToolTipVisible does
    ''' not recreate the handle, so set it before the control is shown.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            If Not mToolTipVisible Then
                cp.Style = cp.Style Or TVS_NOTOOLTIPS
            End If

            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Replaces the control's ContextMenu with a one-item Find menu. Because mnuFind_Click is
    ''' attached with Handles, assigning a new MenuItem to mnuFind moves the handler onto it.
    ''' </summary>
    Private Function doAddCustomCtrls()

        mnuFind = New MenuItem
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
        Me.SuspendLayout()
        Me.ContextMenu2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {mnuFind})
        mnuFind.Index = 0
        mnuFind.Text = "Find"
        Me.ContextMenu = Me.ContextMenu2
        Me.ResumeLayout(False)
    End Function

    Private Sub mnuFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFind.Click
        ' InputBox returns an empty string on cancel; a non-zero Length converts to True. Searches
        ' started from the menu ignore case.
        Dim srchStr As String = InputBox("Find what: ", "Find")
        If srchStr.Length Then
            doSearch(srchStr, False)
        End If
    End Sub

    ''' <summary>
    ''' Recursive over the whole subtree; a child that is not a ZTreeNode makes the For Each cast
    ''' throw.
    ''' </summary>
    Private Sub setAllNodesToDefaultFont(ByVal tnColl As TreeNodeCollection)
        For Each ztn As ZTreeNode In tnColl
            ztn.NodeFont = Me.Font
            ztn.ForeColor = Me.ForeColor
            setAllNodesToDefaultFont(ztn.Nodes)
        Next
    End Sub

    Private Sub DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragEnter
        ' Every drag over the control is accepted as a move, whatever data it carries.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles MyBase.GiveFeedback
        Try

            ' Turning off the default cursors is what keeps the Cursor.Current assignment below in
            ' effect during the drag.
            e.UseDefaultCursors = False
            If Not strCURSOR_FILE = "" And IO.File.Exists(strCURSOR_FILE) Then
                ' mDragCursorFile starts as Nothing, which VB compares as an empty string, so the
                ' first drag always loads the cursor. Later drags reload it only when the path
                ' changed, disposing the old cursor first.
                If mDragCursorFile <> strCURSOR_FILE Then
                    If mDragCursor IsNot Nothing Then mDragCursor.Dispose()
                    mDragCursor = New Cursor(strCURSOR_FILE)
                    mDragCursorFile = strCURSOR_FILE
                End If
                Cursor.Current = mDragCursor
            Else
                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub ZTreeView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If mDragCursor IsNot Nothing Then
            mDragCursor.Dispose()
            mDragCursor = Nothing
        End If
    End Sub

    Private Sub ZTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Me.AfterCheck
        ' Setting Checked on each descendant raises AfterCheck again for that node, which walks
        ' its own subtree again; every descendant still ends with the parent's state.
        CheckAllChildNodes(e.Node, e.Node.Checked)
    End Sub

    Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode
        For Each node In treeNode.Nodes
            node.Checked = nodeChecked
            If node.Nodes.Count > 0 Then
                CheckAllChildNodes(node, nodeChecked)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Leading and trailing asterisks are stripped as a whole run, so "**foo*" becomes "foo". The
    ''' rest is passed on as a regular expression. Results come back root by root, each in
    ''' pre-order.
    ''' </summary>
    Public Function FindByName(ByVal sNodeTxt As String, ByVal matchCase As Boolean) As ArrayList
        On Error GoTo err_node_find
        Dim tot As New ArrayList
        Dim nodeArr As New ArrayList
        Dim trimChr() As Char = {"*"}
        If sNodeTxt.StartsWith("*") Then sNodeTxt = sNodeTxt.TrimStart(trimChr)
        If sNodeTxt.EndsWith("*") Then sNodeTxt = sNodeTxt.TrimEnd(trimChr)  'Remove unwanted chars
        For Each ztn As ZTreeNode In Me.Nodes
            ' nodeArr is reused for each root, so it is cleared before each walk and its contents
            ' are copied into tot.
            nodeArr.Clear()
            ztn.FindByName(sNodeTxt, matchCase, nodeArr)
            If Not nodeArr Is Nothing And Not nodeArr.Count = 0 Then
                tot.AddRange(nodeArr)
            End If
        Next
        Return tot
' An error is shown in a message box, and Nothing is returned instead of a list.
err_node_find:
        showError("Error in find: " & Err.Description)
        Return Nothing

        Resume Next
    End Function

    Public Sub doSearch(ByVal txtStr As String, ByVal matchCase As Boolean)
        ' This runs before the empty-text check, so even a rejected search clears the previous
        ' highlights.
        setAllNodesToDefaultFont(Me.Nodes)      'return the nodes to default condition first
        If txtStr.Length = 0 Then
            MessageBox.Show("Search text cannot be empty!", "Empty text", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim nodesFound As ArrayList = Me.FindByName(txtStr, matchCase)
        If Not nodesFound Is Nothing And Not nodesFound.Count = 0 Then
            Dim nd As ZTreeNode
            ' EnsureVisible expands the ancestors and scrolls, so with several matches the view
            ' ends on the last one found.
            For i As Integer = 0 To nodesFound.Count - 1
                nd = nodesFound(i)
                nd.NodeFont = mSearchResFont
                nd.ForeColor = mSearchResForeColor
                nd.EnsureVisible()
            Next
        Else : MessageBox.Show("No matches found", "Search finished!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Roots are tried in order and each subtree depth-first; the first node with the key is
    ''' returned, or Nothing if no node has it or the tree has no roots.
    ''' </summary>
    Public Function Find(ByVal strNodeKey As String) As ZTreeNode
        On Error GoTo err_node_find
        Dim foundNode As ZTreeNode
        Dim tn As ZTreeNode

        For Each tn In Me.Nodes
            foundNode = tn.Find(strNodeKey)
            If Not foundNode Is Nothing Then
                Exit For
            End If
        Next

        Return foundNode

err_node_find:
        Return Nothing
        Resume Next
    End Function

    ''' <summary>
    ''' Shared so that ZTreeNode can report errors without holding a tree instance.
    ''' </summary>
    Public Shared Sub showError(ByVal sError As String)
        MessageBox.Show(sError, "ZTreeView", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
