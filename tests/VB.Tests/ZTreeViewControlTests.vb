Imports System.Drawing
Imports Xunit
Imports ZTreeViewControl

Public Class ZTreeViewControlTests
    ''' <summary>Sites > Lobby (Cam1, Cam2), Yard (cam3), as a caller fills the tree.</summary>
    Friend Shared Function NewSite(ByVal nodes As Windows.Forms.TreeNodeCollection) As ZTreeNode
        Dim site As New ZTreeNode()
        site.NodeKey = "site"
        site.Text = "Sites"
        nodes.Add(site)
        site.Add("lobby", "Lobby")
        ' This overload also stores a value and an image index, which Find later returns for the
        ' "yard" key.
        site.Add("yard", "Yard", "outdoor", 2)
        ' Camera nodes are added through their group node, cast back from TreeNode, and each
        ' carries its URL as the node value.
        CType(site.Nodes(0), ZTreeNode).Add("cam1", "Cam1", "rtsp://1")
        CType(site.Nodes(0), ZTreeNode).Add("cam2", "Cam2", "rtsp://2")
        CType(site.Nodes(1), ZTreeNode).Add("cam3", "cam3", "rtsp://3")
        Return site
    End Function

    <Fact>
    Public Sub RegexSearchHighlightsMatchesAndFindLooksUpNestedKeys()
        Using tree As New ZTreeView()
            NewSite(tree.Nodes)
            tree.TreeView_SearchResultForeColor = Color.Red
            ' The search colours Cam1 and cam3 red but not Cam2.
            tree.doSearch("*cam[13]*", False)
            ' With False the match ignores case, so Cam1 and Cam2 are found along with cam3. With
            ' True, the next line finds only lowercase cam3.
            Dim red = tree.FindByName("^cam\d$", False)
            Assert.Equal({"Cam1", "Cam2", "cam3"}, red.Cast(Of ZTreeNode).Select(Function(n) n.Text).ToArray())
            Assert.Equal({"cam3"}, tree.FindByName("^cam", True).Cast(Of ZTreeNode).Select(Function(n) n.Text).ToArray())
            Assert.Equal(Color.Red, tree.Find("cam1").ForeColor)
            Assert.Equal(Color.Red, tree.Find("cam3").ForeColor)
            Assert.NotEqual(Color.Red, tree.Find("cam2").ForeColor)

            Assert.Equal("rtsp://3", tree.Find("cam3").NodeValue)
            Assert.Equal("outdoor", tree.Find("yard").NodeValue)
            Assert.Equal(2, tree.Find("yard").ImageIndex)
            Assert.Null(tree.Find("CAM3"))  ' keys match exactly
        End Using
    End Sub

    <Fact>
    Public Sub CheckingAParentChecksItsWholeSubtree()
        Using tree As New ZTreeView()
            tree.CheckBoxes = True
            Dim site = NewSite(tree.Nodes)
            ' Checking the top node checks every node under it. Unchecking Yard then unchecks only
            ' its own camera, leaving Lobby's cameras checked.
            site.Checked = True
            Assert.True(tree.Find("cam2").Checked)
            site.Nodes(1).Checked = False
            Assert.False(tree.Find("cam3").Checked)
            Assert.True(tree.Find("cam1").Checked)
        End Using
    End Sub
End Class
