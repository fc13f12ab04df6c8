Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit
Imports ZTreeViewControl
Imports ZTreeViewSearch

Public Class ZTreeViewSearchTests
    <Fact>
    Public Sub SearchPanelHighlightsMatchesAndAnEmptySearchClearsThem()
        Using form As New Form(), ctrl As New ztvSearchCtrl()
            Assert.NotNull(ctrl.btnSearch.Image)  ' from ztvSearchCtrl.resx
            form.Controls.Add(ctrl)
            form.Show()
            ctrl.SearchPanelVisible = True
            ZTreeViewControlTests.NewSite(ctrl.getTreeViewNodes())
            ctrl.TreeView_SearchResultForeColor = Color.Red
            ' The search text is a pattern: cam[12] matches cam2 but not cam3.
            ctrl.txtSearchTxt.Text = "cam[12]"
            ctrl.btnSearch.PerformClick()
            Assert.Equal(Color.Red, ctrl.ZTreeView1.Find("cam2").ForeColor)
            Assert.NotEqual(Color.Red, ctrl.ZTreeView1.Find("cam3").ForeColor)
            ' An empty search restores the tree's ForeColor on the nodes it had highlighted.
            ctrl.doSearch("", False, False)
            Assert.Equal(ctrl.ZTreeView1.ForeColor, ctrl.ZTreeView1.Find("cam2").ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub ContextMenuEditsAddDisableCheckAndRemoveItems()
        Using ctrl As New ztvSearchCtrl()
            Dim menu As ContextMenu = ctrl.ZTreeView1.ContextMenu
            Dim item As New MenuItem("Play")
            ctrl.editContextMenu(item, ztvSearchCtrl.EOperation.Add)
            ' Adding the same item twice leaves a single copy in the menu.
            ctrl.editContextMenu(item, ztvSearchCtrl.EOperation.Add)
            Assert.Equal(1, menu.MenuItems.Cast(Of MenuItem).Count(Function(m) m Is item))
            ' Disable and Checked change the menu item itself, which the asserts read back.
            ctrl.editContextMenu(item, ztvSearchCtrl.EOperation.Disable)
            ctrl.editContextMenu(item, ztvSearchCtrl.EOperation.Checked)
            Assert.False(item.Enabled)
            Assert.True(item.Checked)
            ctrl.editContextMenu(item, ztvSearchCtrl.EOperation.Remove)
            Assert.False(menu.MenuItems.Contains(item))

            ' "Show Checkboxes" turns on the tree's boxes; "Check All" then checks from the top node down.
            ZTreeViewControlTests.NewSite(ctrl.getTreeViewNodes())
            ctrl.CreateControl()
            ' "Show Checkboxes" and "Check All" are items the control puts in the tree's menu
            ' itself, so they are found by their text.
            Dim show = menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Show Checkboxes")
            show.PerformClick()
            Assert.True(ctrl.ZTreeView1.CheckBoxes)
            Dim checkAll = menu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Check All")
            ' Check All is asserted visible only after Show Checkboxes has been clicked.
            Assert.True(checkAll.Visible)
            checkAll.PerformClick()
            ' cam3 sits under the second group, so Check All reached the grandchildren of the top
            ' node.
            Assert.True(ctrl.ZTreeView1.Find("cam3").Checked)
        End Using
    End Sub

    <Fact>
    Public Sub TreeEventsArePassedOnWithTheTreeAsSender()
        Using ctrl As New ztvSearchCtrl()
            ZTreeViewControlTests.NewSite(ctrl.getTreeViewNodes())
            Dim selected As TreeNode = Nothing
            Dim selSender As Object = Nothing
            Dim clicked As Boolean = False
            ' The handler keeps both the sender and the node, so the test can check that the event
            ' comes from the inner tree and not from the search control.
            AddHandler ctrl.TreeView_AfterSelect, Sub(s, e)
                                                      selSender = s
                                                      selected = e.Node
                                                  End Sub
            AddHandler ctrl.TreeView_Clicked, Sub(s, e) clicked = True
            ctrl.CreateControl()
            ' Setting the selected node through the control selects it in the inner tree, whose
            ' AfterSelect the control passes on.
            ctrl.TreeView_SelectedNode = ctrl.ZTreeView1.Find("cam2")
            Assert.Same(ctrl.ZTreeView1, selSender)
            Assert.Equal("Cam2", selected.Text)
            ' OnClick is not public, so reflection raises Click on the inner tree, which the
            ' control passes on as TreeView_Clicked.
            ctrl.ZTreeView1.GetType().GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctrl.ZTreeView1, {EventArgs.Empty})
            Assert.True(clicked)
        End Using
    End Sub
End Class
