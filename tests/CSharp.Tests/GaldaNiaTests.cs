/*
 * Tests GaldaNia's GridControl through a subclass that feeds it mouse events, so drags select or
 * deselect cells. The selection is read back as a count, cell numbers and a bytewise bitmask. The
 * grid's size depends on the mode passed to the constructor.
 */
using System.Windows.Forms;
using GaldaNia;
using Xunit;

namespace CSharp.Tests
{
    public class GaldaNiaTests
    {
        /// <summary>Passes mouse input to the control as Windows Forms does.</summary>
        private class Grid : GridControl
        {
            public Grid(GaldaNiaMode mode) : base(mode) { }
            /// <summary>
            /// Sends down, a move to the midpoint, a move to the end and up. With equal start and
            /// end points, the drag selects one cell.
            /// </summary>
            public void Drag(int x1, int y1, int x2, int y2)
            {
                OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0));
                OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, (x1 + x2) / 2, (y1 + y2) / 2, 0));
                OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x2, y2, 0));
                OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0));
            }
        }

        [Fact]
        public void DraggedCellsGiveTheSelectionAndBitmask()
        {
            using (var form = new Form())
            using (var grid = new Grid(GaldaNiaMode.INTELLIVISION))
            {
                form.Controls.Add(grid);
                form.Show();
                // 381x305 with 30-pixel cells: 12 columns, 10 rows.
                grid.Drag(5, 5, 65, 5);
                // x runs from 5 to 65 on 30-pixel cells, which is columns 0 to 2 of the top row.
                Assert.Equal(3, grid.TotalSelCells);
                // Cells count from the bottom row: top row, columns 0-2 are 108-110.
                Assert.Equal(new[] { 108, 109, 110 }, grid.getSelGridArray());
                // 120 cells need 120 / 8 + 1 = 16 bytes. The three selected cells set the three
                // high bits of the first byte, 0xE0 = 1110 0000.
                int[] mask = grid.getSelGridBytewiseBitmask();
                Assert.Equal(120 / 8 + 1, mask.Length);
                Assert.Equal(0xE0, mask[0]);

                grid.gridSelectionMode = GridSelectionMode.DESELECT;
                // x = 35 falls in column 1, which is cell 109, so deselecting it leaves 0xA0 =
                // 1010 0000.
                grid.Drag(35, 5, 35, 5);
                Assert.Equal(new[] { 108, 110 }, grid.getSelGridArray());
                Assert.Equal(0xA0, grid.getSelGridBytewiseBitmask()[0]);

                grid.selectAllCells();
                Assert.Equal(120, grid.TotalSelCells);
                // 120 cells fill bytes 0 to 14 exactly; the length formula still adds a sixteenth
                // byte.
                Assert.Equal(0xFF, grid.getSelGridBytewiseBitmask()[14]);
                grid.deSelectAllCells();
                Assert.Empty(grid.getSelGridArray());
            }
        }

        [Fact]
        public void InvestigatorModeHasAFixedGrid()
        {
            // No form is needed, because investigator mode fixes the grid at 20 by 15 cells
            // whatever the control's size.
            using (var grid = new Grid(GaldaNiaMode.INVESTIGATOR))
            {
                grid.selectAllCells();
                Assert.Equal(20 * 15, grid.TotalSelCells);
                Assert.Throws<System.InvalidOperationException>(() => grid.GridSizeX = 10);
            }
        }

        [Fact]
        public void InvestigatorModeSetAgainKeepsTheGrid()
        {
            using (var grid = new Grid(GaldaNiaMode.INVESTIGATOR))
            {
                // Assigning the same mode again must keep the 300-cell grid.
                grid.mode = GaldaNiaMode.INVESTIGATOR;
                grid.selectAllCells();
                Assert.Equal(20 * 15, grid.TotalSelCells);
            }
        }
    }
}
