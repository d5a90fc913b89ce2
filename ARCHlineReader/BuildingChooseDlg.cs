using System.Windows.Forms;

namespace ARCHlineReader
{
    /// <summary>
    /// Lets the user tick the buildings of the CAD project that are imported
    /// </summary>
    public partial class BuildingChooseDlg : Form
    {
        public BuildingChooseDlg()
        {
            InitializeComponent();
        }
    }
}
