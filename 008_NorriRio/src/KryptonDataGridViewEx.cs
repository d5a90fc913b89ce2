using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    /// <summary>
    /// Data grid that opens a Krypton context menu on a right click
    /// </summary>
    public class KryptonDataGridViewEx : KryptonDataGridView
    {
        public KryptonContextMenu KryptonContextMenu { get; set; }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (e.Button == MouseButtons.Right && KryptonContextMenu != null)
                KryptonContextMenu.Show(this, e.Location);
        }
    }
}
