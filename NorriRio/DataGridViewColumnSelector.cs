/*
 * Attaches a show-and-hide popup for columns to a grid: the constructor registers at most one
 * selector per grid and subscribes to header clicks, a right click fills a checked list from the
 * columns and shows it at the mouse, and each check or uncheck in the list sets the matching
 * column's visibility.
 */
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace NorriRio
{
    /// <summary>
    /// A right click on the column headers of a grid opens a list of its columns to show or hide
    /// </summary>
    public class DataGridViewColumnSelector
    {
        /// <summary>
        /// The weak table lets a grid be collected while it has a selector; a second selector for
        /// the same grid returns early without hooking events, so one popup per grid appears.
        /// </summary>
        private static readonly ConditionalWeakTable<DataGridView, DataGridViewColumnSelector> selectors = new ConditionalWeakTable<DataGridView, DataGridViewColumnSelector>();
        private readonly DataGridView _grid;
        private readonly CheckedListBox _list = new CheckedListBox();
        private readonly ToolStripDropDown _popup = new ToolStripDropDown();
        /// <summary>
        /// True while the list is filled, so ItemCheck events raised by adding items don't change
        /// columns.
        /// </summary>
        private bool _filling;

        public DataGridViewColumnSelector(DataGridView grid)
        {
            _grid = grid;
            DataGridViewColumnSelector existing;
            if (selectors.TryGetValue(grid, out existing))
                return;
            selectors.Add(grid, this);
            _list.CheckOnClick = true;
            _list.ItemCheck += new ItemCheckEventHandler(list_ItemCheck);
            ToolStripControlHost host = new ToolStripControlHost(_list);
            host.AutoSize = false;
            _popup.Padding = Padding.Empty;
            _popup.Items.Add(host);
            _grid.ColumnHeaderMouseClick += new DataGridViewCellMouseEventHandler(grid_CellMouseClick);
        }

        private void grid_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // RowIndex -1 means the click was on a column header.
            if (e.Button != MouseButtons.Right || e.RowIndex != -1)
                return;
            _filling = true;
            _list.Items.Clear();
            foreach (DataGridViewColumn column in _grid.Columns)
                _list.Items.Add(column.HeaderText, column.Visible);
            _filling = false;
            // About one font line plus 4 pixels per column, so all columns fit without scrolling.
            _list.Height = (_list.Font.Height + 4) * _list.Items.Count + 4;
            _list.Width = 200;
            _popup.Items[0].Size = _list.Size;
            Rectangle header = _grid.GetCellDisplayRectangle(e.ColumnIndex, -1, false);
            _popup.Show(_grid.PointToScreen(new Point(header.Left + e.X, header.Top + e.Y)));
        }

        private void list_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (!_filling)
                _grid.Columns[e.Index].Visible = e.NewValue == CheckState.Checked;
        }
    }
}
