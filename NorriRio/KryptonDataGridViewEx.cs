using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    /// <summary>
    /// The data grid of the areas and openings lists: its right-click menu (KryptonContextMenu) is for the rows,
    /// the column headers keep the menu of the column selector
    /// </summary>
    public class KryptonDataGridViewEx : KryptonDataGridView
    {
        protected override void OnMouseClick(MouseEventArgs e)
        {
            KryptonContextMenu menu = KryptonContextMenu;
            if (HitTest(e.X, e.Y).Type == DataGridViewHitTestType.ColumnHeader)
                KryptonContextMenu = null;
            base.OnMouseClick(e);
            KryptonContextMenu = menu;
        }
    }
}
