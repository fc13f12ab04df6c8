/*
 * Tests the camera tree control uctrlZTreeViewBtn on a shown Form, filled through AddNode from the
 * server-and-camera Hashtable that Servers builds. The tests drive the control through its public
 * methods, and reach the protected TreeView click handler by reflection to open a camera's context
 * menu. One test checks the order of the nodes, the video requests raised from the menu, camera
 * selection and server removal. The other checks how regex search colours the nodes and how the
 * appearance toggle behaves.
 */
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Mivibex.Controls;
using Xunit;

namespace CSharp.Tests
{
    public class MivibexControlsTests
    {
        /// <summary>One server node holding cameras, as a host fills the tree from its camera list.</summary>
        internal static Hashtable Servers(string ip, params string[] cameras)
        {
            // The server node gets CamIndex 0, and each camera gets its 1-based position in the
            // argument list.
            var server = new NodeInfo { Name = "NVR " + ip, IPAddress = ip, CamIndex = 0, ImageIndex = 0 };
            // The loop runs from last to first, and camera cameras[i-1] gets CamIndex i, so "Yard"
            // in ("Lobby", "Yard", "Gate") gets 2. The first test still expects the tree to show
            // Lobby, Yard, Gate. ChildNodes is keyed by camera name, so a repeated name replaces
            // the earlier entry.
            for (int i = cameras.Length; i > 0; i--)
                server.ChildNodes[cameras[i - 1]] = new NodeInfo { Name = cameras[i - 1], IPAddress = ip, CamIndex = i, IsCamera = true, ImageIndex = 1, CamType = CameraType.PTZ, RecordingStatus = CameraRecordingStatus.MotionBased };
            // The key is the server's Name ("NVR " + ip), and RemoveNode later takes that same
            // string.
            return new Hashtable { { server.Name, server } };
        }

        /// <summary>
        /// TreeNodeCollection is only non-generically enumerable; copying it lets the tests use
        /// Assert.Single, indexing and ConvertAll.
        /// </summary>
        private static List<TreeNode> List(TreeNodeCollection nodes)
        {
            var list = new List<TreeNode>();
            foreach (TreeNode n in nodes) list.Add(n);
            return list;
        }

        private static void RightClick(TreeView tree, TreeNode node)
        {
            // The click point is 5 pixels inside the node's Bounds, which are only meaningful once
            // the node is displayed; this is why the test expands the server before clicking a
            // camera.
            var args = new TreeNodeMouseClickEventArgs(node, MouseButtons.Right, 1, node.Bounds.X + 5, node.Bounds.Y + 5);
            // OnNodeMouseClick is protected, so reflection raises NodeMouseClick as a real right
            // click would; the test then expects the clicked node to have a ContextMenuStrip.
            typeof(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tree, new object[] { args });
        }

        [Fact]
        public void TreeIsFilledAndItsCamerasRequestVideo()
        {
            using (var form = new Form())
            {
                var tree = new uctrlZTreeViewBtn();
                form.Controls.Add(tree);
                // Showing the form creates the window handles that node bounds and SelectedNode
                // depend on.
                form.Show();
                tree.AddNode(null, Servers("127.0.0.1", "Lobby", "Yard", "Gate"));
                TreeNode server = Assert.Single(List(tree.TVCameraView.Nodes));
                Assert.Equal(new[] { "Lobby", "Yard", "Gate" }, List(server.Nodes).ConvertAll(n => n.Text));
                server.Expand();

                var requests = new List<VideoControlEventArgs>();
                // Requests are stored in the order they are raised, so requests[0] comes from
                // menu[0] and requests[1] from menu[2].
                tree.ContextMenuClick += (s, e) => requests.Add(e);
                RightClick(tree.TVCameraView, server.Nodes[1]);
                ToolStripItemCollection menu = server.Nodes[1].ContextMenuStrip.Items;
                menu[0].PerformClick();
                menu[2].PerformClick();
                Assert.Equal(VideoRequest.Monitor, requests[0].VideoRequestType);
                Assert.Equal(VideoRequest.PlayFromTime, requests[1].VideoRequestType);
                Assert.Equal("Yard", requests[1].RequestedVideo.Name);
                // The value 2 is the CamIndex that Servers gave "Yard", the second camera.
                Assert.Equal(2, requests[1].RequestedVideo.CamIndex);

                // The camera is found by IP address and CamIndex: index 3 is "Gate", whose node is
                // then expected to be selected with ImageIndex 4.
                tree.showCameraSelection("127.0.0.1", 3);
                Assert.Equal("Gate", tree.TVCameraView.SelectedNode.Text);
                Assert.Equal(4, tree.TVCameraView.SelectedNode.ImageIndex);

                tree.RemoveNode("NVR 127.0.0.1");
                Assert.Empty(tree.TVCameraView.Nodes);
            }
        }

        [Fact]
        public void SearchHighlightsMatchesAndAppearanceToggles()
        {
            using (var form = new Form())
            {
                var tree = new uctrlZTreeViewBtn();
                form.Controls.Add(tree);
                form.Show();
                tree.AddNode(null, Servers("127.0.0.1", "Lobby", "Yard", "Gate"));
                // The same TreeNode objects are checked after every search call, so each call must
                // update the existing nodes in place.
                List<TreeNode> cams = List(tree.TVCameraView.Nodes[0].Nodes);

                // With the first flag false, the lowercase pattern matches "Lobby" and "Gate".
                tree.searchTreeView("^(lobby|gate)$", false, false, false);
                // Matching nodes turn Red, and the node that does not match keeps the tree's own
                // ForeColor.
                Assert.Equal(new[] { Color.Red, tree.TVCameraView.ForeColor, Color.Red }, cams.ConvertAll(n => n.ForeColor));
                Assert.True(cams[0].IsVisible || cams[0].Parent.IsExpanded);
                // With the first flag set, the same lowercase pattern no longer colours Lobby,
                // while the next call's "Yard" still matches Yard.
                tree.searchTreeView("^(lobby|gate)$", true, false, false);
                Assert.Equal(tree.TVCameraView.ForeColor, cams[0].ForeColor);
                tree.searchTreeView("Yard", true, false, true);
                Assert.Equal(Color.Red, cams[1].ForeColor);
                // A pattern that does not compile ends the search and leaves the highlighting as it was.
                tree.searchTreeView("Yard(", true, false, false);
                Assert.Equal(Color.Red, cams[1].ForeColor);
                // An empty pattern clears the highlighting left by the earlier searches.
                tree.searchTreeView("", false, false, false);
                Assert.Equal(tree.TVCameraView.ForeColor, cams[1].ForeColor);

                // Each call flips the drawing style: the first call gives Normal drawing with
                // lines, and the second gives OwnerDrawText without plus/minus signs.
                tree.changeTreeViewAppearance();
                Assert.Equal(TreeViewDrawMode.Normal, tree.TVCameraView.DrawMode);
                Assert.True(tree.TVCameraView.ShowLines);
                tree.changeTreeViewAppearance();
                Assert.Equal(TreeViewDrawMode.OwnerDrawText, tree.TVCameraView.DrawMode);
                Assert.False(tree.TVCameraView.ShowPlusMinus);
            }
        }
    }
}
