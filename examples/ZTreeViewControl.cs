/*
 * Builds a two-level camera tree of ZTreeNodes and runs doSearch with a pattern (cam[13] by
 * default) so matches are coloured red. It prints the nodes FindByName returns for the same
 * pattern, then looks up one node by key with Find before showing the tree.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZTreeViewControl;

namespace Examples
{
    /// <summary>Examples.exe ZTreeViewControl [pattern] [key]: a camera tree searched by a regular
    /// expression (matches in red) and a node looked up by its key.</summary>
    public static class ZTreeViewControl
    {
        /// <summary>
        /// Internal so the tree can be filled from elsewhere; camera nodes take a third argument,
        /// their URL.
        /// </summary>
        internal static void Fill(TreeNodeCollection nodes)
        {
            var site = new ZTreeNode { NodeKey = "site", Text = "Sites" };
            nodes.Add(site);
            site.Add("lobby", "Lobby");
            site.Add("yard", "Yard");
            ((ZTreeNode)site.Nodes[0]).Add("cam1", "Cam1 entrance", "rtsp://nvr/camera1.sdp");
            ((ZTreeNode)site.Nodes[0]).Add("cam2", "Cam2 desk", "rtsp://nvr/camera2.sdp");
            ((ZTreeNode)site.Nodes[1]).Add("cam3", "Cam3 gate", "rtsp://nvr/camera3.sdp");
        }

        public static void Run(string[] args)
        {
            var tree = new ZTreeView { Dock = DockStyle.Fill, TreeView_SearchResultForeColor = Color.Red };
            Fill(tree.Nodes);
            // The search runs before the tree is placed on a form.
            tree.doSearch(args.Length > 0 ? args[0] : "cam[13]", false);
            foreach (ZTreeNode n in tree.FindByName(args.Length > 0 ? args[0] : "cam[13]", false)) Console.WriteLine("match: " + n.Text);
            ZTreeNode found = tree.Find(args.Length > 1 ? args[1] : "cam2");
            // Find returns null when no node has the key, which prints the not-found message.
            Console.WriteLine(found == null ? "key not found" : "key " + found.NodeKey + ": " + found.Text + " = " + found.NodeValue);
            var form = new Form { Text = "ZTreeView", ClientSize = new Size(260, 240) };
            form.Controls.Add(tree);
            Application.Run(form);
        }
    }
}
