/*
 * Sets up the main window of a building-energy program. The constructor shows a splash form,
 * builds the UI, hosts a 3D view and a building-parts catalogue, and raises update, activation and
 * autosave prompts before the splash buttons are enabled. The splash's button event then closes
 * it, runs the chosen command and unlocks the toolbar. Building parts are stored as XML in the
 * geometry dataset and mirrored as files into a session folder that the catalogue control reads,
 * so writes there are followed by a catalogue refresh. Default U-values are computed from project
 * settings, and database events from the shared globals object all pass through one handler.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.IO;
using System.Xml.XPath;
using System.Xml.Schema;
using System.Data;
using ComponentFactory.Krypton.Toolkit;
using ms = System.Windows.Media;


namespace NorriRio
{
    public partial class ecoline : KryptonForm
    {
        private bool Rebuild3D = true;

        private DataGrids activeTopLevel = DataGrids.Zones;
        private DataGrids activeSubLevel = DataGrids.Rooms;

        /// <summary>
        /// globs is stored first because every later step reads settings, licence state or paths
        /// from it. The global event subscription routes its events into EcoDBEventHandler.
        /// </summary>
        public ecoline(Globals globs)
        {
            _globals = globs;
            _globals.GlobalEvent += new EcoDBEventHandler(_globals_GlobalEvent);

            // The splash stays open while the prompts below run. Each prompt clears its TopMost
            // flag first and sets it again afterwards, so the dialog is not covered by the splash.
            Splash spForm = new Splash();
            spForm.SplashEvent += new SplashEventHandler(sp_SplashEvent);
            spForm.Show();
            spForm.TopMost = true;
            ShowInTaskbar = true;

            HighlightColor = Color.Aquamarine;
            ForbiddenColor = Color.Beige;
            ViewInactiveElements = true;
            // The temporary XML path uses a fixed file name, so every run reuses the same file in
            // the user's temp folder.
            alXMLFile = Path.GetTempPath() + "ecoline.xml";

            // The colours and flags above are set before the designer code runs. Controls
            // referenced from here on exist only after this call.
            InitializeComponent();
            
            
            // The toolbar stays locked until sp_SplashEvent reports a choice, or until an autosave
            // file is accepted below.
            hdToolBar.Enabled = false;

            // The 3D control is created in code and placed as the child of the ehView3D host.
            view3D = new GeoModel3D.GeoModel3DControl();
            ehView3D.Child = view3D;

            //Updatecheck
            if ( _globals.AppSettings.App_StartUpdateCheckOnStart )
            {
                // The update dialog opens only when CheckForUpdates returns true, with the
                // splash's TopMost dropped for its duration.
                UpdateCheck upd = new UpdateCheck(true, _globals);
                if(upd.CheckForUpdates())
                {
                    spForm.TopMost = false;
                    upd.ShowDialog();
                    spForm.TopMost = true;
                }
            }

            // The catalogue controls and session are created before the mapping tables. Failures
            // there are only traced, so the constructor continues without them.
            InitEcotech();
            MappingsTable = PrepareMappingsTable();
            ActualMappingsTable = PrepareActualMappingsTable();
            ActualMappingSource = new BindingSource();

            tsDetails.Visible = _globals.AppSettings.App_BetaFeatures;

            // In demo mode the user may open the activation dialog at once; answering No keeps the
            // program running unactivated.
            if (!_globals.isActivated)
            {
                spForm.TopMost = false;
                if (MessageBox.Show(Properties.Resources.Msg_DemoModeActive, Properties.Resources.Str_DemoMode, MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                {
                    _globals.ShowActivationDialog();
                }
                spForm.TopMost = true;
            }

            lLicense.Text = Properties.Resources.Str_LicensedFor + " " + _globals.Licensee;

            // The splash's building-assistant button is removed only for activated licences that
            // lack the feature. Demo mode keeps it, which matches the visibility rule in
            // HandleRegistration.
            if (!_globals.IsFeatureEnabled(ecolineFeatures.BuildingAssistant) && _globals.isActivated)
            {
                spForm.btBuildingAssistent.Dispose();
            }

            HandleRegistration();

            // Splash buttons are enabled only now, so no splash choice can run before the setup
            // above has finished.
            spForm.EnableButtons();

            ecoCaption = this.Text;
            lProjectPath.Text = Properties.Resources.Msg_NoProjectOpened;

            cbAll3D.Checked = _globals.AppSettings.UI_ShowAllAreas3D;

            cellGraphics.MouseEnter += new EventHandler(pageGraphics_MouseEnter);
            pageGraphics3D.MouseEnter += new EventHandler(pageGraphics_MouseEnter);


            // Without beta features the beta button is hidden, and the draw command is disabled
            // and its text blanked.
            if (!_globals.AppSettings.App_BetaFeatures)
            {
                btBetaFeatures.Visible = false;
                cmdDrawInARCHline.Enabled = false;
                cmdDrawInARCHline.Text = "";
            }

            // The external connection is created and connected once here and held in a field.
            _ARCHlineConnection = new ADEWrapper.ADEWrapper();
            _ARCHlineConnection.ADEConnect();

            // An autosave file found at start is offered for recovery. Yes sets _loadAutoSaveFile,
            // unlocks the toolbar and closes the splash without a splash choice. No deletes the
            // file, so the question is not asked again on the next start.
            if (File.Exists(_globals.AutoSaveFileName))
            {
                spForm.TopMost = false;
                if (KryptonMessageBox.Show(Properties.Resources.Msg_AutoSaveFileFound, Properties.Resources.Title_Hint, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                {
                    _loadAutoSaveFile = true;
                    hdToolBar.Enabled = true;
                    spForm.Close();
                }
                else
                {
                    File.Delete(_globals.AutoSaveFileName);
                    spForm.TopMost = true;                    
                }
            }
        }

        #region License           
        /// <summary>
        /// Refreshes the licence label and shows the building-assistant button when the feature is
        /// licensed or the program is not activated. For example, an unactivated program shows it,
        /// and an activated one without the feature hides it.
        /// </summary>
        private void HandleRegistration()
        {
            lLicense.Text = Properties.Resources.Str_LicensedFor + " " + _globals.Licensee;
            btBuildingAssistant.Visible = _globals.IsFeatureEnabled(ecolineFeatures.BuildingAssistant) || !_globals.isActivated;
        }
        #endregion

        #region ECOTECH Integration
        /// <summary>
        /// Creates the catalogue and info controls inside their hosts, clears any generated set and
        /// opens a session in a fresh folder. Any exception is only traced, with its inner message
        /// when there is one, so the form still opens.
        /// </summary>
        private void InitEcotech()
        {
            try
            {
                BTCatalogueCntrl = new TORRODOR.ECTBuildingpartsGUI.BTCatalogueCntrl();
                BTCatalogueCntrl.BtSelected += new TORRODOR.ECTBuildingpartsGUI.BTCatalogueCntrl.BtSelectedEventHandler(BTCatalogueCntrl_BtSelected);
                ehEcotechList.Child = BTCatalogueCntrl;

                BtCatalogueInfoCntrl = new TORRODOR.ECTBuildingpartsGUI.BtCatalogueInfoCntrl();
                ehEcotechDetails.Child = BtCatalogueInfoCntrl;

                _alSetXML = null;
                btGenerateAlSet.Enabled = false;

                //ECOTECH requires a (writeable) path name for the projects. 

                InitECTSession(_globals.TempPath + "\\" + Path.GetRandomFileName() + "\\");
                BTCatalogueCntrl.Init(_ectSession);
            }
            catch (Exception e)
            {
                _globals.SendTraceMsg("Error loading Ecotech Components: " + e.Message);
                if (e.InnerException != null)
                {
                    _globals.SendTraceMsg("InnerException: " + e.InnerException.Message);
                }
            }
        }

        /// <summary>
        /// Stores the export folder, creates it when missing and opens a new session that reads
        /// shared data and textures from the DATA folder beside the executable. Each call replaces
        /// the previous session.
        /// </summary>
        void InitECTSession(String ProjectPath)
        {
            _ecoBuildingspartPath = ProjectPath;
            if (!Directory.Exists(_ecoBuildingspartPath))
                Directory.CreateDirectory(_ecoBuildingspartPath);

            _ectSession = new TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsSession(Application.StartupPath + "\\DATA\\", _ecoBuildingspartPath, Application.StartupPath + "\\DATA\\textures\\");
        }

        /// <summary>
        /// Writes every building part of the dataset to the session folder without a refresh per
        /// file. It then refreshes at most once and reinitialises the catalogue with the current
        /// session.
        /// </summary>
        private void ExportBuildingPartsXMLToDirectory(bool refresh)
        {
            foreach (GeometryDB.GeometryDataSet.BuildingPartsRow bRow in geoData.BuildingParts)
            {
                ExportSingleBuildingPartXMLToDirectory(bRow, false);
            }
            // A null session can reach this point only when BuildingParts is empty, because the
            // single-part export creates the session otherwise. Creating it needs at least one
            // project row.
            if (_ectSession == null)
                InitECTSession(_globals.TempPath + "\\" + geoData.Projects[0].ProjectName + "\\");

            if (refresh)
                BTCatalogueCntrl.Refresh();
            BTCatalogueCntrl.Init(_ectSession);
        }

        /// <summary>
        /// Writes one part's XML to a file named after the part. A file that did not exist before
        /// forces a catalogue refresh so the new part appears; an existing file is overwritten.
        /// </summary>
        private void ExportSingleBuildingPartXMLToDirectory(GeometryDB.GeometryDataSet.BuildingPartsRow bRow, bool refresh)
        {
            if (_ectSession == null)
                InitECTSession(_globals.TempPath + "\\" + geoData.Projects[0].ProjectName + "\\");

            // Characters invalid in file names or paths are gathered into one regex character
            // class. They are escaped so that characters with a regex meaning are matched
            // literally.
            string invalidChars = string.Format(@"{0}{1}", new string(Path.GetInvalidFileNameChars()), new string(Path.GetInvalidPathChars()));
            var invalidReStr = string.Format(@"[{0}]", Regex.Escape(invalidChars));

            // Invalid characters are removed, not replaced: a part named "A/B" is written as
            // "AB.xml". Names that differ only in removed characters share one file, and the later
            // write replaces the earlier one.
            string fname = Regex.Replace(bRow.Name, invalidReStr, "");
            fname += ".xml";

            if (!File.Exists(_ecoBuildingspartPath + fname))
                refresh = true;

            // The target path is the session folder plus the file name, and it relies on the
            // trailing separator set when the session was created.
            StreamWriter sw = new StreamWriter(_ecoBuildingspartPath + fname);
            sw.Write(bRow.XML);
            sw.Close();
            if (refresh)
                BTCatalogueCntrl.Refresh();
        }
        #endregion

        
        #region ECO-Handlers
        /// <summary>
        /// Each of these buttons opens the new-part editor for one part type through
        /// NewECOBuildingPart.
        /// </summary>
        private void btECONewWindow_Click(object sender, EventArgs e)
        {
            NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_WINDOW);
        }

        private void btECONewDoor_Click(object sender, EventArgs e)
        {
            NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_DOOR);
        }

        private void btEcoNewWall_Click(object sender, EventArgs e)
        {
            NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_WALL);
        }

        private void btECONewFloor_Click(object sender, EventArgs e)
        {
            NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_FLOOR);
        }

        private void btECONewSlab_Click(object sender, EventArgs e)
        {
            NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_SLAB);
        }

        private void btECONewRoof_Click(object sender, EventArgs e)
        {
            NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType.BT_ROOF);
        }
        #endregion

        #region Helpers
        /// <summary>
        /// Runs the part editor for a new part of the given type. With no open project the user is
        /// asked first: No cancels and Yes continues. A finished part is serialised, stored in the
        /// database and shown in the catalogue, and it marks the project as changed.
        /// </summary>
        private void NewECOBuildingPart(TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.BuildingpartType bType)
        {
            if (geoData.Projects.Count == 0)
            {
                if (KryptonMessageBox.Show(Properties.Resources.Msg_NoProjectNewEnergyPart, Properties.Resources.Msg_NoProjectOpened, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                {                 
                    return;
                }                
            }

            // Starting from an empty object lets the abort check below run even when the editor
            // call throws.
            TORRODOR.ECTClasslib.ECTClasslib newBPart = new TORRODOR.ECTClasslib.ECTClasslib();
            try
            {
                TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsGUI.NewBuildingpart(_ectSession, bType, out newBPart);
            }
            catch (Exception ex)
            {
                _globals.SendTraceMsg("Exception catched while calling NewBuildingPart: " + ex.Message);
                if (ex.InnerException != null)
                    _globals.SendTraceMsg("InnerException: " + ex.InnerException.Message);
            }
            if (newBPart.ECTMaterials == null) // happens with every abort
                return;

            SaveBuildingPartToDB(newBPart.Serialize(), true);
            BTCatalogueCntrl.Refresh();
            SetProjectChanged();
        }

        /// <summary>
        /// Calculate U-Values and assign them to the corresponding database entries.
        /// </summary>
        private void AssignDefaultUValues()
        {
            // The first project row is used, so a project must exist. A building year that does
            // not parse as a short makes short.Parse throw.
            GeometryDB.GeometryDataSet.ProjectsRow project = geoData.Projects[0];
            XML_Schemas.BauteildatenEingabe xsIn = new XML_Schemas.BauteildatenEingabe();
            XML_Schemas.BauteildatenAusgabe xsOut = new XML_Schemas.BauteildatenAusgabe();

            xsIn.Defaultwertparameter = new XML_Schemas.BauteildatenEingabeDefaultwertparameter();

            // copy building year
            xsIn.Defaultwertparameter.Baujahr = short.Parse(project.BuildingYear);

            // copy construction type (could be "System", "Montage" or "Normal")
            switch (project.ConstructionType)
            {
                case "Montage": xsIn.Defaultwertparameter.Bauweise = XML_Schemas.TBauteilDatenBauweise.ECT_BAUWEISE_MONTAGE; break;
                case "Normal": xsIn.Defaultwertparameter.Bauweise = XML_Schemas.TBauteilDatenBauweise.ECT_BAUWEISE_NORMAL; break;
                case "System": xsIn.Defaultwertparameter.Bauweise = XML_Schemas.TBauteilDatenBauweise.ECT_BAUWEISE_SYSTEM; break;
            }

            // copy building type (could be "Einfamilienhaus" or "Mehrfamilienhaus")
            switch (project.BuildingType)
            {
                case "Einfamilienhaus": xsIn.Defaultwertparameter.Gebaeudeart = XML_Schemas.TBauteilDatenGebaeudeart.Einfamilienhaus; break;
                case "Mehrfamilienhaus": xsIn.Defaultwertparameter.Gebaeudeart = XML_Schemas.TBauteilDatenGebaeudeart.Mehrfamilienhaus; break;
            }

            // copy province
            switch (project.Province)
            {
                case "Burgenland": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Burgenland; break;
                case "Kärnten": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Kaernten; break;
                case "Niederösterreich": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Niederoesterreich; break;
                case "Oberösterreich": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Oberoesterreich; break;
                case "Salzburg": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Salzburg; break;
                case "Steiermark": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Steiermark; break;
                case "Tirol": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Tirol; break;
                case "Wien": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Wien; break;
                case "Vorarlberg": xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.Vorarlberg; break;
                default: xsIn.Defaultwertparameter.Bundesland = XML_Schemas.TBundesland.NICHT_ANGEGEBEN; break;
            }

            // copy provision
            switch (project.Provision)
            {
                case "Keine": xsIn.Defaultwertparameter.Foerderung = XML_Schemas.TBauteilDatenFoerderung.Keine_Foerderung; break;
                case "Wohnbauförderung": xsIn.Defaultwertparameter.Foerderung = XML_Schemas.TBauteilDatenFoerderung.Wohnbaufoerderung; break;
                case "Zusatzförderung für Niedrigenergiehaus": xsIn.Defaultwertparameter.Foerderung = XML_Schemas.TBauteilDatenFoerderung.Zusatzfoerderung_fuer_Niedrigenergiehaus; break;
            }

            // Construction type, building type or funding values that match no case leave those
            // fields at their defaults; only the province has an explicit fallback. The calculator
            // returns the component list that MapUValues searches by surface type.
            EPBDBauteildaten.EPBDBauteildatenC epbd = new EPBDBauteildaten.EPBDBauteildatenC();
            xsOut = epbd.rechnen(xsIn);

            // assign results to areas
            foreach (GeometryDB.GeometryDataSet.AreasRow row in geoData.Areas)
                if (String.IsNullOrEmpty(row.EnergyParam2))
                    switch (row.AreaTypeID)
                    {
                        // Only areas with an empty EnergyParam2 reach this switch, and area types
                        // not listed here get no values.
                        case (int)Area.Types.OuterWall:
                            MapUValues(row, XML_Schemas.TFlaechenTyp.Aussenwand, xsOut);
                            break;
                        case (int)Area.Types.InnerWall:
                            MapUValues(row, XML_Schemas.TFlaechenTyp.Innenwand, xsOut);
                            break;
                        case (int)Area.Types.Roofplane:
                            MapUValues(row, XML_Schemas.TFlaechenTyp.UK_Steildach, xsOut);
                            break;
                        case (int)Area.Types.Slab:
                            // A slab with NeighborRoomID -1 borders the outside and takes
                            // flat-roof values; any other slab takes ceiling values.
                            if (row.NeighborRoomID == -1)
                                MapUValues(row, XML_Schemas.TFlaechenTyp.Flachdach_Aussenkuehl, xsOut);
                            else
                                MapUValues(row, XML_Schemas.TFlaechenTyp.Geschoßdecke, xsOut);
                            break;
                        case (int)Area.Types.Floor: // floors between rooms are an internal floor, the others lie on the ground
                            if (row.NeighborRoomID == -1)
                                MapUValues(row, XML_Schemas.TFlaechenTyp.UK_Boden, xsOut);
                            else
                                MapUValues(row, XML_Schemas.TFlaechenTyp.Geschoßdecke, xsOut);
                            break;

                    }

            // assign results to openings
            foreach (GeometryDB.GeometryDataSet.OpeningsRow row in geoData.Openings)
                if (String.IsNullOrEmpty(row.EnergyParam2))
                {
                    // Openings with an empty EnergyParam2 get door values when their type is Door;
                    // every other opening gets window values.
                    if (row.AreaTypeID == (int)Area.Types.Door) // door
                        MapUValues(row, XML_Schemas.TFlaechenTyp.Aussentuer, xsOut);
                    else
                        MapUValues(row, XML_Schemas.TFlaechenTyp.Fenster, xsOut);
                }
        }

        /// <summary>
        /// Copies the calculated values of one surface type into an Areas or Openings row, unless
        /// EnergyParam1 already holds text. The row's actual type picks the columns: areas get only
        /// the U-value, while openings also get the g-value and glass share. Every component with a
        /// matching type is written, so the last match wins.
        /// </summary>
        private void MapUValues(DataRow row, XML_Schemas.TFlaechenTyp areaType, XML_Schemas.BauteildatenAusgabe xsOut)
        {
            if (!String.IsNullOrWhiteSpace(row[geoData.Areas.EnergyParam1Column.ColumnName].ToString()))
            {
                return;
            }

            for (int i = 0; i < xsOut.Bauteile.Length; i++)
            {
                XML_Schemas.BauteildatenAusgabeBauteil bt = xsOut.Bauteile[i];
                if (bt.FlaechenTyp == areaType)
                {
                    if (row is GeometryDB.GeometryDataSet.AreasRow)
                    {
                        row[geoData.Areas.UValueColumn.ColumnName] = ((XML_Schemas.TBauteilDaten)(bt.Item)).UWert.ToString(_globals.NumberFormat);
                    }
                    else
                    {
                        // Opening
                        row[geoData.Openings.UValueColumn.ColumnName] = ((XML_Schemas.TFensterTuerDaten)(bt.Item)).UWert.ToString(_globals.NumberFormat);                        
                        // The g-value and glass share are divided by 100 before storage, so 60 is
                        // stored as 0.6 and 70 as 0.7, formatted with the application's number
                        // format.
                        row[geoData.Openings.GValueColumn.ColumnName] = (((XML_Schemas.TFensterTuerDaten)(bt.Item)).gWert / 100f).ToString(_globals.NumberFormat);
                        row[geoData.Openings.GlassFactorColumn.ColumnName] = (((XML_Schemas.TFensterTuerDaten)(bt.Item)).Glasanteil / 100.0f).ToString(_globals.NumberFormat);
                    }
                }
            }
        }
        

        /// <summary>
        /// Gives keyboard focus to the 3D host whenever the mouse enters either graphics page, so
        /// keys reach the view without a click.
        /// </summary>
        private void pageGraphics_MouseEnter(object sender, EventArgs e)
        {
            ehView3D.Focus();
        }

        #endregion

        #region mHandler
        /// <summary>
        /// The splash is closed before the chosen command runs. Whatever the choice, the toolbar is
        /// unlocked and startupFinished is set once the command returns.
        /// </summary>
        private void sp_SplashEvent(object sender, SplashEventArgs e)
        {
            ((Splash)sender).Close();
            switch (e.button)
            {
                case SplashButton.Import:
                    cmdImportFromARCHline_Execute(null, null);
                    break;
                case SplashButton.Load:
                    cmdProjectOpen_Execute(null, null);
                    break;
                case SplashButton.Exit:
                    CloseProgram();
                    break;
                case SplashButton.BuildingAssistant:
                    cmdStartBuildingAssistant_Execute(null, null);
                    break;
            }
            hdToolBar.Enabled = true;
            startupFinished = true;

        }

        /// <summary>
        /// Selecting a catalogue entry discards any generated set and disables its button, then
        /// shows the entry's info panel.
        /// </summary>
        void BTCatalogueCntrl_BtSelected(TORRODOR.ECTBuildingpartsGUI.BTCatalogueLeaf Bt)
        {
            try
            {
                btGenerateAlSet.Enabled = false;
                _alSetXML = null;

                BtCatalogueInfoCntrl.InfoContainer = Bt.GetInfoContainer();
                ehEcotechDetails.Visible = true;
            }
            catch (Exception ex)
            {
                _globals.SendOptionalTraceMsg("Error in ECTGUI: " + ex.Message);
                _alSetXML = null;
                //set info to null only if it is not live type information
                if (ex.Source != "ECTClassLibToARCHline")
                    BtCatalogueInfoCntrl.InfoContainer = null;
            }
        }

        private void btGenerateAlSet_Click(object sender, EventArgs e)
        {
        }

        // Handler for basic events like database updates
        private void EcoDBEventHandler(object sender, EcoDBEventArgs e)
        {    
            // AppSettingsChanged falls through to the same 3D redraw as GeoDataChanged.
            switch (e.eventType)
            {
                case EcoDBEvent.AppSettingsChanged:
                case EcoDBEvent.GeoDataChanged: // the building assistant changed the building
                    Redraw3DForBA();
                    break;
                case EcoDBEvent.SetRoomBook:
                    // A room book ID that does not parse as an integer ends the handling without
                    // changing the selection.
                    int roomBookId = 0;
                    try
                    {
                        roomBookId = int.Parse(e.eventValue);
                    }
                    catch                    
                    {
                        return;
                    }
                    // Every row is deselected, and only the row whose bound room book has the
                    // given ID becomes current and selected. The cast needs rows bound to
                    // DataRowViews of room book rows.
                    foreach (System.Windows.Forms.DataGridViewRow dgvr in dgvRooms.Rows)
                    {
                        GeometryDB.GeometryDataSet.RoomBooksRow rbr = (dgvr.DataBoundItem as DataRowView).Row as GeometryDB.GeometryDataSet.RoomBooksRow;
                        dgvr.Selected = false;
                        if (rbr.RoomBookID == roomBookId)
                        {
                            dgvRooms.CurrentCell = dgvr.Cells[0];
                            dgvr.Selected = true;
                        }
                    }
                    break;
                // The two view-update events switch rowUpdateActive off and on.
                case EcoDBEvent.DisableInternalViewUpdate:
                    rowUpdateActive = false;
                    break;
                case EcoDBEvent.ShowProjectSettings:
                    cmdProjectSettings_Execute(null, null);
                    break;
                case EcoDBEvent.AutoSave:
                    //automatic save in specified intervals
                    _globals.AutoSaveCounter++;
                    // The counter grows with every AutoSave event. With a step of 5, the fifth
                    // event saves and resets the counter to 0; a step of 0 turns autosaving off.
                    if (_globals.AutoSaveCounter >= _globals.AppSettings.App_AutoSaveStep && _globals.AppSettings.App_AutoSaveStep != 0)
                    {
                        DoAutoSave();
                        _globals.AutoSaveCounter = 0;
                    }
                    break;
                case EcoDBEvent.EnableInternalViewUpdate:
                    rowUpdateActive = true;
                    break;
            }            
        }

        /// <summary>
        /// Both forwarders route events from outside the form, from the building assistant and from
        /// the shared globals, into the one handler.
        /// </summary>
        private void bform_ecoBAEvent(object sender, EcoDBEventArgs e)
        {
            EcoDBEventHandler(sender, e);
        }

        private void _globals_GlobalEvent(object sender, EcoDBEventArgs e)
        {
            EcoDBEventHandler(sender, e); 
        }
        #endregion
    }
}
