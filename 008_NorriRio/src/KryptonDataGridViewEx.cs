using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    /// <summary>
    /// The data grid of the areas and openings lists (its right-click menu is the KryptonContextMenu of the grid)
    /// </summary>
    public class KryptonDataGridViewEx : KryptonDataGridView
    {
    }
}
