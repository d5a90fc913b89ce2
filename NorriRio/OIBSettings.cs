/*
 * Edits five string entries of _globals.AppSettings in a dialog. The constructor lists the
 * available countries and selects the first one, which loads that country's XML file and fills the
 * four dependent combo boxes. Only after that are the stored values written onto the controls.
 * Clicking OK copies the control texts back into AppSettings and saves them.
 */
using Globals;
using System;
using System.Windows.Forms;

namespace NorriRio
{
    public partial class OIBSettings : ComponentFactory.Krypton.Toolkit.KryptonForm
    {
        Globals _globals;
        public OIBSettings(Globals globs)
        {
            _globals = globs;
            // This call must come first because it creates the controls and wires
            // cbCountry_SelectedIndexChanged, so selecting a country below fills the lists before
            // the stored texts are applied.
            InitializeComponent();

            cbCountry.Items.Clear();
            foreach (string country in globs.AppSettings.AvailableCountries)
            {
                cbCountry.Items.Add(country);
            }
            cbCountry.SelectedIndex = 0;
            tbBuildingYear.Text = _globals.AppSettings.EcoTech_LU_BuildingYear;
            cbBuildingType.Text = _globals.AppSettings.EcoTech_LU_BuildingType;
            cbConstructionType.Text = _globals.AppSettings.EcoTech_LU_ConstructionType;
            cbProvince.Text = _globals.AppSettings.EcoTech_LU_Province;
            cbProvision.Text = _globals.AppSettings.EcoTech_LU_Provision;
        }


        private void ProjectSettings_Load(object sender, EventArgs e)
        {           
        }

        /// <summary>
        /// Reads Data\&lt;country&gt;.xml under the startup folder and refills the province,
        /// construction type, building type and provision lists from the child elements of the
        /// matching sections, each list starting at its first entry.
        /// </summary>
        private void cbCountry_SelectedIndexChanged(object sender, EventArgs e)
        {
            System.Xml.XmlReaderSettings settings = new System.Xml.XmlReaderSettings();
            settings.DtdProcessing = System.Xml.DtdProcessing.Parse;
            settings.XmlResolver = null;
            System.Xml.XPath.XPathDocument doc;
            using (System.Xml.XmlReader reader = System.Xml.XmlReader.Create(Application.StartupPath + "\\Data\\" + cbCountry.Text + ".xml", settings))
            {
                doc = new System.Xml.XPath.XPathDocument(reader);
            }
            System.Xml.XPath.XPathNavigator nav = doc.CreateNavigator();

            FillComboBox(cbProvince, nav.Select("/EcoProjectSettingValues/Provinces/*"));
            FillComboBox(cbConstructionType, nav.Select("/EcoProjectSettingValues/ConstructionTypes/*"));
            FillComboBox(cbBuildingType, nav.Select("/EcoProjectSettingValues/BuildingTypes/*"));
            FillComboBox(cbProvision, nav.Select("/EcoProjectSettingValues/Provisions/*"));
        }

        /// <summary>
        /// Replaces the items with each node's string value; an empty node set leaves the box with
        /// no items and no selection.
        /// </summary>
        private void FillComboBox(ComponentFactory.Krypton.Toolkit.KryptonComboBox cb, System.Xml.XPath.XPathNodeIterator xPath)
        {
            cb.Items.Clear();
            while (xPath.MoveNext())
            {
                cb.Items.Add(xPath.Current.Value);
            }
            if (cb.Items.Count > 0)
                cb.SelectedIndex = 0;
        }

        private void btOK_Click(object sender, EventArgs e)
        {
            _globals.AppSettings.EcoTech_LU_BuildingType = cbBuildingType.Text;
            // The year is taken as the numeric box's text, so AppSettings keeps it as a string.
            _globals.AppSettings.EcoTech_LU_BuildingYear = tbBuildingYear.Text;
            _globals.AppSettings.EcoTech_LU_ConstructionType = cbConstructionType.Text;
            _globals.AppSettings.EcoTech_LU_Province = cbProvince.Text;
            _globals.AppSettings.EcoTech_LU_Provision = cbProvision.Text;

            _globals.AppSettings.Save();
        }
    }
}
