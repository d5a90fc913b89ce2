/*
 * Drives the main window of the application from tests: each test opens windows, mostly holding
 * the default building of the building assistant, runs commands and private handlers named by
 * string, and assigns a function that chooses each dialog's result by form. It then checks the
 * data set, grids, status labels and files. Settings, environment variables and temporary files
 * are restored or deleted at the end, because they outlive a single test.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GeometryDB;
using Xunit;

namespace NorriRio.Tests
{
    public class MainWindowTests
    {
        /// <summary>
        /// An outer wall part named "AW 30" with U-value 0.28; mapping tests expect that name in
        /// EnergyParam1 and that value in UValue.
        /// </summary>
        const string WallXml = "<ECTClasslib><ECTConstructions><Item><Name>AW 30</Name><CounstructionType>EXTERNAL_WALL</CounstructionType>" +
            "<Addons><Physics><u>0.28</u></Physics></Addons></Item></ECTConstructions></ECTClasslib>";
        /// <summary>
        /// The window is 1.2 by 1.4 in the XML and added openings come out 1200 by 1400, so the
        /// data set holds millimetres.
        /// </summary>
        const string WindowXml = "<ECTClasslib><ECTWindowDoors><Item><Name>Window 1</Name><WindowDoorType>EXTERNALWINDOW</WindowDoorType>" +
            "<Addons><Physics><u>1.1</u></Physics><Body><Width>1.2</Width><Height>1.4</Height></Body></Addons></Item></ECTWindowDoors></ECTClasslib>";

        static string TempFile(string ext)
        {
            // A GUID in the name keeps the files of different tests and runs apart.
            return Path.Combine(Path.GetTempPath(), "NorriRioTest" + Guid.NewGuid().ToString("N") + ext);
        }

        /// <summary>A window with the building the assistant draws by default (one room, four outer walls).</summary>
        static ecoline WindowWithAssistantBuilding(Ui ui)
        {
            ecoline win = Ui.NewWindow();
            // OK for the assistant and the OIB settings forms, No for any other form, so questions
            // raised on the way are declined.
            ui.Answer = f => f is BuildingAForm || f is OIBSettings ? DialogResult.OK : DialogResult.No;
            Ui.Command(win, "cmdStartBuildingAssistant_Execute");
            return win;
        }

        static GeometryDataSet Data(ecoline win)
        {
            return Ui.Get<GeometryDataSet>(win, "geoData");
        }

        static List<GeometryDataSet.AreasRow> Walls(ecoline win)
        {
            // Type 1 areas are the outer walls; ToList fixes the list, so later type changes do
            // not alter it.
            return Data(win).Areas.Cast<GeometryDataSet.AreasRow>().Where(a => a.AreaTypeID == (int)Area.Types.OuterWall).ToList();
        }

        [Fact]
        public void StartShowsTheSplashAndAsksForActivationItsLoadButtonFreesTheWindow()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = Ui.NewWindow();
                // A window without activation reports demo mode at start.
                Assert.Contains(ui.Seen, s => s.StartsWith(Properties.Resources.Str_DemoMode));
                Splash splash = Application.OpenForms.OfType<Splash>().Single();
                Assert.True(splash.btImport.Enabled && splash.btLoad.Enabled && splash.btExit.Enabled && splash.btBuildingAssistent.Enabled);
                // The toolbar header stays disabled while the splash is open.
                Assert.False(Ui.Get<KryptonHeader>(win, "hdToolBar").Enabled);
                Assert.StartsWith(Properties.Resources.Str_LicensedFor, Ui.Get<ToolStripStatusLabel>(win, "lLicense").Text);

                ui.Answer = f => DialogResult.Cancel;   // the open dialog
                splash.btLoad.PerformClick();
                // DoEvents lets the messages queued by the click run before the checks.
                Application.DoEvents();
                Assert.True(splash.IsDisposed);
                Assert.True(Ui.Get<KryptonHeader>(win, "hdToolBar").Enabled);

                // Exiting writes the window layout to layout.xml in the user data folder.
                Ui.Command(win, "cmdExit_Execute");
                Assert.True(win.IsDisposed);
                Assert.Contains("<KP", File.ReadAllText(Path.Combine(new Globals().UserDataPath, "layout.xml")));
            }
        }

        [Fact]
        public void ImportFromTheCadHostFillsTheGridsAfterTheOibDialog()
        {
            // the CAD host stand-in runs while CADHOST_DRAWING names a drawing export
            Environment.SetEnvironmentVariable("CADHOST_DRAWING", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TwoRooms.xml"));
            try
            {
                using (Ui ui = new Ui())
                {
                    ecoline win = Ui.NewWindow();
                    // OK to the OIB settings, No to every other form.
                    ui.Answer = f => f is OIBSettings ? DialogResult.OK : DialogResult.No;
                    Ui.Command(win, "cmdImportFromARCHline_Execute");

                    Assert.Contains(ui.Seen, s => s.StartsWith("Project settings"));
                    GeometryDataSet data = Data(win);
                    Assert.Equal(new[] { "Wohnen", "Atelier" }, data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Select(r => r.Name).ToArray());
                    DataGridView rooms = Ui.Get<DataGridView>(win, "dgvRooms");
                    Assert.Equal(2, rooms.RowCount);
                    // the areas list follows the selected rooms
                    List<int> selected = rooms.SelectedRows.Cast<DataGridViewRow>().Select(r => (int)((DataRowView)r.DataBoundItem)["RoomBookID"]).ToList();
                    DataGridView areas = Ui.Get<DataGridView>(win, "dgvAreas");
                    Assert.NotEqual(0, areas.RowCount);
                    Assert.All(areas.Rows.Cast<DataGridViewRow>(), r => Assert.Contains((int)((DataRowView)r.DataBoundItem)["RoomBookID"], selected));
                    // "Normal" comes from the OIB dialog's defaults accepted with OK.
                    Assert.Equal("Normal", data.Projects[0].ConstructionType);
                    Assert.Equal(Properties.Resources.Msg_ProjectNotSaved, Ui.Get<ToolStripStatusLabel>(win, "lProjectPath").Text);
                    // Editing the assistant building stays off for an imported project.
                    Assert.False(Ui.Get<KryptonCommand>(win, "cmdEditAssistantBuilding").Enabled);
                    // the project menu offers the buildings; the first one filters the floors
                    var buildings = Ui.Get<KryptonContextMenu>(win, "cmProject").Items.OfType<KryptonContextMenuRadioButton>().ToList();
                    Assert.Equal(data.Buildings.Count, buildings.Count);
                    // The floors binding is filtered to the first building's id.
                    Assert.Equal("BuildingID=" + data.Buildings[0].BuildingID, data.BindingSourceFloors.Filter);

                    // show the selected area in the CAD host
                    areas.Focus();
                    areas.ClearSelection();
                    areas.Rows[0].Selected = true;
                    Application.DoEvents();
                    Ui.Command(win, "cmdShowInARCHline_Execute");
                    // The last request must name the first row's CadID followed by "zoom".
                    Assert.Equal("show " + ((DataRowView)areas.Rows[0].DataBoundItem)["CadID"] + " zoom", CADHost.Host.Requests.Last());
                }
            }
            finally
            {
                // Cleared in finally so that later tests run without this variable.
                Environment.SetEnvironmentVariable("CADHOST_DRAWING", null);
            }
        }

        [Fact]
        public void StartChecksTheUpdateServerWhenSetAndRestoresTheAutoSavedProject()
        {
            string update = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "update.txt");
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                Globals globals = Ui.Get<Globals>(win, "_globals");
                globals.AppSettings.App_AutoSaveStep = 2;
                globals.AutoSaveCounter = 0;
                // The file is deleted first; with a step of 2 and the counter at 0 the first
                // change writes nothing and the second writes the autosave file.
                File.Delete(globals.AutoSaveFileName);
                Ui.Call(win, "SetProjectChanged");
                Assert.False(File.Exists(globals.AutoSaveFileName));
                Ui.Call(win, "SetProjectChanged");
                Assert.True(File.Exists(globals.AutoSaveFileName));

                // update.txt beside the test binaries holds the version offered: 99.0 is expected
                // to raise the update prompt, 0.1 below is not.
                File.WriteAllText(update, "99.0\n");
                ui.Seen.Clear();
                // Yes to every question, both the update prompt and the offer to restore the
                // autosave file.
                ui.Answer = f => DialogResult.Yes;
                ecoline next = Ui.NewWindow(g => g.AppSettings.App_StartUpdateCheckOnStart = true, true);
                Assert.Contains(ui.Seen, s => s.StartsWith(Properties.Resources.Title_Update) && s.Contains("99.0"));
                Assert.Contains(ui.Seen, s => s.Contains(Properties.Resources.Msg_AutoSaveFileFound));
                // The restored project holds the first window's room name.
                Assert.Equal(Data(win).RoomBooks[0].Name, Data(next).RoomBooks[0].Name);
                // The autosave file is gone once it has been restored.
                Assert.False(File.Exists(globals.AutoSaveFileName));
                // the restored project is not saved: it has no file of its own, so saving asks for one
                Assert.True(Ui.Get<bool>(next, "projectChanged"));
                Assert.True(string.IsNullOrEmpty(Ui.Get<string>(next, "projectSaveFileName")));

                File.WriteAllText(update, "0.1\n");
                ui.Seen.Clear();
                Ui.NewWindow(g => g.AppSettings.App_StartUpdateCheckOnStart = true);
                Assert.DoesNotContain(ui.Seen, s => s.StartsWith(Properties.Resources.Title_Update));
            }
            File.Delete(update);
        }

        [Fact]
        public void RoomDraggedOntoAnotherZoneMovesThere()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                // A second zone to drag the room onto.
                int zone = data.AddZone("Unheated");
                DataGridView zones = Ui.Get<DataGridView>(win, "dgvZones");
                // DoEvents lets the zones grid show the new zone's row before it is searched.
                Application.DoEvents();
                int index = zones.Rows.Cast<DataGridViewRow>().Single(r => (int)((DataRowView)r.DataBoundItem)["ZoneID"] == zone).Index;
                System.Drawing.Rectangle rect = zones.GetRowDisplayRectangle(index, false);
                // DragEventArgs carries screen coordinates, so the centre of the target row is
                // converted with PointToScreen.
                System.Drawing.Point p = zones.PointToScreen(new System.Drawing.Point(rect.X + rect.Width / 2, rect.Y + rect.Height / 2));
                GeometryDataSet.RoomBooksRow room = data.RoomBooks[0];
                // The room row itself is the dragged data.
                Ui.Call(win, "dgvZones_DragDrop", zones, new DragEventArgs(new DataObject(room), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move));
                Assert.Equal(zone, room.ZoneID);
            }
        }

        [Fact]
        public void AreaTypeFilterAndTwoDViewFollowTheSelection()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                DataGridView areas = Ui.Get<DataGridView>(win, "dgvAreas");
                int all = areas.RowCount;
                Ui.Call(win, "outerWallsVisible_Click", Ui.Get<ToolStripButton>(win, "btShowOuterWallsOnly"), EventArgs.Empty);
                Assert.Equal(Walls(win).Count, areas.RowCount);
                // With the filter on, every row shown has type 1.
                Assert.All(areas.Rows.Cast<DataGridViewRow>(), r => Assert.Equal(1, (int)((DataRowView)r.DataBoundItem)["AreaTypeID"]));
                Ui.Call(win, "allAreasVisible_Click", Ui.Get<ToolStripButton>(win, "btShowAllAreas"), EventArgs.Empty);
                Assert.Equal(all, areas.RowCount);

                // The 2D page is selected and the view switched; selecting a row then must leave a
                // drawing as the panel's background image.
                Ui.Get<ComponentFactory.Krypton.Navigator.KryptonPage>(win, "pageGraphics2D").Select();
                Ui.Call(win, "viewChange_Click", win, EventArgs.Empty);
                areas.ClearSelection();
                areas.Rows[0].Selected = true;
                Application.DoEvents();
                Assert.NotNull(Ui.Get<Panel>(win, "graphPanel").BackgroundImage);
            }
        }

        [Fact]
        public void EditedOpeningTakesTheDialogsSizes()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                Ui.Set(win, "dragdropType", PrimitiveType.Window);
                ui.Answer = f => DialogResult.OK;
                // The window goes on the longest wall; the later width of 2 m must still fit it,
                // as the warning check expects.
                Ui.Call(win, "AddNewOpenings", WindowXml, new List<DataRow> { Walls(win).OrderByDescending(w => w.Length).First() });
                GeometryDataSet.OpeningsRow opening = data.Openings[data.Openings.Count - 1];

                // warned starts true, so the assertion below fails if the dialog never runs.
                bool warned = true;
                ui.Answer = f =>
                {
                    // the warning shows only for an opening that leaves the area
                    warned = Ui.All(f).First(c => c.Name == "lOpeningDoesntFit").Visible;
                    ((NumericUpDown)Ui.All(f).First(c => c.Name == "nudWidth")).Value = 2.0m;
                    return DialogResult.OK;
                };
                Ui.Call(win, "EditOpening", opening);
                Assert.Contains(ui.Seen, s => s.StartsWith("Edit opening: "));
                Assert.False(warned);
                Assert.Equal(2000, opening.Length, 3);
                // 2000 × 1400 = 2,800,000 mm².
                Assert.Equal(2000 * 1400, opening.BruttoArea, 0);
                Assert.Equal(2000, new Clipper.ClipperPolygon(opening.GeoPropertiesRow.Polygon).ToGraphicsPath().GetBounds().Width, 0);

                // on the percentage page the row keeps the sizes of the opening drawn from the percentage
                ui.Answer = f =>
                {
                    // Page 1 of the navigator is the percentage page.
                    Ui.Get<ComponentFactory.Krypton.Navigator.KryptonNavigator>(f, "dnAddOpening").SelectedIndex = 1;
                    ((NumericUpDown)Ui.All(f).First(c => c.Name == "nudPercentage")).Value = 10m;
                    return DialogResult.OK;
                };
                Ui.Call(win, "EditOpening", opening);
                // 10 % of the wall's brutto area, and Length must equal the width of the drawn
                // polygon.
                Assert.Equal(opening.AreasRow.BruttoArea / 10, opening.BruttoArea, 0);
                Assert.Equal(new Clipper.ClipperPolygon(opening.GeoPropertiesRow.Polygon).ToGraphicsPath().GetBounds().Width, opening.Length, 0);
            }
        }

        [Fact]
        public void WindowMenuHidesAPageAndResetBringsItBack()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = Ui.NewWindow();
                var page = Ui.Get<ComponentFactory.Krypton.Navigator.KryptonPage>(win, "pageSets");
                // The menu item of a page is found by its Tag equal to the page's UniqueName.
                KryptonContextMenuCheckBox item = Ui.Get<KryptonContextMenu>(win, "cmWindow").Items.OfType<KryptonContextMenuCheckBox>().Single(i => i.Tag.Equals(page.UniqueName));
                item.Checked = false;
                // SwitchPage is then called with the cleared item, as a click would.
                Ui.Call(win, "SwitchPage", item, EventArgs.Empty);
                Assert.False(page.Visible);
                Ui.Call(win, "miResetLayoutToDefault_Click", null, EventArgs.Empty);
                Assert.True(page.Visible);
                Assert.True(item.Checked);
            }
        }

        [Fact]
        public void MappingIsRemovedFromTheFocusedAreaAndMarkedAreasAreDeletedForGood()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                KryptonDataGridView areas = Ui.Get<KryptonDataGridView>(win, "dgvAreas");
                GeometryDataSet.AreasRow wall = (GeometryDataSet.AreasRow)((DataRowView)areas.Rows[0].DataBoundItem).Row;
                // Mapped by the UniqueID column for this wall only; -1 takes the place the set
                // test fills with a set type.
                Ui.Call(win, "ApplyMapping", data.Areas.UniqueIDColumn, wall.UniqueID, -1, wall.AreaTypeID, WallXml, true, false);
                Assert.Equal("AW 30", wall.EnergyParam1);

                areas.Focus();
                areas.ClearSelection();
                areas.Rows[0].Selected = true;
                Application.DoEvents();
                // The delete acts on the selected area of the focused grid.
                Ui.Command(win, "cmdDeleteMapping_Execute");
                Assert.Equal("", wall.EnergyParam1);
                // The link to the building part is cleared along with the name.
                Assert.True(wall.GeoPropertiesRow.IsBuildingPartIDNull());
                Assert.DoesNotContain(Ui.Get<DataTable>(win, "ActualMappingsTable").Rows.Cast<DataRow>(), r => (string)r["Name"] == "AW 30");

                int count = data.Areas.Count;
                // Marking the geometry Deleted is what the delete-all command acts on: one area
                // fewer afterwards.
                wall.GeoPropertiesRow.Deleted = true;
                Ui.Command(win, "cmdDeleteAllAsDeletedMarked_Execute");
                Assert.Equal(count - 1, data.Areas.Count);
            }
        }

        [Fact]
        public void NewWindowPartOfTheEditorIsStoredInTheProjectAndTheCatalogueFolder()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                ui.Answer = f =>
                {
                    // Each field is filled by its control name.
                    foreach (string[] field in new[] { new[] { "tbName", "Window A" }, new[] { "tbWidth", "1.2" }, new[] { "tbHeight", "1.4" }, new[] { "tbU", "1.1" }, new[] { "tbG", "0.6" } })
                        Ui.All(f).First(c => c.Name == field[0]).Text = field[1];
                    return DialogResult.OK;
                };
                Ui.Command(win, "btECONewWindow_Click");
                GeometryDataSet.BuildingPartsRow part = Data(win).BuildingParts.Cast<GeometryDataSet.BuildingPartsRow>().Single();
                Assert.Equal("Window A", part.Name);
                Assert.Equal(PrimitiveType.Window, Ui.Get<Globals>(win, "_globals").GetDragDropTypeFromXML(part.XML));
                // The part is also written as "<name>.xml" into the building part folder.
                Assert.True(File.Exists(Path.Combine(Ui.Get<string>(win, "_ecoBuildingspartPath"), "Window A.xml")));
                Assert.True(Ui.Get<bool>(win, "projectChanged"));
            }
        }

        [Fact]
        public void ActivationIsRefusedByTheLicenceServer()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = Ui.NewWindow();
                string licence = Ui.Get<ToolStripStatusLabel>(win, "lLicense").Text;
                ui.Answer = f =>
                {
                    // Every text box gets the same key.
                    foreach (TextBox key in Ui.All(f).OfType<TextBox>())
                        key.Text = "1234-5678";
                    return DialogResult.OK;
                };
                ui.Seen.Clear();
                Ui.Command(win, "cmdActivation_Execute");
                // At least two forms or messages are seen along the way.
                Assert.True(ui.Seen.Count >= 2);
                Assert.False(Ui.Get<Globals>(win, "_globals").isActivated);
                // The licence label keeps its text.
                Assert.Equal(licence, Ui.Get<ToolStripStatusLabel>(win, "lLicense").Text);
            }
        }

        [Fact]
        public void PartDroppedOnTwoRowsOfTheMappingListMapsTheAreasOfBoth()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                DataGridView mappings = Ui.Get<DataGridView>(win, "dgvMappings");
                mappings.ClearSelection();
                foreach (DataGridViewRow row in mappings.Rows)
                    row.Selected = new[] { 1, 3 }.Contains((int)((DataRowView)row.DataBoundItem)["Type"]);
                Assert.Equal(2, mappings.SelectedRows.Count);
                Ui.Set(win, "dragdropType", PrimitiveType.Wall_Ext);
                Ui.Call(win, "dgvMappings_DragDrop", mappings, new DragEventArgs(new DataObject(WallXml), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
                // Every area of both selected types received the part.
                Assert.All(Data(win).Areas.Cast<GeometryDataSet.AreasRow>().Where(a => a.AreaTypeID == (int)Area.Types.OuterWall || a.AreaTypeID == (int)Area.Types.Floor), a => Assert.Equal("AW 30", a.EnergyParam1));

                // dropped beside the rows: nothing is mapped and later edits still count as changes
                mappings.ClearSelection();
                // SetProjectSaved clears the changed flag first, so the true below comes from the
                // rename after the empty drop.
                Ui.Call(win, "SetProjectSaved");
                Ui.Call(win, "dgvMappings_DragDrop", mappings, new DragEventArgs(new DataObject(WallXml), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy));
                Data(win).Areas[0].Name += "1";
                Assert.True(Ui.Get<bool>(win, "projectChanged"));
            }
        }

        [Fact]
        public void BuildingAssistantMakesANewProjectShownInTheGridsWithDefaultUValues()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                Assert.Equal(1, data.RoomBooks.Count);
                Assert.True(Ui.Get<KryptonCommand>(win, "cmdEditAssistantBuilding").Enabled);
                Assert.Equal(1, Ui.Get<DataGridView>(win, "dgvRooms").RowCount);
                // the OIB dialog was answered with its defaults: outer walls get the default U-value of outer walls
                GeometryDataSet.ProjectsRow project = data.Projects[0];
                // The OIB defaults accepted in the dialog: year 2000, single-family house, normal
                // construction, Vienna, no subsidy.
                Assert.Equal(new[] { "2000", "Einfamilienhaus", "Normal", "Wien", "Keine" },
                    new[] { project.BuildingYear, project.BuildingType, project.ConstructionType, project.Province, project.Provision });
                // The same defaults are passed to the component calculator to get the expected
                // U-value.
                XML_Schemas.BauteildatenEingabe input = new XML_Schemas.BauteildatenEingabe();
                input.Defaultwertparameter = new XML_Schemas.BauteildatenEingabeDefaultwertparameter
                {
                    Baujahr = 2000, Bauweise = XML_Schemas.TBauteilDatenBauweise.ECT_BAUWEISE_NORMAL, Gebaeudeart = XML_Schemas.TBauteilDatenGebaeudeart.Einfamilienhaus,
                    Bundesland = XML_Schemas.TBundesland.Wien, Foerderung = XML_Schemas.TBauteilDatenFoerderung.Keine_Foerderung
                };
                // The outer wall entry of the calculation gives the value expected on every outer
                // wall, printed with the invariant culture.
                object outerWall = new EPBDBauteildaten.EPBDBauteildatenC().rechnen(input).Bauteile.Single(b => b.FlaechenTyp == XML_Schemas.TFlaechenTyp.Aussenwand).Item;
                Assert.All(Walls(win), w => Assert.Equal(((XML_Schemas.TBauteilDaten)outerWall).UWert.ToString(System.Globalization.CultureInfo.InvariantCulture), w.UValue));
                Assert.Equal(Walls(win).Count, Ui.Get<DataGridView>(win, "dgvAreas").Rows.Cast<DataGridViewRow>()
                    .Count(r => ((GeometryDataSet.AreasRow)((DataRowView)r.DataBoundItem).Row).AreaTypeID == (int)Area.Types.OuterWall));
                Assert.True(Ui.Get<bool>(win, "projectChanged"));

                // editing the building again, then cancelling the assistant, brings the project back
                int areas = data.Areas.Count;
                ui.Answer = f => f is BuildingAForm ? DialogResult.Cancel : DialogResult.No;
                Ui.Command(win, "cmdEditAssistantBuilding_Execute");
                Assert.Contains(ui.Seen, s => s.StartsWith("Building assistant"));
                // Cancel brings the project back as a new data set object with the same number of
                // areas.
                Assert.NotSame(data, Data(win));
                Assert.Equal(areas, Data(win).Areas.Count);
                Assert.Equal(Properties.Resources.Msg_ProjectNotSaved, Ui.Get<ToolStripStatusLabel>(win, "lProjectPath").Text);
            }
        }

        [Fact]
        public void CopiedAssistantRoomWithARoofArrivesWithTheSharedWallAsAnInnerWallOfBothRooms()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = Ui.NewWindow();
                ui.Answer = f =>
                {
                    if (!(f is BuildingAForm))
                        return f is OIBSettings ? DialogResult.OK : DialogResult.No;
                    // In the assistant form: copy the room, give the zone a roof, then OK.
                    Ui.Get<KryptonCommand>(f, "cmdCopyRoom").PerformExecute();
                    Ui.Get<KryptonCheckBox>(f, "cbZoneHasRoof").Checked = true;
                    return DialogResult.OK;
                };
                Ui.Command(win, "cmdStartBuildingAssistant_Execute");

                GeometryDataSet data = Data(win);
                Assert.Equal(2, Ui.Get<DataGridView>(win, "dgvRooms").RowCount);
                List<GeometryDataSet.AreasRow> inner = data.Areas.Cast<GeometryDataSet.AreasRow>().Where(a => a.AreaTypeID == (int)Area.Types.InnerWall).ToList();
                // The sorted room ids equal the sorted rooms of the inner walls, so with two rooms
                // each room has one inner wall.
                Assert.Equal(data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Select(r => r.RoomBookID).OrderBy(i => i), inner.Select(a => a.RoomBookID).OrderBy(i => i));
                Assert.All(inner, a => Assert.NotEqual(a.RoomBookID, a.NeighborRoomID));
            }
        }

        [Fact]
        public void SavedProjectIsGzipOfTheDataSetAndReopensWithItsRooms()
        {
            string file = TempFile(".ecp");
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                string room = Data(win).RoomBooks[0].Name;
                // Saving returns true and clears the changed flag.
                Assert.True((bool)Ui.Call(win, "SaveEcolineProject", file));
                Assert.False(Ui.Get<bool>(win, "projectChanged"));
                // The file is gzip over XML with schema, readable into a plain DataSet that
                // includes the mapping table.
                using (GZipStream zip = new GZipStream(File.OpenRead(file), CompressionMode.Decompress))
                {
                    DataSet plain = new DataSet();
                    plain.ReadXml(zip, XmlReadMode.ReadSchema);
                    Assert.NotNull(plain.Tables["ActualMappings"]);
                }

                ecoline other = Ui.NewWindow();
                Ui.Call(other, "OpenEcolineProject", file);
                DataGridView rooms = Ui.Get<DataGridView>(other, "dgvRooms");
                // The first cell of the rooms grid holds the room name.
                Assert.Equal(room, rooms.Rows[0].Cells[0].Value);
                Assert.Equal(file, Ui.Get<ToolStripStatusLabel>(other, "lProjectPath").Text);
                // The reopened project still allows editing the assistant building.
                Assert.True(Ui.Get<KryptonCommand>(other, "cmdEditAssistantBuilding").Enabled);
            }
            File.Delete(file);
        }

        [Fact]
        public void ChangedProjectAsksBeforeItIsReplacedAndCancelKeepsIt()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                ui.Answer = f => DialogResult.Cancel;
                // Cancel at the save question returns false, so the caller must not replace the
                // project.
                Assert.False((bool)Ui.Call(win, "AskForSave"));
                Assert.Contains(ui.Seen, s => s.StartsWith(Properties.Resources.Title_SaveQuestion));
                // "Yes", then cancelling the file dialog, keeps the project: nothing was saved
                ui.Answer = f => f.GetType().Name.Contains("MessageBox") ? DialogResult.Yes : DialogResult.Cancel;
                Assert.False((bool)Ui.Call(win, "AskForSave"));
            }
        }

        [Fact]
        public void WallPartDroppedOnASetIsMappedOntoAllWallsOfTheSetAndTheSavedMappingsApplyToAnotherProject()
        {
            string mappings = TempFile(".xml");
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                GeometryDataSet.AreasRow wall = Walls(win)[0];
                GeometryDataSet.SetsRow set = data.Sets.Cast<GeometryDataSet.SetsRow>().Single(s => s.SetID == wall.SetID);
                List<GeometryDataSet.AreasRow> inSet = Walls(win).Where(w => w.SetID == set.SetID).ToList();

                // Mapping by set: the name column, the set's name and type; it reaches every wall
                // in that set.
                Ui.Call(win, "ApplyMapping", data.Sets.NameColumn, set.Name, set.SetType, (int)PrimitiveType.Wall_Ext, WallXml, true, false);

                Assert.All(inSet, w => Assert.Equal("AW 30", w.EnergyParam1));
                Assert.All(inSet, w => Assert.Equal("0.28", w.UValue));
                Assert.All(inSet, w => Assert.Equal("AW 30", w.GeoPropertiesRow.BuildingPartsRow.Name));
                // One building part row, shared by all walls of the set.
                Assert.Equal(1, data.BuildingParts.Count);
                DataTable actual = Ui.Get<DataTable>(win, "ActualMappingsTable");
                Assert.Contains(actual.Rows.Cast<DataRow>(), r => (int)r["Type"] == 1 && (string)r["Name"] == "AW 30");

                Ui.Call(win, "SaveMappings", mappings);

                // A second window builds its own default building, so its ids need not match the
                // first.
                ecoline other = WindowWithAssistantBuilding(ui);
                Ui.Call(other, "LoadMappings", mappings);
                // The set in the other project is matched by name and type, not by id.
                Assert.All(Walls(other).Where(w => w.SetID == Data(other).Sets.Cast<GeometryDataSet.SetsRow>().Single(s => s.Name == set.Name && s.SetType == set.SetType).SetID),
                    w => Assert.Equal("AW 30", w.EnergyParam1));
            }
            File.Delete(mappings);
        }

        [Fact]
        public void OpeningAddedByTheDialogLiesOnTheWallWithItsPartSetAndPreviewAndLeavesNoLooseGeometry()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                GeometryDataSet.AreasRow wall = Walls(win).OrderByDescending(w => w.Length).First();
                Ui.Set(win, "dragdropType", PrimitiveType.Window);
                int openings = data.Openings.Count;

                ui.Answer = f => DialogResult.OK;
                // adding openings is behind the licence feature ADD_WALLS: call what the drop runs behind the check
                Ui.Call(win, "AddNewOpenings", WindowXml, new List<DataRow> { wall });

                // The new opening is the last row of Openings.
                GeometryDataSet.OpeningsRow opening = data.Openings[data.Openings.Count - 1];
                Assert.Equal(openings + 1, data.Openings.Count);
                Assert.Equal(wall.AreaID, opening.AreaID);
                Assert.Equal((int)Area.Types.Window, opening.AreaTypeID);
                Assert.Equal("Window 1", opening.EnergyParam1);
                Assert.Equal(1200, opening.Length, 3);
                Assert.Equal(1400, opening.Height, 3);
                Assert.False(string.IsNullOrEmpty(opening.GeoPropertiesRow.Image2D));
                Assert.Equal("Window 1", data.Sets.Cast<GeometryDataSet.SetsRow>().Single(s => s.SetID == opening.SetID).Name);
                // Every geometry row is used by an area, an opening or a room; none is left loose.
                Assert.All(data.GeoProperties.Cast<GeometryDataSet.GeoPropertiesRow>(),
                    g => Assert.True(g.GetAreasRows().Length + g.GetOpeningsRows().Length + g.GetRoomBooksRows().Length > 0));

                // cancelled at the second wall: the first wall's openings are dropped with their geometry
                int geoRows = data.GeoProperties.Count, dialogs = 0;
                // dialogs counts the dialogs shown: OK for the first wall, Cancel for the second.
                ui.Answer = f => ++dialogs == 1 ? DialogResult.OK : DialogResult.Cancel;
                Ui.Call(win, "AddNewOpenings", WindowXml, Walls(win).Take(2).Cast<DataRow>().ToList());
                Assert.Equal(2, dialogs);
                // The geometry count is back where it was: the first wall's new openings left with
                // their geometry rows.
                Assert.Equal(geoRows, data.GeoProperties.Count);
            }
        }

        [Fact]
        public void AreaIsMarkedDeletedRestoredAndFinallyDeleted()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                KryptonDataGridView dgvAreas = Ui.Get<KryptonDataGridView>(win, "dgvAreas");
                dgvAreas.ClearSelection();
                dgvAreas.Rows[0].Selected = true;
                GeometryDataSet.AreasRow area = (GeometryDataSet.AreasRow)((DataRowView)dgvAreas.Rows[0].DataBoundItem).Row;
                int count = data.Areas.Count;

                // The flags are (delete, final): true, false marks the area deleted, false, false
                // restores it.
                Ui.Call(win, "ElementDelResOperations", dgvAreas, true, false);
                Assert.True(area.GeoPropertiesRow.Deleted);
                Ui.Call(win, "ElementDelResOperations", dgvAreas, false, false);
                Assert.False(area.GeoPropertiesRow.Deleted);

                ui.Answer = f => DialogResult.No;
                // A final delete asks first: No keeps the area, Yes removes it.
                Ui.Call(win, "ElementDelResOperations", dgvAreas, true, true);
                Assert.Equal(count, data.Areas.Count);
                ui.Answer = f => DialogResult.Yes;
                Ui.Call(win, "ElementDelResOperations", dgvAreas, true, true);
                Assert.Equal(count - 1, data.Areas.Count);
            }
        }

        [Fact]
        public void AreasAreRenamedByTheNamingConvention()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                Globals globals = Ui.Get<Globals>(win, "_globals");
                globals.AppSettings.App_AreaNameTag = "15";       // room, type
                globals.AppSettings.App_AreaNameDivider = "-";
                globals.AppSettings.App_AreaNameOW = "AW";
                Ui.Call(win, "UpdateAreaNames", false);
                string room = Data(win).RoomBooks[0].Name;
                // Names become room name, divider and the outer wall short name, "<room>-AW".
                Assert.All(Walls(win), w => Assert.Equal(room + "-AW", w.Name));
                // Reload drops the settings changed above, which were never saved.
                globals.AppSettings.Reload();
            }
        }

        [Fact]
        public void AreasRenamedByNewSettingsMakeTheSavedProjectChanged()
        {
            string file = TempFile(".ecp");
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                Globals globals = Ui.Get<Globals>(win, "_globals");
                string tag = globals.AppSettings.App_AreaNameTag;
                try
                {
                    // Saving first makes projectChanged start as false.
                    Ui.Call(win, "SaveEcolineProject", file);
                    ui.Answer = f => DialogResult.OK;
                    Ui.Command(win, "cmdAppSettings_Execute");
                    Assert.False(Ui.Get<bool>(win, "projectChanged"));     // the same names
                    // Swapping between "15" and "51" makes the tag differ from the current one.
                    globals.AppSettings.App_AreaNameTag = tag == "15" ? "51" : "15";
                    Ui.Command(win, "cmdAppSettings_Execute");
                    Assert.True(Ui.Get<bool>(win, "projectChanged"));
                    // A changed project shows "*" at the end of the window title.
                    Assert.EndsWith("*", win.Text);
                }
                finally
                {
                    // The tag is restored and saved, since settings outlive the test.
                    globals.AppSettings.App_AreaNameTag = tag;
                    globals.AppSettings.Save();
                }
            }
            File.Delete(file);
        }

        [Fact]
        public void TinyAreasAreMarkedAndEmptyAreasDeletedAfterAnImport()
        {
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(win);
                List<GeometryDataSet.AreasRow> walls = Walls(win);
                walls[0].BruttoArea = 0.05e6;     // 0.05 m², below the setting of 0.1 m²
                walls[1].BruttoArea = 0.001;      // nothing
                // The tiny wall is only marked, the near-empty one removed, and walls[2] is
                // untouched.
                Ui.Call(win, "DeleteAreasSmallerThan");
                Assert.True(walls[0].GeoPropertiesRow.Deleted);
                Assert.Equal(DataRowState.Detached, walls[1].RowState);
                Assert.False(walls[2].GeoPropertiesRow.Deleted);
            }
        }

        [Fact]
        public void ExportAndPdfShowTheLicenceMessageAndWriteTheirFilesBehindTheCheck()
        {
            string export = TempFile(".xml"), pdf = TempFile(".pdf");
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                ui.Seen.Clear();
                Ui.Command(win, "cmdExportToEcotech_Execute");
                Ui.Command(win, "cmdPrintAreaListPDF_Execute");
                // Without activation each of the two commands shows one demo-format or
                // not-activated message.
                Assert.Equal(2, ui.Seen.Count(s => s.Contains(Properties.Resources.Msg_DemoFileFormat) || s.Contains(Properties.Resources.Msg_NotActivated)));

                // behind the check: what the commands run
                GeometryDataSet data = Data(win);
                Globals globals = Ui.Get<Globals>(win, "_globals");
                // Preview images of 320 × 200 are made first; each outer wall then has an Image2D.
                Ui.Call(win, "Generate2DPreviewImages", 320, 200, false);
                Assert.All(Walls(win), w => Assert.False(string.IsNullOrEmpty(w.GeoPropertiesRow.Image2D)));
                new EcotechWriter.EcotechWriter(export, globals).WriteProject(data);
                Assert.True(new FileInfo(export).Length > 0);
                // The PDF writer takes the application's startup folder as its base folder.
                new PDFWriter(Application.StartupPath, pdf, globals).Write(data, true);
                Assert.True(new FileInfo(pdf).Length > 0);
            }
            File.Delete(export);
            File.Delete(pdf);
        }

        [Fact]
        public void ReopenedProjectWithAnEmptyMappingListShowsItsOwnMappings()
        {
            string file = TempFile(".ecp");
            using (Ui ui = new Ui())
            {
                ecoline win = WindowWithAssistantBuilding(ui);
                // The mapping list is emptied before saving, so the file holds an empty list.
                Ui.Get<DataTable>(win, "ActualMappingsTable").Rows.Clear();
                Ui.Call(win, "SaveEcolineProject", file);

                ecoline other = WindowWithAssistantBuilding(ui);
                GeometryDataSet data = Data(other);
                // The other window maps "AW 30" before opening, so the open must replace it.
                Ui.Call(other, "ApplyMapping", data.Areas.UniqueIDColumn, Walls(other)[0].UniqueID, -1, (int)PrimitiveType.Wall_Ext, WallXml, true, false);
                Ui.Call(other, "OpenEcolineProject", file);
                DataTable actual = Ui.Get<DataTable>(other, "ActualMappingsTable");
                Assert.DoesNotContain(actual.Rows.Cast<DataRow>(), r => (string)r["Name"] == "AW 30");
                // Opening takes the file's list: the old mapping is gone and a type 1 row shows
                // Str_NoMapping.
                Assert.Contains(actual.Rows.Cast<DataRow>(), r => (int)r["Type"] == 1 && (string)r["Name"] == Properties.Resources.Str_NoMapping);
            }
            File.Delete(file);
        }
    }
}
