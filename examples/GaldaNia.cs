using System;
using System.Drawing;
using System.Windows.Forms;
using GaldaNia;

namespace Examples
{
    /// <summary>Examples.exe GaldaNia [INTELLIVISION|INVESTIGATOR]: the grid overlay; drag with the left
    /// button to select cells (right-click: Select All, Clear Grid); "Read" prints the selected cells and
    /// the bytewise bitmask.</summary>
    public static class GaldaNia
    {
        public static void Run(string[] args)
        {
            var mode = args.Length > 0 ? (GaldaNiaMode)Enum.Parse(typeof(GaldaNiaMode), args[0], true) : GaldaNiaMode.INTELLIVISION;
            var form = new Form { Text = "GaldaNia " + mode, ClientSize = new Size(381, 335) };
            var grid = new GridControl(mode) { Location = new Point(0, 30), BackColor = Color.DimGray };
            var deselect = new CheckBox { Text = "Deselect", Location = new Point(90, 5) };
            deselect.CheckedChanged += (s, e) => grid.gridSelectionMode = deselect.Checked ? GridSelectionMode.DESELECT : GridSelectionMode.SELECT;
            var read = new Button { Text = "Read", Location = new Point(5, 3) };
            read.Click += (s, e) => Console.WriteLine(grid.TotalSelCells + " cells: " + string.Join(",", grid.getSelGridArray())
                + "\nmask: " + string.Join(",", Array.ConvertAll(grid.getSelGridBytewiseBitmask(), b => b.ToString("X2"))));
            form.Controls.AddRange(new Control[] { read, deselect, grid });
            Application.Run(form);
        }
    }
}
