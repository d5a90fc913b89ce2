/*
 * Dialog for editing the default province, building type, construction type, provision and
 * building year held in the shared application settings. The constructor fills four drop-down
 * lists from a per-country XML file in the Data folder under the startup path, then applies the
 * stored defaults over them. OK writes all five values back and saves; Cancel closes without
 * touching the settings.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using System.Xml.Serialization;
using System.Xml.XPath;


using EPBDBauteildaten;


namespace NorriRio
{
    public partial class OIBSettings : ComponentFactory.Krypton.Toolkit.KryptonForm
    {
        #region PRIVATE VARIABLES

        private Globals _globals;

        #endregion

        #region PUBLIC METHODS

        /// <summary>
        /// The country string picks the XML file name and disables the year box when it equals
        /// "Germany".
        /// </summary>
        public OIBSettings(Globals globs, string country)
        {

            _globals = globs;

            InitializeComponent();

            //
            // read defaults from xml
            //
            XPathDocument xmlDefaults = new XPathDocument(Application.StartupPath + "\\Data\\" + country + ".xml");
            XPathNavigator root = xmlDefaults.CreateNavigator();

            FillComboBox(cbProvince, root.Select("/EcoProjectSettingValues/Provinces/*"));
            FillComboBox(cbConstructionType, root.Select("/EcoProjectSettingValues/ConstructionTypes/*"));
            FillComboBox(cbBuildingType, root.Select("/EcoProjectSettingValues/BuildingTypes/*"));
            FillComboBox(cbProvision, root.Select("/EcoProjectSettingValues/Provisions/*"));

            tbBuildingYear.Enabled = (country != "Germany");

            // Must run after FillComboBox, so stored defaults replace the first-item selection it
            // makes.
            tbBuildingYear.Text = _globals.AppSettings.App_DefaultU_LU_BuildingYear;
            cbBuildingType.Text = _globals.AppSettings.App_DefaultU_LU_BuildingType;
            cbConstructionType.Text = _globals.AppSettings.App_DefaultU_LU_ConstructionType;
            cbProvince.Text = _globals.AppSettings.App_DefaultU_LU_Province;
            cbProvision.Text = _globals.AppSettings.App_DefaultU_LU_Provision;
        }

        #endregion

        private void ProjectSettings_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Replaces the items with each matched node's text, selects the first, and disables the
        /// box when nothing matched.
        /// </summary>
        private void FillComboBox(ComponentFactory.Krypton.Toolkit.KryptonComboBox cb, XPathNodeIterator xPath)
        {
            cb.Items.Clear();
            while (xPath.MoveNext())
            {
                cb.Items.Add(xPath.Current.Value);
            }

            if (cb.Items.Count > 0)
            {
                cb.SelectedIndex = 0;
            }

            cb.Enabled = cb.Items.Count > 0;

        }

        private void btOK_Click(object sender, EventArgs e)
        {
            _globals.AppSettings.App_DefaultU_LU_BuildingType = cbBuildingType.Text;
            // The year is stored as Text so it round-trips as the same string the constructor
            // reads back.
            _globals.AppSettings.App_DefaultU_LU_BuildingYear = tbBuildingYear.Text;
            _globals.AppSettings.App_DefaultU_LU_ConstructionType = cbConstructionType.Text;
            _globals.AppSettings.App_DefaultU_LU_Province = cbProvince.Text;
            _globals.AppSettings.App_DefaultU_LU_Provision = cbProvision.Text;
            _globals.AppSettings.Save();
        }

        private void OIBSettings_Shown(object sender, EventArgs e)
        {
            // Toggling TopMost brings the dialog to the front once without keeping it above other
            // windows.
            TopMost = true;
            TopMost = false;
        }
    }
}
