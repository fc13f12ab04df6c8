' Orders ListView items by the text of one column, ascending or descending, through the IComparer
' Compare method; the column index and direction are set once in the constructor.
Option Compare Text

' This is the class implements the IComparer interface (in this implementation, it requires you to implement only one function named compare)
Public Class ListViewSorter
    Implements IComparer
    Private mSortIndex As Integer
    Private mSortOrder As SortOrder
    Public Sub New(ByVal piSortIndex As Integer, ByVal psoSortOrder As SortOrder)
        mSortIndex = piSortIndex
        mSortOrder = psoSortOrder
    End Sub

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim lvItemX = CType(x, ListViewItem)
        Dim lvItemY = CType(y, ListViewItem)

        Dim strX As String
        Dim strY As String
        If mSortIndex = 0 Then
            strX = lvItemX.Text
            strY = lvItemY.Text
        Else
            ' An item with too few subitems for this column compares as an empty string, so with
            ' index 3 an item holding only 2 subitems sorts as "".
            If lvItemX.SubItems.Count <= mSortIndex Then
                strX = ""
            Else
                strX = lvItemX.SubItems(mSortIndex).Text
            End If
            If lvItemY.SubItems.Count <= mSortIndex Then
                strY = ""
            Else
                strY = lvItemY.SubItems(mSortIndex).Text
            End If
        End If

        ' Any order other than Ascending, including None, sorts descending, done by swapping the
        ' arguments.
        If mSortOrder = SortOrder.Ascending Then
            Return String.Compare(strX, strY)
        Else
            Return String.Compare(strY, strX)
        End If
    End Function
End Class
