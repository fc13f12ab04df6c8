/*
 * Sorts a three-row ListView with ListViewSorter. The first sort happens when the form loads,
 * ascending on the column from the first argument (1, Site, by default). After that every header
 * click sorts again. The column and order variables are shared by the Load and ColumnClick
 * handlers.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZListView;

namespace Examples
{
    /// <summary>Examples.exe ZListView [column]: a camera list sorted by a column with ListViewSorter;
    /// clicking a column header sorts by it, a second click reverses the order.</summary>
    public static class ZListView
    {
        public static void Run(string[] args)
        {
            var lv = new ListView { Dock = DockStyle.Fill, View = View.Details };
            lv.Columns.Add("Camera", 90);
            lv.Columns.Add("Site", 80);
            lv.Columns.Add("Codec", 80);
            // Values such as Cam2 versus Cam10 and Lobby versus lobby show how the sorter handles
            // numbers inside text and letter case.
            lv.Items.Add(new ListViewItem(new[] { "Cam2", "Yard", "MJPEG" }));
            lv.Items.Add(new ListViewItem(new[] { "Cam10", "lobby", "H264" }));
            // This row has no Codec subitem, so sorting on column 2 meets a row without that
            // column.
            lv.Items.Add(new ListViewItem(new[] { "Cam1", "Lobby" }));
            int column = args.Length > 0 ? int.Parse(args[0]) : 1;
            SortOrder order = SortOrder.Ascending;
            lv.ColumnClick += (s, e) =>
            {
                // Clicking the column already sorted ascending makes it descending; any other
                // click sorts ascending. From the default, clicking Site gives descending, and
                // clicking Camera then gives ascending on column 0.
                order = e.Column == column && order == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
                column = e.Column;
                // Assigning a new sorter makes the ListView re-sort its items.
                lv.ListViewItemSorter = new ListViewSorter(column, order);
                Console.WriteLine("sorted by " + lv.Columns[column].Text + " " + order);
            };
            var form = new Form { Text = "ListViewSorter", ClientSize = new Size(260, 120) };
            form.Controls.Add(lv);
            form.Load += (s, e) =>
            {
                lv.ListViewItemSorter = new ListViewSorter(column, order);
                // Prints each row's Site and then its Camera in the loaded order; a row without
                // subitems would print an empty site.
                foreach (ListViewItem item in lv.Items) Console.WriteLine(string.Join(", ", item.SubItems.Count > 1 ? item.SubItems[1].Text : "", item.Text));
            };
            Application.Run(form);
        }
    }
}
