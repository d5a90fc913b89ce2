/*
 * Connects a geometry dataset with an external building-parts catalogue. Each BuildingParts row's
 * XML is written as a file into a per-project folder, and a catalogue session is opened over that
 * folder. Catalogue events flow back: a changed part's XML is reread from disk and copied into its
 * BuildingParts row and into every area or opening row linked to it. Setting GeoData recomputes
 * the folder before reopening the session, and most exporters reopen the session themselves when
 * it is null. Areas and openings with no part XML attached get default U-values, either fixed
 * numbers for "Germany" or an EPBD calculation for "Austria".
 */
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Data;
using System.Xml.XPath;

using GeometryDB;
using ECTBuildingpartsGUI = TORRODOR.ECTBuildingpartsGUI;
using ECTClasslib = TORRODOR.ECTClasslib;
using ECTCatalogueCntrl = TORRODOR.ECTCatalogueCntrl;

using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    public class Ecotech
    {
        /// <summary>
        /// Created by InitECTSession and cleared by KillECTSession; export methods recreate it on
        /// demand when it is null.
        /// </summary>
        private ECTBuildingpartsGUI.ECTBuildingpartsSession _ectSession;
        /// <summary>
        /// Always ends with a backslash, because file names are appended to it directly without a
        /// separator.
        /// </summary>
        private string _ecoBuildingspartPath;
        private Globals _globals;
        private GeometryDataSet _geoData;

        public ECTBuildingpartsGUI.BTCatalogueCntrl BTCatalogueCntrl { get; private set; }
        public ECTBuildingpartsGUI.BtCatalogueInfoCntrl BtCatalogueInfoCntrl { get; private set; }
        /// <summary>
        /// Replacing the dataset switches the folder to the new project's name, or to a random one,
        /// and opens a fresh session over it. No XML files are written here;
        /// ExportBuildingPartsXMLToDirectory does that.
        /// </summary>
        public GeometryDataSet GeoData
        {
            get { return _geoData; }
            set
            {
                _geoData = value;
                SetBuildingPartPath();
                InitECTSession(_ecoBuildingspartPath);
            }
        }

        /// <summary>
        /// Any failure is only traced, so the object can exist with some members still unassigned;
        /// InitECTSession recreates BTCatalogueCntrl if it is null, but not the info control.
        /// </summary>
        public Ecotech(Globals glob, GeometryDataSet geoData)
        {
            _globals = glob;
            _geoData = geoData;
            try
            {
                SetBuildingPartPath();

                // The catalogue control must exist before InitECTSession, because that method
                // finishes by calling Init on it.
                BTCatalogueCntrl = new ECTBuildingpartsGUI.BTCatalogueCntrl();
                BTCatalogueCntrl.BTSelected += new ECTBuildingpartsGUI.BTCatalogueCntrl.BTSelectedEventHandler(BTCatalogueCntrl_BtSelected);
                BTCatalogueCntrl.BTChanged += new ECTBuildingpartsGUI.BTCatalogueCntrl.BTChangedEventHandler(BTCatalogueCntrl_BTChanged);
                BtCatalogueInfoCntrl = new ECTBuildingpartsGUI.BtCatalogueInfoCntrl();

                InitECTSession(_ecoBuildingspartPath);
            }
            catch (Exception ex)
            {
                _globals.SendTraceMsg("Error loading Ecotech Components: " + ex.Message);
                if (ex.InnerException != null)
                { _globals.SendTraceMsg("InnerException: " + ex.InnerException.Message); }
            }
        }

        /// <summary>
        /// Example: TempPath "C:\Tmp" with first project "House" gives "C:\Tmp\House\". Without a
        /// dataset or project, a random name gives a new, empty folder on every call.
        /// </summary>
        private void SetBuildingPartPath()
        {
            if (_geoData == null)
            {
                _ecoBuildingspartPath = _globals.TempPath + @"\" + Path.GetRandomFileName() + @"\";
                return;
            }
            if (_geoData.Projects.Count == 0)
            {
                _ecoBuildingspartPath = _globals.TempPath + @"\" + Path.GetRandomFileName() + @"\";
                return;
            }
            _ecoBuildingspartPath = _globals.TempPath + @"\" + _geoData.Projects[0].ProjectName + @"\";
        }

        /// <summary>
        /// An empty argument keeps the current folder. A new session is built on every call over
        /// the folder, with data and textures read from DATA under AppExePath.
        /// </summary>
        public void InitECTSession(string ProjectPath = "")
        {
            if (!string.IsNullOrEmpty(ProjectPath)) { _ecoBuildingspartPath = ProjectPath; }

            if (!Directory.Exists(_ecoBuildingspartPath))
            { Directory.CreateDirectory(_ecoBuildingspartPath); }

            _ectSession = new ECTBuildingpartsGUI.ECTBuildingpartsSession(_globals.AppExePath + @"\DATA\", _ecoBuildingspartPath, _globals.AppExePath + @"\DATA\textures\");
            // Handlers are attached only when the control is newly created, for example after
            // KillECTSession, so an existing control is not subscribed twice.
            if (BTCatalogueCntrl == null)
            {
                BTCatalogueCntrl = new ECTBuildingpartsGUI.BTCatalogueCntrl();
                BTCatalogueCntrl.BTSelected += new ECTBuildingpartsGUI.BTCatalogueCntrl.BTSelectedEventHandler(BTCatalogueCntrl_BtSelected);
                BTCatalogueCntrl.BTChanged += new ECTBuildingpartsGUI.BTCatalogueCntrl.BTChangedEventHandler(BTCatalogueCntrl_BTChanged);
            }
            BTCatalogueCntrl.Init(_ectSession);
        }

        /// <summary>
        /// Afterwards RefreshCatalogue does nothing, and the export methods call InitECTSession,
        /// which builds a new control with its own handlers.
        /// </summary>
        public void KillECTSession()
        {
            _ectSession = null;
            BTCatalogueCntrl = null;
        }

        /// <summary>
        /// Handles a catalogue part being changed. PrimKeyCondition is read as the path of the
        /// part's XML file, and the file decides whether the part belongs to the project or to the
        /// library.
        /// </summary>
        private void BTCatalogueCntrl_BTChanged(ECTBuildingpartsGUI.BTCatalogueLeaf Bt)
        {
            string xml = "";
            string path = Bt.PrimKeyCondition.ToString();
            // Backslashes are stripped from both sides, so "C:\Tmp\" and "C:\Tmp" still match.
            // True means the file lies under the temp folder where this class exports project
            // parts.
            bool tmpPath = path.Replace(@"\", "").Contains(_globals.TempPath.Replace(@"\", ""));
            try
            {
                StreamReader sr = new StreamReader(path);
                xml = sr.ReadToEnd();
                sr.Close();
            }
            catch
            {
                _globals.SendTraceMsg("Failed to read BuildingPart from file: " + path);
                xml = "";
            }

            // An unreadable file leaves xml empty, so nothing is changed.
            if (!string.IsNullOrEmpty(xml))
            {
                // A project part edited in place: its changes go straight into the dataset, and
                // the file is not rewritten because the catalogue already saved it.
                if (tmpPath)
                {
                    UpdateDBItems(xml);
                    return;
                }

                // A library part only matters when a project row with the same UID exists. The
                // user is then asked before that row, its linked geometry and its exported file
                // are overwritten.
                if (_geoData == null) { return; }

                string uid = GetUIDFromEnergyParam(xml);
                // check if xml is already in edit environment
                bool b = false;
                foreach (GeometryDataSet.BuildingPartsRow bRow in _geoData.BuildingParts)
                {
                    if (bRow.UID == uid)
                    { b = true; break; }
                }

                if (b && KryptonMessageBox.Show(Properties.Resources.Msg_EcLibUpdateProjectPart, GetNameFromEcotechDragEventString(xml), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    UpdateDBItems(xml, true);
                }
            }
        }

        /// <summary>
        /// Shows details of the selected part. On failure the panel is cleared, except when the
        /// exception source is that exact string, in which case the previous content stays.
        /// </summary>
        private void BTCatalogueCntrl_BtSelected(ECTBuildingpartsGUI.BTCatalogueLeaf Bt)
        {
            try
            {
                BtCatalogueInfoCntrl.InfoContainer = Bt.GetInfoContainer();
            }
            catch (Exception ex)
            {
                _globals.SendOptionalTraceMsg("Error in ECTGUI: " + ex.Message);
                if (ex.Source != "ECTClassLibToARCHline")
                { BtCatalogueInfoCntrl.InfoContainer = null; }
            }
        }

        /// <summary>
        /// With refresh, only .xml files in the folder are deleted first, so parts no longer in the
        /// dataset also drop out of the catalogue. Requires a non-null dataset.
        /// </summary>
        public void ExportBuildingPartsXMLToDirectory(bool refresh)
        {
            if (refresh)
            {
                DirectoryInfo di = new DirectoryInfo(_ecoBuildingspartPath);

                foreach (FileInfo fi in di.GetFiles())
                {
                    if (fi.Extension == ".xml")
                    {
                        fi.Delete();
                    }   
                }
            }                
            
            // Rows are written without refresh, but ExportSingleBuildingPartXMLToDirectory still
            // forces a refresh for each file that did not exist yet.
            foreach (GeometryDataSet.BuildingPartsRow bRow in _geoData.BuildingParts)
            {
                ExportSingleBuildingPartXMLToDirectory(bRow, false);
            }
            // The session can be null after KillECTSession; it is reopened before the control is
            // reinitialised.
            if (_ectSession == null)
            { InitECTSession(_ecoBuildingspartPath); }

            if (refresh) { BTCatalogueCntrl.Refresh();}
            BTCatalogueCntrl.Init(_ectSession);
        }

        /// <summary>
        /// File name is the UID with every invalid file or path character removed, e.g. "a/b:c"
        /// becomes "abc.xml". Two UIDs that differ only in removed characters map to the same file,
        /// and the later write wins.
        /// </summary>
        public void ExportSingleBuildingPartXMLToDirectory(GeometryDataSet.BuildingPartsRow bRow, bool refresh)
        {
            if (_ectSession == null)
            { InitECTSession(_ecoBuildingspartPath); }

            // Build filename from UID
            string invalidChars = new string(Path.GetInvalidFileNameChars()) + new string(Path.GetInvalidPathChars());
            Regex removeInvalidChars = new Regex(string.Format("[{0}]", Regex.Escape(invalidChars)));
            string filename = removeInvalidChars.Replace(bRow.UID, "");
            filename += ".xml";
            // A part written for the first time always refreshes the catalogue so that it appears
            // there.
            if (!File.Exists(_ecoBuildingspartPath + filename))
            {
                refresh = true;
            }

            // Save XML to filesystem
            StreamWriter sw = new StreamWriter(_ecoBuildingspartPath + filename);
            sw.Write(bRow.XML);
            sw.Close();
            
            // StreamWriter replaces any existing file content, so the row's XML is the only source
            // for the file.
            if (refresh) { BTCatalogueCntrl.Refresh(); }
        }

        /// <summary>
        /// Adds a part XML to the dataset and exports it. An existing row with the same UID is
        /// returned unchanged, without taking the new XML. A failure is traced and gives null.
        /// </summary>
        public GeometryDataSet.BuildingPartsRow SaveBuildingPartToDB(string XML, bool refresh)
        {
            string uid = GetUIDFromEnergyParam(XML);

            // already saved in building parts?
            DataRow[] rows = _geoData.BuildingParts.Select("UID='" + (uid ?? "").Replace("'", "''") + "'");

            if (rows.Length > 0) { return rows[0] as GeometryDataSet.BuildingPartsRow; }

            GeometryDataSet.BuildingPartsRow bRow = _geoData.BuildingParts.NewBuildingPartsRow();
            bRow.XML = XML;
            bRow.UID = uid;
            bRow.Name = GetNameFromEcotechDragEventString(XML);
            try
            {
                _geoData.BuildingParts.AddBuildingPartsRow(bRow);
                ExportSingleBuildingPartXMLToDirectory(bRow, refresh);
                return bRow;
            }
            catch (Exception ex)
            {
                _globals.SendTraceMsg("Error saving BuildingsPart: " + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Copies a part's XML and name into the first BuildingParts row with the same UID, then
        /// into every area or opening linked to that row's ID. With no match, bPartID stays -1 and
        /// no geometry changes. reSave also rewrites the exported file.
        /// </summary>
        private void UpdateDBItems(string xml, bool reSave = false)
        {
            if (_geoData == null) { return; }
            if (_geoData.Projects.Count == 0) { return; }

            int bPartID = -1;
            string uValue = GetUValueFromEnergyParam(xml);
            string bPartName = GetNameFromEcotechDragEventString(xml);
            string uid = GetUIDFromEnergyParam(xml);

            // Building Parts Row
            foreach (GeometryDataSet.BuildingPartsRow bRow in _geoData.BuildingParts)
            {
                if (bRow.UID == uid)
                {
                    bRow.XML = xml;
                    bRow.Name = bPartName;
                    bPartID = bRow.BuildingPartID;
                    if (reSave)
                    {
                        ExportSingleBuildingPartXMLToDirectory(bRow, true);
                    }
                    break;
                }
            }    

            // Areas & Openings Row
            if (bPartID >= 0)
            {
                // The part type picks the table: window and door parts update only openings, and
                // every other type updates only areas.
                PrimitiveType ddType = GetDragDropTypeFromXML(xml);
                if (ddType == PrimitiveType.Window || ddType == PrimitiveType.Door)
                {
                    foreach (GeometryDataSet.OpeningsRow oRow in _geoData.Openings)
                    {
                        // Rows link to the part through GeoPropertiesRow.BuildingPartID; rows with
                        // a null ID are skipped.
                        if (!oRow.GeoPropertiesRow.IsBuildingPartIDNull() && oRow.GeoPropertiesRow.BuildingPartID == bPartID)
                        {
                            oRow.UValue = uValue;
                            oRow.EnergyParam1 = bPartName;
                            oRow.EnergyParam2 = xml;
                        }
                    }
                }
                else
                {
                    foreach (GeometryDataSet.AreasRow aRow in _geoData.Areas)
                    {
                        if (!aRow.GeoPropertiesRow.IsBuildingPartIDNull() && aRow.GeoPropertiesRow.BuildingPartID == bPartID)
                        {
                            aRow.UValue = uValue;
                            aRow.EnergyParam1 = bPartName;
                            aRow.EnergyParam2 = xml;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Does nothing after KillECTSession, when the session is null.
        /// </summary>
        public void RefreshCatalogue()
        {
            if (_ectSession != null)
            { BTCatalogueCntrl.Refresh(); }
        }

        /// <summary>
        /// Creates a new part through the catalogue's own editor. An open project is required. A
        /// result with null ECTMaterials counts as nothing created and is not saved.
        /// </summary>
        public void NewECOBuildingPart(ECTBuildingpartsGUI.BuildingpartType bType)
        {
            if (_geoData == null || _geoData.Projects.Count == 0)
            {
                KryptonMessageBox.Show(Properties.Resources.Msg_NoProjectNewEnergyPart, Properties.Resources.Msg_NoProjectOpened, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            ECTClasslib.ECTClasslib newObject = new ECTClasslib.ECTClasslib();
            try
            {
                ECTBuildingpartsGUI.ECTBuildingpartsGUI.NewBuildingpart(_ectSession, bType, out newObject);
                if (newObject.ECTMaterials == null) { return; }
                // Saving with refresh exports the file and refreshes the catalogue, and the
                // catalogue is refreshed once more afterwards.
                SaveBuildingPartToDB(newObject.Serialize(), true);
                BTCatalogueCntrl.Refresh();
            }
            catch (Exception ex)
            {
                _globals.SendTraceMsg("Exception catched while calling NewBuildingPart: " + ex.Message);
                if (ex.InnerException != null)
                { _globals.SendTraceMsg("InnerException: " + ex.InnerException.Message); }
            }
        }

        /// <summary>
        /// Collects project settings that feed the default U-values. For any country but "Germany"
        /// a dialog is shown, prefilled from the first project.
        /// </summary>
        public void OIBSettings(GeometryDataSet geoData)
        {
            if (geoData.Projects.Count == 0)
            {
                KryptonMessageBox.Show(Properties.Resources.Msg_NoProjectOpened, 
                    Properties.Resources.Title_Error, 
                    MessageBoxButtons.OK, 
                    MessageBoxIcon.Error);
                    
                return;
            }
            
            OIBSettings ldg = new OIBSettings(_globals, geoData.Projects[0].Country);
            GeometryDataSet.ProjectsRow pRow = geoData.Projects[0];
            try
            {
                ldg.tbBuildingYear.Text = pRow.BuildingYear;
                ldg.cbBuildingType.Text = pRow.BuildingType;
                ldg.cbConstructionType.Text = pRow.ConstructionType;
                ldg.cbProvince.Text = pRow.Province;
                ldg.cbProvision.Text = pRow.Provision;
            }
            catch
            { }
            if(pRow.Country !="Germany")
            {
                DialogResult dr = ldg.ShowDialog();
                // Values are stored on OK, and also on cancel when BuildingYear is still null, so
                // the first cancel still records the dialog's contents. Defaults are recalculated
                // only on OK.
                if (dr == DialogResult.OK || pRow.IsBuildingYearNull())
                {
                    pRow.BuildingYear = ldg.tbBuildingYear.Text;
                    pRow.BuildingType = ldg.cbBuildingType.Text;
                    pRow.ConstructionType = ldg.cbConstructionType.Text;
                    pRow.Province = ldg.cbProvince.Text;
                    pRow.Provision = ldg.cbProvision.Text;
                    if(dr == DialogResult.OK) 
                    { AssignDefaultUValues(geoData); }
                }
                
            }
            else
            {
                // For "Germany" no dialog is shown: a fixed year and empty fields are stored, and
                // the fixed defaults are applied right away.
                pRow.BuildingYear = "2000";
                pRow.BuildingType = "";
                pRow.ConstructionType = "";
                pRow.Province = "";
                pRow.Provision = "";
                AssignDefaultUValues(geoData);
            }
        }

        /// <summary>
        /// Dispatches on the first project's Country. Any other country leaves every value
        /// unchanged. Requires at least one project.
        /// </summary>
        public void AssignDefaultUValues(GeometryDataSet geoData)
        {
            if (geoData.Projects[0].Country == "Austria")
            {
                AssignDefaultUValuesAT(geoData);
                return;
            }
            if (geoData.Projects[0].Country == "Germany")
            { 
                AssignDefaultUValuesDE(geoData);
                return;
            }
        }

        /// <summary>
        /// Sets fixed U-values, formatted with NumberFormat, on areas and openings whose
        /// EnergyParam2 is empty, meaning no part XML was copied in by UpdateDBItems.
        /// </summary>
        private void AssignDefaultUValuesDE(GeometryDataSet geoData)
        { 
            foreach (GeometryDataSet.AreasRow row in geoData.Areas)
            {
                if (string.IsNullOrEmpty(row.EnergyParam2))
                {
                    switch (row.AreaTypeID)
                    {
                        case ((int)GeoTables.AreaTypes.ExternalWall):
                            row.UValue = 0.28.ToString(_globals.NumberFormat);
                            break;
                        case ((int)GeoTables.AreaTypes.Floor):
                            row.UValue = 0.2.ToString(_globals.NumberFormat);
                            break;
                        case ((int)GeoTables.AreaTypes.Roof):
                            row.UValue = 0.2.ToString(_globals.NumberFormat);
                            break;
                        case ((int)GeoTables.AreaTypes.Ceiling):
                            // A NeighborRoomID of -1 takes the first value, and any other
                            // neighbour takes the second.
                            if (row.NeighborRoomID == -1)
                                row.UValue = 0.2.ToString(_globals.NumberFormat);
                            else
                                row.UValue = 0.25.ToString(_globals.NumberFormat);
                            break;
                        case ((int)GeoTables.AreaTypes.Wall):
                            if (row.NeighborRoomID == -1)
                                row.UValue = 0.35.ToString(_globals.NumberFormat);
                            else
                                row.UValue = 0.25.ToString(_globals.NumberFormat);
                            break;
                    }
                }
            }
        
            foreach (GeometryDataSet.OpeningsRow row in geoData.Openings)
            {
                if (string.IsNullOrEmpty(row.EnergyParam2))
                {
                    // Doors get only a U-value; every other opening also gets a G-value.
                    if (row.AreaTypeID == ((int)GeoTables.AreaTypes.Door)) { row.UValue = 1.85.ToString(_globals.NumberFormat); }
                    else { row.UValue = 1.3.ToString(_globals.NumberFormat); row.GValue = 0.6.ToString(_globals.NumberFormat); }
                }
            }
        }

        /// <summary>
        /// Builds the calculation input from the first project's fields, runs EPBD.rechnen, and
        /// maps each result to areas and openings whose EnergyParam2 is empty, through MapUValues.
        /// </summary>
        private void AssignDefaultUValuesAT(GeometryDataSet geoData)
        {
            GeometryDataSet.ProjectsRow pRow = geoData.Projects[0];

            // Eingabedaten schreiben
            XML_Schemas.BauteildatenEingabe xsIn = new XML_Schemas.BauteildatenEingabe();
            XML_Schemas.BauteildatenAusgabe xsOut = new XML_Schemas.BauteildatenAusgabe();

            // Defaultwertparameter
            xsIn.Defaultwertparameter = new XML_Schemas.BauteildatenEingabeDefaultwertparameter();
            xsIn.Defaultwertparameter.Baujahr = pRow.BuildingYear;
            // Matching is by exact German strings. An unmatched construction type, building type
            // or Provision leaves that input property at its default; an unmatched province falls
            // back to Nichtzugewiesen.
            switch (pRow.ConstructionType)
            {
                case "System":
                    xsIn.Defaultwertparameter.Bauweise = XML_Schemas.TBauteilDatenBauweise.System;
                    break;
                case "Normal":
                    xsIn.Defaultwertparameter.Bauweise = XML_Schemas.TBauteilDatenBauweise.Normal;
                    break;
                case "Montage":
                    xsIn.Defaultwertparameter.Bauweise = XML_Schemas.TBauteilDatenBauweise.Montage;
                    break;
            }
            switch (pRow.BuildingType)
            {
                case "Einfamilienhaus":
                    xsIn.Defaultwertparameter.Gebaeudeart = XML_Schemas.TBauteilDatenGebaeudeart.Einfamilienhaus;
                    break;
                case "Mehrfamilienhaus":
                    xsIn.Defaultwertparameter.Gebaeudeart = XML_Schemas.TBauteilDatenGebaeudeart.Mehrfamilienhaus;
                    break;
            }
            switch (pRow.Province)
            {
                case "Burgenland":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Burgenland;
                    break;
                case "Kärnten":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Kaernten;
                    break;
                case "Niederösterreich":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Niederoesterreich;
                    break;
                case "Oberösterreich":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Oberoesterreich;
                    break;
                case "Salzburg":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Salzburg;
                    break;
                case "Steiermark":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Steiermark;
                    break;
                case "Tirol":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Tirol;
                    break;
                case "Wien":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Wien;
                    break;
                case "Vorarlberg":
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Vorarlberg;
                    break;
                default:
                    xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Nichtzugewiesen;
                    break;
            }
            switch (pRow.Provision)
            {
                case "Keine":
                    xsIn.Defaultwertparameter.Foerderung = XML_Schemas.TBauteilDatenFoerderung.keine;
                    break;
                case "Wohnbauförderung":
                    xsIn.Defaultwertparameter.Foerderung = XML_Schemas.TBauteilDatenFoerderung.Wohnbaufoerderung;
                    break;
                case "Zusatzförderung für Niedrigenergiehaus":
                    xsIn.Defaultwertparameter.Foerderung = XML_Schemas.TBauteilDatenFoerderung.ZusatzfoerderungNiedrigenergiehaus;
                    break;
            }
            // Berechnen
            EPBDBauteildaten.EPBDBauteildatenC EPBD = new EPBDBauteildaten.EPBDBauteildatenC();
            xsOut = EPBD.rechnen(xsIn);

            foreach (GeometryDataSet.AreasRow row in geoData.Areas)
            {
                if (string.IsNullOrEmpty(row.EnergyParam2))
                {
                    switch (row.AreaTypeID)
                    {
                        case ((int)GeoTables.AreaTypes.ExternalWall):
                            MapUValues(row, XML_Schemas.TFlaechenTyp.AussenwandgegenueberLuft, xsOut, geoData);
                            break;
                        case ((int)GeoTables.AreaTypes.Floor):
                            MapUValues(row, XML_Schemas.TFlaechenTyp.Bodenplatte, xsOut, geoData);
                            break;
                        case ((int)GeoTables.AreaTypes.Roof):
                            MapUValues(row, XML_Schemas.TFlaechenTyp.DachgegenueberLuft, xsOut, geoData);
                            break;
                        case ((int)GeoTables.AreaTypes.Ceiling):
                            // Ceilings and walls choose their surface type by NeighborRoomID, with
                            // -1 meaning no neighbouring room, as in the fixed defaults.
                            if (row.NeighborRoomID == -1)
                                MapUValues(row, XML_Schemas.TFlaechenTyp.DachgegenueberLuft, xsOut, geoData);
                            else
                                MapUValues(row, XML_Schemas.TFlaechenTyp.Deckegegenbeheiztemtraum, xsOut, geoData);
                            break;
                        case ((int)GeoTables.AreaTypes.Wall):
                            if (row.NeighborRoomID == -1)
                                MapUValues(row, XML_Schemas.TFlaechenTyp.InAnAussenwandgegenueberUnbeheiztem, xsOut, geoData);
                            else
                                MapUValues(row, XML_Schemas.TFlaechenTyp.Deckegegenbeheiztemtraum, xsOut, geoData);
                            break;
                    }
                }
            }

            foreach (GeometryDataSet.OpeningsRow row in geoData.Openings)
            {
                if (string.IsNullOrEmpty(row.EnergyParam2))
                {
                    if (row.AreaTypeID == ((int)GeoTables.AreaTypes.Door))
                        MapUValues(row, XML_Schemas.TFlaechenTyp.AussentuergegenueberLuft, xsOut, geoData);
                    else
                        MapUValues(row, XML_Schemas.TFlaechenTyp.Fenstergegenueberluft, xsOut, geoData);
                }
            }
        }

        /// <summary>
        /// Writes the result for one surface type into a row. It takes the Areas column names for
        /// both tables, so opening rows are read and written through their same-named columns.
        /// </summary>
        private void MapUValues(DataRow row, XML_Schemas.TFlaechenTyp areaType, XML_Schemas.BauteildatenAusgabe xsOut, GeometryDataSet geoData)
        {
            // A row that already has a name in EnergyParam1 keeps its values.
            if (!string.IsNullOrWhiteSpace(row[geoData.Areas.EnergyParam1Column.ColumnName].ToString())) { return; }
            // Every result entry is checked, so when several entries share the surface type, the
            // last one wins.
            for (int i = 0; i < xsOut.Bauteile.Length; i++)
            {
                XML_Schemas.BauteildatenAusgabeBauteil bt = xsOut.Bauteile[i];
                if (bt.FlaechenTyp == areaType)
                {
                    if (row is GeometryDataSet.AreasRow)
                    {
                        row[geoData.Areas.UValueColumn.ColumnName] = ((XML_Schemas.TBauteilDaten)bt.Item).UWert.ToString(_globals.NumberFormat);
                    }
                    else
                    {
                        row[geoData.Openings.UValueColumn.ColumnName] = ((XML_Schemas.TFensterTuerDaten)bt.Item).UWert.ToString(_globals.NumberFormat);
                        // gWert and Glasanteil are divided by 100, e.g. gWert 60 gives "0.6" and
                        // Glasanteil 70 gives "0.7".
                        row[geoData.Openings.GValueColumn.ColumnName] = (((XML_Schemas.TFensterTuerDaten)bt.Item).gWert / 100.0f).ToString(_globals.NumberFormat);
                        row[geoData.Openings.GlassFactorColumn.ColumnName] = (((XML_Schemas.TFensterTuerDaten)bt.Item).Glasanteil / 100.0f).ToString(_globals.NumberFormat);
                    }
                }
            }
        }

        /// <summary>
        /// Windows and doors keep their ID under ECTWindowDoors, and other parts under
        /// ECTConstructions. When the node is missing, Value on null throws, and the MD5 hash of
        /// the XML is used instead, so identical XML always gives the same UID.
        /// </summary>
        public string GetUIDFromEnergyParam(string xml)
        {
            // Parsing happens outside the try, so malformed XML throws to the caller instead of
            // falling back to the hash.
            XPathDocument xDoc = new XPathDocument(new StringReader(xml));
            XPathNavigator xNav = xDoc.CreateNavigator();
            try
            {
                PrimitiveType ddType = GetDragDropTypeFromXML(xml);
                if (ddType == PrimitiveType.Window || ddType == PrimitiveType.Door)
                {
                    return xNav.SelectSingleNode("/ECTClasslib/ECTWindowDoors/Item/UniqueID").Value;
                }
                return xNav.SelectSingleNode("/ECTClasslib/ECTConstructions/Item/UniqueID").Value;
            }
            catch
            {
                // create unique ID (ID doesnt exist when build-up in ECTLib)
                return _globals.GetMD5Hash(xml);
            }
        }
        /// <summary>
        /// Only checks for the executable at a fixed path under the 32-bit Program Files folder.
        /// </summary>
        public bool IsEcotechInstalled()
        {
            string ectExePath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86) + @"\ECOTECH\Ecotech32.exe";

            if (File.Exists(ectExePath)) { return true; }

            return false;
        }
    }
}
