Imports System.Windows.Forms
Imports Xunit
Imports ZListView

Public Class ZListViewTests
    ''' <summary>
    ''' Reads the first-column text of the items in display order.
    ''' </summary>
    Private Shared Function Rows(ByVal lv As ListView) As String()
        Return lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub SortsRowsByTheChosenColumnBothWaysWithShortRowsAsEmpty()
        Using lv As New ListView()
            lv.Items.Add(New ListViewItem({"cam2", "Yard"}))
            lv.Items.Add(New ListViewItem({"Cam1", "lobby"}))
            lv.Items.Add(New ListViewItem({"cam3"}))
            lv.CreateControl()  ' a ListView sorts through its window
            lv.ListViewItemSorter = New ListViewSorter(0, SortOrder.Ascending)
            ' The comparison ignores case, so Cam1 sorts before cam2.
            Assert.Equal({"Cam1", "cam2", "cam3"}, Rows(lv))
            lv.ListViewItemSorter = New ListViewSorter(1, SortOrder.Ascending)
            ' cam3 has no second column and sorts as empty. It comes first ascending and last
            ' descending, and lobby comes before Yard regardless of case.
            Assert.Equal({"cam3", "Cam1", "cam2"}, Rows(lv))
            lv.ListViewItemSorter = New ListViewSorter(1, SortOrder.Descending)
            Assert.Equal({"cam2", "Cam1", "cam3"}, Rows(lv))
        End Using
    End Sub
End Class
