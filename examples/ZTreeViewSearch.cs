/*
 * Shows the search tree control in a form, fills its tree, adds a "Play" item to its context menu
 * and prints its selection and double-click events. On Load it opens the search panel, types the
 * first argument or "gate|desk" into the search box, clicks the search button and selects the node
 * that Find returns for "cam3".
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZTreeViewSearch;

namespace Examples
{
    /// <summary>Examples.exe ZTreeViewSearch [text]: the search tree with its panel shown, a "Play" item
    /// added to its context menu, and its passed-on events printed.</summary>
    public static class ZTreeViewSearch
    {
        public static void Run(string[] args)
        {
            var ctrl = new ztvSearchCtrl { Dock = DockStyle.Fill, TreeView_SearchResultForeColor = Color.Red };
            ZTreeViewControl.Fill(ctrl.getTreeViewNodes());
            var play = new MenuItem("Play");
            // When no node is selected, ?. gives null and the concatenation treats it as empty, so
            // only "play " is printed.
            play.Click += (s, e) => Console.WriteLine("play " + ctrl.TreeView_SelectedNode?.Text);
            ctrl.editContextMenu(play, ztvSearchCtrl.EOperation.Add);
            ctrl.TreeView_AfterSelect += (s, e) => Console.WriteLine("selected " + e.Node.Text + " (sender " + s.GetType().Name + ")");
            ctrl.TreeView_DoubleClicked += (s, e) => Console.WriteLine("double-clicked");
            var form = new Form { Text = "ztvSearchCtrl", ClientSize = new Size(264, 260) };
            form.Controls.Add(ctrl);
            form.Load += (s, e) =>
            {
                ctrl.SearchPanelVisible = true;
                ctrl.txtSearchTxt.Text = args.Length > 0 ? args[0] : "gate|desk";
                ctrl.btnSearch.PerformClick();
                ctrl.TreeView_SelectedNode = ctrl.ZTreeView1.Find("cam3");
            };
            Application.Run(form);
        }
    }
}
