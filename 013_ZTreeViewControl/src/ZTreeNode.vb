' Extends the WinForms tree node with a string key and an arbitrary value, stored together as a
' DictionaryEntry, and lets a node enumerate its direct children through IDictionaryEnumerator.
' Add builds keyed child nodes. Find walks the subtree depth-first for the first node with a given
' key. FindByName gathers every node whose text matches a regular expression into a list the
' caller supplies. ZTreeView's searches start these recursive walks at each root, and the walks
' cast children to ZTreeNode, so subtrees are expected to hold only this type.
Imports System.Windows.Forms

<Serializable()>
Public Class ZTreeNode
Inherits System.Windows.Forms.TreeNode
Implements System.Collections.IDictionaryEnumerator

''' <summary>
''' Holds this node's key and value. Entry, Key and Value return this pair, never the child that the
''' enumeration is on.
''' </summary>
Private nodeEntry As DictionaryEntry
Private enumerator As System.Collections.IEnumerator
''' <summary>
''' False until the first MoveNext and again after Reset; it tells MoveNext to take a fresh
''' enumerator over Nodes.
''' </summary>
Private enumStarted As Boolean

Public Sub New()
    MyBase.New()
    ' Only this constructor creates the child enumerator up front. The first MoveNext takes a
    ' fresh one, so Reset works before that only on nodes built with New().
    enumerator = Me.Nodes.GetEnumerator()
End Sub

Public Sub New(ByVal text As String)
    MyBase.New(text)
End Sub

Public Sub New(ByVal text As String, _
               ByVal imageIndex As Integer, _
               ByVal selectedImageIndex As Integer)
    MyBase.New(text, imageIndex, selectedImageIndex)
End Sub

Public Property NodeKey() As String
    Get
        Return nodeEntry.Key.ToString
    End Get
    Set(ByVal value As String)
        nodeEntry.Key = value
    End Set
End Property

Public Property NodeValue() As Object
    Get
        Return nodeEntry.Value
    End Get
    Set(ByVal value As Object)
        nodeEntry.Value = value
    End Set
End Property

Public Overridable ReadOnly Property Entry() As DictionaryEntry Implements IDictionaryEnumerator.Entry
    Get
        Return nodeEntry
    End Get
End Property

''' <summary>
''' Only Current follows the enumeration: it yields the child TreeNode that the last MoveNext
''' reached.
''' </summary>
Public Overridable ReadOnly Property Current() As Object Implements IDictionaryEnumerator.Current
    Get
        Return enumerator.Current
    End Get
End Property

Public Overridable ReadOnly Property Key() As Object Implements IDictionaryEnumerator.Key
    Get
        Return nodeEntry.Key
    End Get
End Property

Public Overridable ReadOnly Property Value() As Object Implements IDictionaryEnumerator.Value
    Get
        Return nodeEntry.Value
    End Get
End Property

Public Overridable Sub Reset() Implements IDictionaryEnumerator.Reset
    enumerator.Reset()
    enumStarted = False
End Sub

''' <summary>
''' Taking the enumerator on the first call, rather than at construction, means children added after
''' the node was built are included.
''' </summary>
Public Overridable Function MoveNext() As Boolean Implements IDictionaryEnumerator.MoveNext
    If Not enumStarted Then
        enumerator = Me.Nodes.GetEnumerator()
        enumStarted = True
    End If
    Dim success As Boolean = enumerator.MoveNext()
    Return success
End Function

''' <summary>
''' Creates a ZTreeNode with the given key, text and value and appends it to this node's children;
''' the Short image indexes widen to the Integer properties.
''' </summary>
Public Function Add(ByVal Key As String, _
                    ByVal Text As String, _
                    Optional ByVal Value As Object = "", _
                    Optional ByVal image As Short = -1, _
                    Optional ByVal SelectedImage As Short = -1)
    ' On a failure the error is shown, and Resume Next carries on with the statement after the
    ' failing one, so a partly set-up node can still be appended.
    On Error GoTo add_error
    Dim topNode As New ZTreeNode
    topNode.NodeKey = Key
    topNode.Text = Text
    topNode.NodeValue = Value
    topNode.ImageIndex = image
    topNode.SelectedImageIndex = SelectedImage

    Me.Nodes.Add(topNode)
    Exit Function
add_error:
    ZTreeView.showError("Error in Function TreeNode Add")
    Resume Next
End Function

''' <summary>
''' Pre-order: this node is tested before its children, and the first match in child order wins. Key
''' comparison is an exact, case-sensitive String.Equals, and the result is Nothing when no node in
''' the subtree has the key.
''' </summary>
Public Function Find(ByVal sNodeKey As String) As ZTreeNode
    On Error GoTo err_node_find
    If Me.NodeKey.Equals(sNodeKey) Then
        Return Me
    End If
    'iterate thru the child collection of the node
    If Not Me.Nodes Is Nothing Then
        Dim tn As ZTreeNode
        For Each tn In Me.Nodes
            Dim resultNode = tn.Find(sNodeKey)
            If Not resultNode Is Nothing Then
                Return resultNode
            End If
        Next
    End If
    Return Nothing

' A runtime error raised in this call is reported as not found instead of propagating to the
' caller.
err_node_find:
    Return Nothing

    Resume Next
End Function

''' <summary>
''' The search text is a regular expression, not plain text, and Match is unanchored, so a match
''' anywhere in Text counts: "AB" matches "Cabin" when matchCase is False but not when it is True. A
''' malformed pattern throws.
''' </summary>
Private Function compareTxtUsingRegexp(ByVal srchTxt As String, _
                                       ByVal matchCase As Boolean) As Boolean
    Dim match As System.Text.RegularExpressions.Match
    Dim regxOptns As System.Text.RegularExpressions.RegexOptions

    If matchCase = False Then
        regxOptns = System.Text.RegularExpressions.RegexOptions.IgnoreCase
    Else
        regxOptns = System.Text.RegularExpressions.RegexOptions.None
    End If
    Dim regexp As New System.Text.RegularExpressions.Regex(srchTxt, regxOptns)
    match = regexp.Match(Me.Text)
    If match.Success Then
        Return True
    Else
        Return False
    End If
End Function

Private Function compareTxt(ByVal srchTxt As String) As Boolean
    If Me.Text.IndexOf(srchTxt) >= 0 Then
        Return True
    Else : Return False
    End If
End Function

''' <summary>
''' Appends this node, then its descendants in pre-order, to nodeArrList, which the caller owns and
''' must supply. An exception from a bad pattern or a non-ZTreeNode child is shown in a message box
''' and ends the walk of this subtree; nodes already added stay in the list.
''' </summary>
Public Function FindByName(ByVal sNodeTxt As String, _
                           ByVal matchCase As Boolean, _
                           ByRef nodeArrList As ArrayList) As Object

    Try
        If compareTxtUsingRegexp(sNodeTxt, matchCase) Then
            nodeArrList.Add(Me)
        End If
        'iterate thru the child collection of the node
        If Not Me.Nodes Is Nothing And Not Me.Nodes.Count = 0 Then
            For Each tn As ZTreeNode In Me.Nodes
                tn.FindByName(sNodeTxt, matchCase, nodeArrList)
            Next
        End If
    Catch ex As Exception
        System.Windows.Forms.MessageBox.Show(ex.ToString(), System.Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
End Function

End Class
