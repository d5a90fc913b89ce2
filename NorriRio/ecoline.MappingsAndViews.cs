/*
 * Handles the main window's building-part mappings, grid selection, project-changed state and 2D
 * and 3D previews. A dropped part goes through ApplyMapping. ApplyMapping gets the target rows
 * from GetMappingRows and writes the part into each through AddEnergyParam. When asked, it also
 * records the drop in MappingsTable, so SaveMappings can write it out and LoadMappings can replay
 * it on another project. After UpdateActualMappingsTable, ActualMappingsTable lists each area-type
 * and part-name pair used by an area or opening; its key cache _alreadyAddedMappings must be set
 * to null whenever that table is edited outside AddActualMapping. Selecting zones or floors
 * filters the rooms, and selecting rooms, sets or mappings filters areas and openings and redraws
 * the views. Once EnableGeoDataEvents has hooked the current data set, edits to zones, rooms,
 * areas and openings mark the project as changed through geoData_ColumnChanged.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using System.Windows.Media.Media3D;
using ComponentFactory.Krypton.Toolkit;
using GeometryDB;
using NorriRio.Properties;

namespace NorriRio
{
    /// <summary>
    /// Main window: mappings, selection, views, project state and the handlers the designer wires
    /// </summary>
    public partial class ecoline : KryptonForm
    {
        // modifier (KeyState mask) that turns the drop of a window or door into new openings: Ctrl
        private int _addKey = 8;
        // size of the stored preview images of the openings
        private int _prevWidth = 320;
        /// <summary>
        /// Generate2DPreviewImages overwrites both sizes, and EditOpening reuses them, so a redrawn
        /// opening picture has the same size as the others.
        /// </summary>
        private int _prevHeight = 200;
        /// <summary>
        /// The data set whose tables already carry the geoData_ColumnChanged handler.
        /// EnableGeoDataEvents compares it with geoData so that each data set instance gets the
        /// handler only once.
        /// </summary>
        private GeometryDataSet _eventsDataSet;

        protected override void OnShown(EventArgs e)
        {
            // The base call raises the Shown event first; the splash is brought forward afterwards
            // so the newly shown main window does not stay on top of it.
            base.OnShown(e);
            // the splash stays in front of the main window until one of its buttons is used
            foreach (Form form in Application.OpenForms)
                if (form is Splash)
                    form.BringToFront();
        }

        #region Mappings
        /// <summary>
        /// Builds an empty table whose column layout is the one SaveMappings writes and
        /// LoadMappings reads back. ApplyMapping adds rows by position in exactly this order
        /// (Table, Column, Value, MapType, TargetType, XML), so any change to these columns must be
        /// made there too.
        /// </summary>
        private DataTable PrepareMappingsTable()
        {
            // every drop of a building part, so that it can be saved and applied to another project
            DataTable table = new DataTable(MappingsTableName);
            table.Columns.Add("Table", typeof(string));
            table.Columns.Add("Column", typeof(string));
            // Holds the drop target's key value as text, formatted with _globals.NumberFormat;
            // LoadMappings converts it back to the target column's type with the same format.
            table.Columns.Add("Value", typeof(string));
            table.Columns.Add("MapType", typeof(int));
            table.Columns.Add("TargetType", typeof(int));
            table.Columns.Add("XML", typeof(string));
            return table;
        }

        /// <summary>
        /// The pair of Type and Name, joined as Type|Name, is the key that
        /// UpdateActualMappingsTable and AddActualMapping compare; dgvMappings_SelectionChanged
        /// turns the same two columns into a row filter.
        /// </summary>
        private DataTable PrepareActualMappingsTable()
        {
            // the building parts in use, one row per area type and part name
            DataTable table = new DataTable(ActualMappingsTableName);
            table.Columns.Add("Type", typeof(int));
            table.Columns.Add("Name", typeof(string));
            return table;
        }

        /// <summary>
        /// Returns the part name stored in EnergyParam1, or the Str_NoMapping text when that is
        /// null, DBNull or empty. All unassigned areas and openings of one type therefore fall
        /// under a single mapping row. Example: a wall whose EnergyParam1 is DBNull gives null from
        /// the 'as string' cast and so returns Str_NoMapping.
        /// </summary>
        private string MappingName(DataRow row)
        {
            string name = row["EnergyParam1"] as string;
            return String.IsNullOrEmpty(name) ? Properties.Resources.Str_NoMapping : name;
        }

        /// <summary>
        /// Brings ActualMappingsTable in line with the current areas and openings. Rows whose key
        /// no longer occurs are removed, then each used pair missing from the table is appended.
        /// Existing rows stay in place rather than the whole table being cleared and refilled. When
        /// geoData is null, no row is in use, so every row is removed.
        /// </summary>
        private void UpdateActualMappingsTable()
        {
            // rows of mappings still in use stay (the mapping grid's drops hold them)
            List<DataRow> used = new List<DataRow>();
            if (geoData != null)
            {
                foreach (GeometryDataSet.AreasRow row in geoData.Areas)
                    used.Add(row);
                foreach (GeometryDataSet.OpeningsRow row in geoData.Openings)
                    used.Add(row);
            }
            // Each key is AreaTypeID and mapping name joined with '|'. For example, type 2 with
            // part 'Brick' gives '2|Brick'. The table side builds the same text from its Type and
            // Name columns, so both sides compare equal.
            List<string> keys = used.ConvertAll(row => row["AreaTypeID"] + "|" + MappingName(row));
            // Walks backwards so RemoveAt does not shift rows that have not been checked yet.
            for (int i = ActualMappingsTable.Rows.Count - 1; i >= 0; i--)
                if (!keys.Contains(ActualMappingsTable.Rows[i]["Type"] + "|" + ActualMappingsTable.Rows[i]["Name"]))
                    ActualMappingsTable.Rows.RemoveAt(i);
            // The cache may still hold keys of the rows just removed. Clearing it makes
            // AddActualMapping rebuild it from the table as it is now, instead of trusting a stale
            // list.
            _alreadyAddedMappings = null;
            // Many areas share one pair; AddActualMapping's key check makes each pair produce a
            // single row.
            foreach (DataRow row in used)
                AddActualMapping((int)row["AreaTypeID"], MappingName(row));
            // The binding is set only when it differs, so repeated calls do not rebind the source
            // and reset the grid.
            if (ActualMappingSource.DataSource != ActualMappingsTable)
                ActualMappingSource.DataSource = ActualMappingsTable;
        }

        /// <summary>
        /// Appends the pair unless its key is already listed. On the first call after
        /// _alreadyAddedMappings was set to null, the key list is built from the table's rows;
        /// after that it is kept current here. Code that edits ActualMappingsTable directly must
        /// therefore null the cache.
        /// </summary>
        private void AddActualMapping(int type, string name)
        {
            if (_alreadyAddedMappings == null)
            {
                _alreadyAddedMappings = new List<string>();
                foreach (DataRow row in ActualMappingsTable.Rows)
                    _alreadyAddedMappings.Add(row["Type"] + "|" + row["Name"]);
            }
            string key = type + "|" + name;
            if (_alreadyAddedMappings.Contains(key))
                return;
            _alreadyAddedMappings.Add(key);
            ActualMappingsTable.Rows.Add(type, name);
        }

        /// <summary>
        /// Adds the pair of one opening without the full rescan done by UpdateActualMappingsTable.
        /// The cache is cleared first so the key list reflects the table as it is now.
        /// </summary>
        private void UpdateSingleActualMapping(GeometryDataSet.OpeningsRow opening)
        {
            _alreadyAddedMappings = null;
            AddActualMapping(opening.AreaTypeID, MappingName(opening));
        }

        /// <summary>
        /// Removes the mapping row for a type and name once no area or opening of that type still
        /// uses the name, then makes sure the type has a Str_NoMapping row. An empty or null name
        /// returns at once, and any remaining user of the pair also ends the method with nothing
        /// changed.
        /// </summary>
        private void DeleteSingleActualMapping(int areaTypeID, string name)
        {
            if (String.IsNullOrEmpty(name))
                return;
            foreach (GeometryDataSet.AreasRow row in geoData.Areas)
                if (row.AreaTypeID == areaTypeID && MappingName(row) == name)
                    return;
            foreach (GeometryDataSet.OpeningsRow row in geoData.Openings)
                if (row.AreaTypeID == areaTypeID && MappingName(row) == name)
                    return;
            // Backwards again, so removing a row does not skip the next one.
            for (int i = ActualMappingsTable.Rows.Count - 1; i >= 0; i--)
            {
                DataRow row = ActualMappingsTable.Rows[i];
                if ((int)row["Type"] == areaTypeID && (string)row["Name"] == name)
                    ActualMappingsTable.Rows.RemoveAt(i);
            }
            // Rows were removed directly, so the cache is rebuilt before the no-mapping row is
            // added; that add is skipped if the type already has such a row.
            _alreadyAddedMappings = null;
            AddActualMapping(areaTypeID, Properties.Resources.Str_NoMapping);
        }

        /// <summary>
        /// Gives the building part (its XML) to every row the drop target stands for, or adds openings
        /// of a window or door part to the walls it stands for.
        /// </summary>
        private void ApplyMapping(DataColumn mapColumn, object mapValue, int mapType, int targetType, string xml, bool storeMapping = false, bool addOpenings = false)
        {
            // the drop ends the drag: the rows lose the colours dgv_DragOver gave them
            foreach (DataGridView dgv in new DataGridView[] { dgvZones, dgvFloors, dgvRooms, dgvSets, dgvMappings })
                foreach (DataGridViewRow row in dgv.Rows)
                    row.DefaultCellStyle.BackColor = Color.Empty;
            // In the opening path, targetType and storeMapping are not used and the XML is not
            // written into any row. The rows found as outer walls, inner walls and roof planes get
            // new openings of the dropped part instead.
            if (addOpenings)
            {
                List<DataRow> walls = new List<DataRow>();
                // GetMappingRows is asked once per wall type. The type check drops rows of other
                // types, and Contains drops a wall that a second query returns again.
                foreach (int wallType in new int[] { (int)Area.Types.OuterWall, (int)Area.Types.InnerWall, (int)Area.Types.Roofplane })
                    foreach (DataRow row in GetMappingRows(mapColumn, mapValue, mapType, wallType))
                        if (row is GeometryDataSet.AreasRow && ((GeometryDataSet.AreasRow)row).AreaTypeID == wallType && !walls.Contains(row))
                            walls.Add(row);
                // Nothing is added when no wall matched or the ADD_WALLS feature is off. In either
                // case the method returns without recording the drop in MappingsTable.
                if (walls.Count > 0 && _globals.IsFeatureEnabled(ecolineFeatures.ADD_WALLS))
                {
                    AddNewOpenings(xml, walls);
                    SetProjectChanged();
                }
                return;
            }

            List<DataRow> rows = GetMappingRows(mapColumn, mapValue, mapType, targetType);
            // A drop that hits no row is neither applied nor stored, so a replayed mapping that
            // matches nothing in this project leaves MappingsTable unchanged.
            if (rows.Count == 0)
                return;
            // Only drops that reached at least one row are recorded. The value is converted to
            // text with _globals.NumberFormat so LoadMappings can convert it back.
            if (storeMapping)
                MappingsTable.Rows.Add(mapColumn.Table.TableName, mapColumn.ColumnName, Convert.ToString(mapValue, _globals.NumberFormat), mapType, targetType, xml);

            // updateMappings is false so the actual-mappings table is rebuilt once after the loop
            // rather than once per row.
            foreach (DataRow row in rows)
                AddEnergyParam(row, xml, false);

            UpdateActualMappingsTable();
            // Highlighting is rerun as for a full rebind, because the EnergyParam values changed
            // while the grids stayed bound.
            HighlightEnergyVals(dgvAreas, new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
            HighlightEnergyVals(dgvOpenings, new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
            dgvAreas.Invalidate();
            dgvOpenings.Invalidate();
            SetProjectChanged();
            // Redraws without zooming, so the camera keeps its position.
            Draw3D(false);
        }

        /// <summary>
        /// Collects the rows of the given rooms that a part for targetType applies to. Every item
        /// of rooms must be a RoomBooksRow, since the foreach casts each one. Opening and door
        /// targets take openings whose AreaTypeID equals the target. Other targets take areas,
        /// where some type pairs also match: walls for an aperture target, roofs for a wall target,
        /// and attic and floor for each other. Example: a WALL target returns a room's WALL and
        /// ROOF areas. A room listed twice adds its rows twice.
        /// </summary>
        private IEnumerable<DataRow> GetRoomMappingRows(ArrayList rooms, int targetType)
        {
            List<DataRow> result = new List<DataRow>();
            foreach (GeometryDataSet.RoomBooksRow room in rooms)
            {
                if (targetType == (int)PrimitiveType.OPENING || targetType == (int)PrimitiveType.DOOR)
                {
                    foreach (GeometryDataSet.OpeningsRow openRow in geoData.Openings)
                        if (openRow.RoomBookID == room.RoomBookID && openRow.AreaTypeID == targetType)
                            result.Add(openRow);
                }
                else
                {
                    foreach (GeometryDataSet.AreasRow areaRow in geoData.Areas)
                        if (areaRow.RoomBookID == room.RoomBookID &&
                            ((areaRow.AreaTypeID == targetType) ||
                            (areaRow.AreaTypeID == (int)PrimitiveType.WALL && targetType == (int)PrimitiveType.APERTURE) ||
                            (areaRow.AreaTypeID == (int)PrimitiveType.ROOF && targetType == (int)PrimitiveType.WALL) ||
                            (areaRow.AreaTypeID == (int)PrimitiveType.ATTIC && targetType == (int)PrimitiveType.FLOOR) ||
                            (areaRow.AreaTypeID == (int)PrimitiveType.FLOOR && targetType == (int)PrimitiveType.ATTIC)))
                            result.Add(areaRow);
                }
            }
            return result;
        }

        /// <summary>
        /// Assigns the building part to an area or opening: name, XML, U-value and the part's row
        /// </summary>
        private void AddEnergyParam(DataRow row, string xml, bool updateMappings)
        {
            // The part is saved to the building-part table first, so its row ID can be linked to
            // the geometry row below.
            GeometryDataSet.BuildingPartsRow part = SaveBuildingPartToDB(xml, true);
            row["EnergyParam1"] = _globals.GetNameFromEcotechDragEventString(xml);
            row["EnergyParam2"] = xml;
            row["UValue"] = _globals.GetUValueFromEnergyParam(xml);
            // The geometry row is found by primary key. If there is none, or saving gave no part
            // row, the name, XML and U-value are still written but no part link is set.
            DataRow geo = geoData.GeoProperties.Rows.Find(row["GeoPropertyID"]);
            if (geo != null && part != null)
                geo["BuildingPartID"] = part.BuildingPartID;
            if (updateMappings)
                UpdateActualMappingsTable();
        }

        /// <summary>
        /// Asks for a file in the default project folder and writes MappingsTable to it; Cancel
        /// writes nothing.
        /// </summary>
        private void cmdSaveMappings_Ececute(object sender, EventArgs e)
        {
            SaveFileDialog dia = new SaveFileDialog();
            dia.AddExtension = true;
            dia.DefaultExt = "*.xml";
            dia.Filter = "XML|*.xml";
            dia.InitialDirectory = _globals.AppSettings.App_DefaultProjectSavePath;
            if (dia.ShowDialog() == DialogResult.OK)
                SaveMappings(dia.FileName);
        }

        private void SaveMappings(string fileName)
        {
            // Writing the schema keeps the column types, such as MapType and TargetType as int, in
            // the file alongside the rows.
            MappingsTable.WriteXml(fileName, XmlWriteMode.WriteSchema);
        }

        private void cmdLoadMappings_Execute(object sender, EventArgs e)
        {
            // Mappings need a project to apply to. Without one, the command shows an error and
            // stops before any file dialog opens.
            if (geoData.Projects.Count == 0)
            {
                KryptonMessageBox.Show(Resources.Msg_NoProjectOpened, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            OpenFileDialog dia = new OpenFileDialog();
            dia.DefaultExt = "*.xml";
            dia.Filter = "XML|*.xml";
            dia.InitialDirectory = _globals.AppSettings.App_DefaultProjectSavePath;
            if (dia.ShowDialog() == DialogResult.OK)
                LoadMappings(dia.FileName);
        }

        /// <summary>
        /// Applies the saved drops of building parts to the open project, in their order
        /// </summary>
        private void LoadMappings(string fileName)
        {
            // The file is read into a fresh table of the same layout, not into MappingsTable.
            // ApplyMapping, called with storeMapping true, adds each applied row to MappingsTable
            // itself.
            DataTable loaded = PrepareMappingsTable();
            loaded.ReadXml(fileName);
            Cursor = Cursors.WaitCursor;
            foreach (DataRow map in loaded.Rows)
            {
                // A stored table name equal to ActualMappingsTableName points at the mapping
                // table, which is not part of geoData; any other name is looked up in geoData. A
                // table or column missing from this project skips the row.
                DataTable table = (string)map["Table"] == ActualMappingsTableName ? ActualMappingsTable : geoData.Tables[(string)map["Table"]];
                if (table == null || !table.Columns.Contains((string)map["Column"]))
                    continue;
                DataColumn column = table.Columns[(string)map["Column"]];
                // Converts the stored text back to the column's type, e.g. "12" to int for an ID
                // column. A value that cannot be converted makes Convert.ChangeType throw.
                object value = Convert.ChangeType(map["Value"], column.DataType, _globals.NumberFormat);
                // Rows are applied in file order, so a later drop on the same rows overwrites an
                // earlier one, and each applied drop is recorded again.
                ApplyMapping(column, value, (int)map["MapType"], (int)map["TargetType"], (string)map["XML"], true);
            }
            Cursor = Cursors.Default;
        }
        #endregion

        #region Project state
        /// <summary>
        /// Marks unsaved changes: sets projectChanged, puts the file name (or the not-saved text)
        /// and a trailing ' *' into the caption, and advances the auto-save counter.
        /// geoData_ColumnChanged calls it only while the flag is false, but commands also call it
        /// directly after their edits.
        /// </summary>
        private void SetProjectChanged()
        {
            projectChanged = true;
            Text = ecoCaption + " - " + (String.IsNullOrEmpty(projectSaveFileName) ? Resources.Msg_ProjectNotSaved : projectSaveFileName) + " *";
            _globals.UpdateAutoSaveCounter();
        }

        /// <summary>
        /// Clears the changed flag and shows the path label in the caption. When the project's file
        /// is the auto-save file, the project is turned back into an unsaved one, so the auto-save
        /// file is not kept as its file name.
        /// </summary>
        private void SetProjectSaved()
        {
            projectChanged = false;
            Text = ecoCaption + " - " + lProjectPath.Text;
            if (_globals.AutoSaveFileName.Equals(projectSaveFileName))
            {
                // a project restored from the auto-save file has no file of its own yet
                projectSaveFileName = null;
                lProjectPath.Text = Resources.Msg_ProjectNotSaved;
                // Runs after projectSaveFileName was cleared, so the caption shows the not-saved
                // text with the star and the project counts as changed again.
                SetProjectChanged();
            }
        }

        /// <summary>
        /// Prepares the window for data that has no file yet (import, building assistant)
        /// </summary>
        private void ManageNewDataSet()
        {
            projectSaveFileName = null;
            projectChanged = false;
            Text = ecoCaption;
            // A GeometryDB wrapper is created only when none exists or the data set has no
            // project; otherwise the existing wrapper is kept.
            if (geoDatabase == null || geoData.Projects.Count == 0)
                geoDatabase = new GeometryDB.GeometryDB(geoData, _globals);
            // Keys cached for the previous data must not carry over into the new data's mapping
            // table.
            _alreadyAddedMappings = null;
            // Only areas without a name get one, so names that came with the imported data are
            // kept.
            UpdateAreaNames(true);
            UpdateActualMappingsTable();
            dgvMappings.DataSource = ActualMappingSource;
            // Hooks the change events only after projectChanged was cleared, so setup edits before
            // this point do not mark the project.
            EnableGeoDataEvents();
            Rebuild3D = true;
        }

        /// <summary>
        /// An edit of the saved data marks the project as changed
        /// </summary>
        private void EnableGeoDataEvents()
        {
            if (_eventsDataSet == geoData)
                return;
            _eventsDataSet = geoData;
            foreach (DataTable table in new DataTable[] { geoData.Zones, geoData.RoomBooks, geoData.Areas, geoData.Openings })
                table.ColumnChanged += new DataColumnChangeEventHandler(geoData_ColumnChanged);
        }

        /// <summary>
        /// Ignores changes during startup, changes made while SetAreaFilter rebinds
        /// (rowUpdateActive), and changes on rows not yet added to a table.
        /// </summary>
        private void geoData_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            // the change counts once for the auto-save: a command changes many columns
            if (startupFinished && !rowUpdateActive && !projectChanged && e.Row.RowState != DataRowState.Detached)
                SetProjectChanged();
        }

        /// <summary>
        /// Runs only if AskForSave allows it. Writes the docking layout to layout.xml in the user
        /// data folder (a failure is only traced), saves the 3D check box and the settings, deletes
        /// the auto-save file, and clears projectChanged before Close because the save question has
        /// already been answered.
        /// </summary>
        private void CloseProgram()
        {
            if (!AskForSave())
                return;
            try
            {
                File.WriteAllBytes(_globals.UserDataPath + "\\layout.xml", dockingManager.SaveConfigToArray());
            }
            catch (Exception ex)
            {
                _globals.SendTraceMsg("Layout not saved: " + ex.Message);
            }
            _globals.AppSettings.UI_ShowAllAreas3D = cbAll3D.Checked;
            _globals.AppSettings.Save();
            if (File.Exists(_globals.AutoSaveFileName))
                File.Delete(_globals.AutoSaveFileName);
            projectChanged = false;
            Close();
        }

        private void cmdProjectSettings_Execute(object sender, EventArgs e)
        {
            // the project settings are the building data of the OIB dialog
            cmdOIBSettings_Execute(sender, e);
        }

        private void cmdEditAssistantBuilding_Execute(object sender, EventArgs e)
        {
            ImportFromBuildingAssistant(false);
        }

        /// <summary>
        /// Names the areas (or only those without a name) by the naming convention of the settings (AreaNamingDlg)
        /// </summary>
        private void UpdateAreaNames(bool onlyUnnamed = false)
        {
            if (geoData == null)
                return;
            // Each character of the tag is a digit choosing one name part. For example, the tag
            // "12" gives the parts for AreaSplit values 1 and 2, joined by the divider.
            string tag = _globals.AppSettings.App_AreaNameTag;
            string divider = _globals.AppSettings.App_AreaNameDivider;
            foreach (GeometryDataSet.AreasRow area in geoData.Areas)
            {
                // With onlyUnnamed, an area whose Name is not DBNull is left as it is.
                if (onlyUnnamed && !area.IsNull("Name"))
                    continue;
                GeometryDataSet.RoomBooksRow room = area.RoomBooksRow;
                // NeighborRoomID -1 means there is no neighbouring room, so neighbour stays null.
                GeometryDataSet.RoomBooksRow neighbour = area.NeighborRoomID == -1 ? null : area.RoomBooksRowByNeighborRoomBooks_Areas;
                List<string> parts = new List<string>();
                foreach (char c in tag)
                {
                    string part = null;
                    // A character that matches no case leaves part null and adds nothing.
                    switch ((AreaSplit)(c - '0'))
                    {
                        case AreaSplit.Level: part = room == null || room.FloorsRow == null ? null : room.FloorsRow["Name"] as string; break;
                        case AreaSplit.Room: part = room == null ? null : room["Name"] as string; break;
                        case AreaSplit.Neighbour:
                            // An area with no neighbouring room gets the Str_NeighbourToOuter text
                            // only when App_AreaNameShowNeighbourOnOuter is on.
                            if (neighbour != null)
                                part = neighbour["Name"] as string;
                            else if (_globals.AppSettings.App_AreaNameShowNeighbourOnOuter)
                                part = Properties.Resources.Str_NeighbourToOuter;
                            break;
                        case AreaSplit.Zone: part = room == null || room.ZonesRow == null ? null : room.ZonesRow["Name"] as string; break;
                        case AreaSplit.Set:
                            DataRow set = geoData.Sets.Rows.Find(area.SetID);
                            part = set == null ? null : set["Name"] as string;
                            break;
                        case AreaSplit.ConstructionType: part = AreaTypeWord(area.AreaTypeID); break;
                        case AreaSplit.NeighbourZone: part = neighbour == null || neighbour.ZonesRow == null ? null : neighbour.ZonesRow["Name"] as string; break;
                        case AreaSplit.NeighbourLevel: part = neighbour == null || neighbour.FloorsRow == null ? null : neighbour.FloorsRow["Name"] as string; break;
                        case AreaSplit.OrientationShort: part = area["OrientationString"] as string; break;
                        case AreaSplit.EnergyLine: part = area["EnergyParam1"] as string; break;
                    }
                    // Empty parts are dropped, so the divider never appears twice in a row.
                    if (!String.IsNullOrEmpty(part))
                        parts.Add(part);
                }
                string name = String.Join(divider, parts.ToArray());
                // An area whose parts are all empty keeps its old name. An unchanged name is not
                // written again, which avoids a ColumnChanged event and a needless changed mark.
                if (parts.Count > 0 && !name.Equals(area["Name"]))
                    area.Name = name;
            }
        }

        /// <summary>
        /// Slab and Floor share the slab word. Any other type, such as a window or door, gives null
        /// and so adds no part.
        /// </summary>
        private string AreaTypeWord(int areaTypeID)
        {
            switch (areaTypeID)
            {
                case (int)Area.Types.OuterWall: return _globals.AppSettings.App_AreaNameOW;
                case (int)Area.Types.InnerWall: return _globals.AppSettings.App_AreaNameIW;
                case (int)Area.Types.Roofplane: return _globals.AppSettings.App_AreaNameRoof;
                case (int)Area.Types.Slab:
                case (int)Area.Types.Floor: return _globals.AppSettings.App_AreaNameSlab;
            }
            return null;
        }
        #endregion

        #region Selection: zones/floors -> rooms -> areas and openings
        /// <summary>
        /// Formats IDs as a filter IN list, e.g. [3, 7] gives "(3,7)". An empty list gives "(-1)",
        /// which keeps the filter valid and matches no row unless one has ID -1.
        /// </summary>
        private static string IdList(List<int> ids)
        {
            if (ids.Count == 0)
                return "(-1)";
            List<string> s = new List<string>();
            foreach (int id in ids)
                s.Add(id.ToString());
            return "(" + String.Join(",", s.ToArray()) + ")";
        }

        /// <summary>
        /// Reads the integer column from the data row behind each selected grid row. Rows with no
        /// DataRowView, such as the new-row line, are skipped. The cast requires the column to hold
        /// an int.
        /// </summary>
        private static List<int> SelectedIds(DataGridView dgv, string column)
        {
            List<int> ids = new List<int>();
            foreach (DataGridViewRow row in dgv.SelectedRows)
            {
                DataRowView view = row.DataBoundItem as DataRowView;
                if (view != null)
                    ids.Add((int)view.Row[column]);
            }
            return ids;
        }

        /// <summary>
        /// Filters the rooms. When FilterSetsByZones is on, it also filters the sets to those that
        /// have an area or opening in one of the remaining rooms; when it is off, the set filter is
        /// cleared.
        /// </summary>
        private void SetRoomFilter(string filter)
        {
            if (geoData == null)
                return;
            geoData.BindingSourceRooms.Filter = filter;
            if (_globals.AppSettings.FilterSetsByZones)
            {
                List<int> sets = new List<int>();
                // Walks the binding source after its filter was set, so only rooms that passed the
                // filter count.
                foreach (DataRowView view in geoData.BindingSourceRooms)
                    foreach (GeometryDataSet.AreasRow area in geoData.Areas)
                        if (area.RoomBookID == (int)view.Row["RoomBookID"] && !sets.Contains(area.SetID))
                            sets.Add(area.SetID);
                foreach (GeometryDataSet.OpeningsRow opening in geoData.Openings)
                    foreach (DataRowView view in geoData.BindingSourceRooms)
                        if (opening.RoomBookID == (int)view.Row["RoomBookID"] && !sets.Contains(opening.SetID))
                            sets.Add(opening.SetID);
                // When no set matches, the filter becomes SetID IN (-1) and the set list is empty.
                geoData.BindingSourceSets.Filter = "SetID IN " + IdList(sets);
            }
            else
                geoData.BindingSourceSets.Filter = "";
            // Areas and openings follow the rooms only while the room grid drives them. The null
            // sender passes OnScreen whichever page is showing.
            if (activeSubLevel == DataGrids.Rooms)
                dgvRooms_SelectionChanged(null, null);
        }

        /// <summary>
        /// Applies the area and opening filters, combines the area filter with the toolbar's type
        /// filter, then refreshes highlighting and rebuilds the 3D scene.
        /// </summary>
        private void SetAreaFilter(string areaFilter, string openingFilter)
        {
            if (geoData == null)
                return;
            // While this flag is set, the area and opening selection handlers and
            // geoData_ColumnChanged ignore the events raised by the refiltering.
            rowUpdateActive = true;
            // Example: "SetID IN (4)" with AreasFilterString "AreaTypeID = 1" gives "(SetID IN
            // (4)) AND AreaTypeID = 1". Openings never get the type filter.
            geoData.BindingSourceAreas.Filter = String.IsNullOrEmpty(AreasFilterString) ? areaFilter : "(" + areaFilter + ") AND " + AreasFilterString;
            geoData.BindingSourceOpenings.Filter = openingFilter;
            rowUpdateActive = false;
            HighlightEnergyVals(dgvAreas, new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
            HighlightEnergyVals(dgvOpenings, new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
            Rebuild3D = true;
            // Whether the view zooms to the new content depends on the AutoZoomRotate3D setting.
            Draw3D(_globals.AppSettings.AutoZoomRotate3D);
        }

        /// <summary>
        /// Selection changes of a grid on a page that isn't shown come from new data, not from the user: they change no filter
        /// </summary>
        private static bool OnScreen(Control page, object sender)
        {
            // A null sender means a direct call from code, such as from SetRoomFilter, and always
            // passes.
            return sender == null || page.Visible;
        }

        /// <summary>
        /// Index 1 runs the floors grid's handler; any other index runs the zones grid's handler.
        /// </summary>
        private void cellOverview_SelectedPageChanged(object sender, EventArgs e)
        {
            if (cellOverview.SelectedIndex == 1)
                dgvFloors_SelectionChanged(sender, e);
            else
                dgvZones_SelectionChanged(sender, e);
        }

        /// <summary>
        /// Selected zones restrict the rooms. An empty selection gives ZoneID IN (-1) and so an
        /// empty room list.
        /// </summary>
        private void dgvZones_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || !OnScreen(pageZones, sender))
                return;
            activeTopLevel = DataGrids.Zones;
            SetRoomFilter("ZoneID IN " + IdList(SelectedIds(dgvZones, "ZoneID")));
        }

        private void dgvFloors_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || !OnScreen(pageFloors, sender))
                return;
            activeTopLevel = DataGrids.Floors;
            SetRoomFilter("FloorID IN " + IdList(SelectedIds(dgvFloors, "FloorID")));
        }

        /// <summary>
        /// The same room ID list filters both areas and openings.
        /// </summary>
        private void dgvRooms_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || !OnScreen(pageRooms, sender))
                return;
            activeSubLevel = DataGrids.Rooms;
            string rooms = "RoomBookID IN " + IdList(SelectedIds(dgvRooms, "RoomBookID"));
            SetAreaFilter(rooms, rooms);
        }

        private void dgvSets_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || !OnScreen(pageSets, sender))
                return;
            activeSubLevel = DataGrids.Sets;
            string sets = "SetID IN " + IdList(SelectedIds(dgvSets, "SetID"));
            SetAreaFilter(sets, sets);
        }

        /// <summary>
        /// Builds one OR term per selected mapping row, each matching that row's area type and part
        /// name.
        /// </summary>
        private void dgvMappings_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || !OnScreen(pageMappings, sender))
                return;
            activeSubLevel = DataGrids.Mappings;
            List<string> parts = new List<string>();
            foreach (DataGridViewRow row in dgvMappings.SelectedRows)
            {
                DataRowView view = row.DataBoundItem as DataRowView;
                if (view == null)
                    continue;
                string name = (string)view.Row["Name"];
                // The no-mapping entry matches null or empty names, the same cases MappingName
                // maps to Str_NoMapping. Other names have single quotes doubled for the filter
                // syntax, e.g. Wall 'A' becomes 'Wall ''A'''.
                string nameFilter = name == Properties.Resources.Str_NoMapping ? "(EnergyParam1 IS NULL OR EnergyParam1 = '')" : "EnergyParam1 = '" + name.Replace("'", "''") + "'";
                parts.Add("(AreaTypeID = " + view.Row["Type"] + " AND " + nameFilter + ")");
            }
            // With nothing selected, the filter AreaTypeID = -1 shows no rows unless one has that
            // type.
            string filter = parts.Count == 0 ? "AreaTypeID = -1" : String.Join(" OR ", parts.ToArray());
            SetAreaFilter(filter, filter);
        }

        /// <summary>
        /// Builds View2DPath from the polygons of all selected areas that have a geometry row and a
        /// polygon, then redraws the previews. It is skipped while SetAreaFilter rebinds.
        /// </summary>
        private void dgvAreas_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || rowUpdateActive)
                return;
            View2DPath = new GraphicsPath();
            foreach (DataGridViewRow row in dgvAreas.SelectedRows)
            {
                DataRowView view = row.DataBoundItem as DataRowView;
                if (view == null)
                    continue;
                GeometryDataSet.AreasRow area = view.Row as GeometryDataSet.AreasRow;
                if (area.GeoPropertiesRow != null && !area.GeoPropertiesRow.IsNull("Polygon"))
                    View2DPath.AddPath(new Clipper.ClipperPolygon(area.GeoPropertiesRow.Polygon).ToGraphicsPath(), false);
            }
            UpdatePreview();
        }

        private void dgvOpenings_SelectionChanged(object sender, EventArgs e)
        {
            if (!startupFinished || geoData == null || rowUpdateActive)
                return;
            Draw3D(false);
        }

        private void dgvAreas_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Header clicks (index -1) and indexes outside the grid are ignored.
            if (e.RowIndex < 0 || e.RowIndex >= dgvAreas.RowCount)
                return;
            GeometryDataSet.AreasRow area = ((DataRowView)dgvAreas.Rows[e.RowIndex].DataBoundItem).Row as GeometryDataSet.AreasRow;
            // Uses the area's own CAD ID when it is greater than 0, otherwise the ID of its room.
            ShowInARCHline(area.CadID > 0 ? area.CadID : area.RoomBooksRow.CadID);
        }

        private void dgvRooms_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.RowIndex >= dgvRooms.RowCount)
                return;
            GeometryDataSet.RoomBooksRow room = ((DataRowView)dgvRooms.Rows[e.RowIndex].DataBoundItem).Row as GeometryDataSet.RoomBooksRow;
            ShowInARCHline(room.CadID);
        }

        private void dgvOpenings_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.RowIndex >= dgvOpenings.RowCount)
                return;
            GeometryDataSet.OpeningsRow opening = ((DataRowView)dgvOpenings.Rows[e.RowIndex].DataBoundItem).Row as GeometryDataSet.OpeningsRow;
            EditOpening(opening);
        }

        /// <summary>
        /// Opens the edit dialog only for an opening whose area's geometry has a transform vector.
        /// After OK, the stored picture is redrawn at the current preview size and the 3D scene is
        /// rebuilt; any other result changes nothing.
        /// </summary>
        private void EditOpening(GeometryDataSet.OpeningsRow opening)
        {
            if (opening.AreasRow == null || opening.AreasRow.GeoPropertiesRow.IsTransfromVectorNull())
                return;
            AddOpeningDlg dlg = new AddOpeningDlg(_globals, opening);
            dlg.ExecuteEditDialog();
            if (dlg.DialogResult != DialogResult.OK)
                return;
            opening.GeoPropertiesRow.Image2D = BitmapToBase64(_globals.Get2DGraphicsBitmap(_prevWidth, _prevHeight,
                new Clipper.ClipperPolygon(opening.GeoPropertiesRow.Polygon).ToGraphicsPath(), null, null));
            SetProjectChanged();
            Rebuild3D = true;
            Draw3D(false);
        }

        private void dgvElements_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // a right click selects the row under the mouse for the context menu's commands
            DataGridView dgv = sender as DataGridView;
            if (e.Button != MouseButtons.Right || e.RowIndex < 0)
                return;
            dgv.Focus();
            // A row that is already selected keeps the whole multi-selection, so the context menu
            // acts on all selected rows.
            if (!dgv.Rows[e.RowIndex].Selected)
            {
                dgv.ClearSelection();
                dgv.Rows[e.RowIndex].Selected = true;
            }
        }

        private void dgvZones_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // heated / import check boxes take effect at once
            if (e.RowIndex >= 0 && dgvZones.Columns[e.ColumnIndex] is DataGridViewCheckBoxColumn)
            {
                // Commits the check box value at once. Otherwise the value stays in edit mode
                // until the cell loses focus, and the 3D redraw would still use the old value.
                dgvZones.CommitEdit(DataGridViewDataErrorContexts.Commit);
                dgvZones.EndEdit();
                Rebuild3D = true;
                Draw3D(false);
            }
        }

        private void dgvZones_MouseLeave(object sender, EventArgs e)
        {
            // Ends a pending edit when the mouse leaves, so the value is written to the data.
            dgvZones.EndEdit();
        }

        private void pageZones_Enter(object sender, EventArgs e)
        {
            // The page is the sender, so OnScreen lets the update through only while the page is
            // visible.
            dgvZones_SelectionChanged(sender, e);
        }

        private void pageFloors_Enter(object sender, EventArgs e)
        {
            dgvFloors_SelectionChanged(sender, e);
        }

        private void pageRooms_Enter(object sender, EventArgs e)
        {
            dgvRooms_SelectionChanged(sender, e);
        }

        private void pageSets_Enter(object sender, EventArgs e)
        {
            dgvSets_SelectionChanged(sender, e);
        }

        private void pageMappings_Enter(object sender, EventArgs e)
        {
            dgvMappings_SelectionChanged(sender, e);
        }

        /// <summary>
        /// Stores the area-type filter, greys the clicked toolbar button and clears the others, and
        /// reapplies the filter of whichever grid drives the areas. Any level other than sets or
        /// mappings uses the rooms.
        /// </summary>
        private void SetAreaTypeFilter(object sender, string filter)
        {
            AreasFilterString = filter;
            foreach (ToolStripItem item in tsAreas.Items)
                item.BackColor = item == sender ? Color.LightGray : Color.Transparent;
            switch (activeSubLevel)
            {
                // The toolbar item is passed as sender, so the refresh happens only while the
                // driving page is visible.
                case DataGrids.Sets: dgvSets_SelectionChanged(sender, EventArgs.Empty); break;
                case DataGrids.Mappings: dgvMappings_SelectionChanged(sender, EventArgs.Empty); break;
                default: dgvRooms_SelectionChanged(sender, EventArgs.Empty); break;
            }
        }

        private void roofsVisible_Click(object sender, EventArgs e) { SetAreaTypeFilter(sender, "AreaTypeID = " + (int)Area.Types.Roofplane); }
        private void slabsVisible_Click(object sender, EventArgs e) { SetAreaTypeFilter(sender, "AreaTypeID = " + (int)Area.Types.Slab); }
        private void floorsVisible_Click(object sender, EventArgs e) { SetAreaTypeFilter(sender, "AreaTypeID = " + (int)Area.Types.Floor); }
        private void innerWallsVisible_Click(object sender, EventArgs e) { SetAreaTypeFilter(sender, "AreaTypeID = " + (int)Area.Types.InnerWall); }
        private void outerWallsVisible_Click(object sender, EventArgs e) { SetAreaTypeFilter(sender, "AreaTypeID = " + (int)Area.Types.OuterWall); }
        /// <summary>
        /// A null filter clears the type restriction; SetAreaFilter then uses the area filter
        /// alone.
        /// </summary>
        private void allAreasVisible_Click(object sender, EventArgs e) { SetAreaTypeFilter(sender, null); }

        private void ecoline_KeyDown(object sender, KeyEventArgs e)
        {
            // Del marks the selected areas or openings as deleted, Shift+Del deletes them for good
            if (e.KeyCode == Keys.Delete && (dgvAreas.Focused || dgvOpenings.Focused))
            {
                if (e.Shift)
                    cmdFinalDeleteElementInDGV_Execute(sender, e);
                else
                    cmdDeleteElement_Execute(sender, e);
                // Marked as handled so the grid does not also process the key.
                e.Handled = true;
            }
        }

        private void ecoline_KeyUp(object sender, KeyEventArgs e)
        {
            // F5 draws the views again
            if (e.KeyCode == Keys.F5)
            {
                Rebuild3D = true;
                Draw3D(false);
                Draw2D();
            }
        }
        #endregion

        #region Grid formatting
        /// <summary>
        /// Maps an area type to its small icon; any unlisted type gets the unknown icon.
        /// </summary>
        private Image AreaTypeIcon(int type)
        {
            switch (type)
            {
                case (int)Area.Types.InnerWall: return Properties.Resources.innerWall_small;
                case (int)Area.Types.OuterWall: return Properties.Resources.outerWall_small;
                case (int)Area.Types.Slab: return Properties.Resources.slab_small;
                case (int)Area.Types.Roofplane: return Properties.Resources.roof_small;
                case (int)Area.Types.Floor: return Properties.Resources.floor_small;
                case (int)Area.Types.Window: return Properties.Resources.window_small;
                case (int)Area.Types.Door: return Properties.Resources.door_small;
            }
            return Properties.Resources.unknown_small;
        }

        private void dgvSets_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // The Icon column holds the area type number, which is replaced by its icon for
            // display only.
            if (e.RowIndex >= 0 && dgvSets.Columns[e.ColumnIndex].Name == "Icon" && e.Value is int)
                e.Value = AreaTypeIcon((int)e.Value);
        }

        private void dgvMappings_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex >= 0 && dgvMappings.Columns[e.ColumnIndex].Name == "Icon" && e.Value is int)
                e.Value = AreaTypeIcon((int)e.Value);
        }

        private void dgvFloors_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // Heights are shown divided by 1000 with two decimals in the current culture, e.g.
            // 2750 shows as 2.75.
            if (e.RowIndex >= 0 && e.Value is double && dgvFloors.Columns[e.ColumnIndex].Name == geoData.Floors.HeightColumn.ColumnName)
                e.Value = ((double)e.Value / 1000).ToString("N2");
        }

        private void dgvZones_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // the name shows the zone's colour
            if (e.RowIndex < 0 || dgvZones.Columns[e.ColumnIndex].Name != geoData.Zones.NameColumn.ColumnName)
                return;
            DataRowView view = dgvZones.Rows[e.RowIndex].DataBoundItem as DataRowView;
            // Alpha is forced to 255 so the cell background is opaque whatever alpha the stored
            // colour has.
            if (view != null && view.Row["Color"] is int)
                e.CellStyle.BackColor = Color.FromArgb(255, Color.FromArgb((int)view.Row["Color"]));
        }

        private void dgvAreas_Paint(object sender, PaintEventArgs e)
        {
            UpdateCountLabel();
        }

        private void dgvOpenings_Paint(object sender, PaintEventArgs e)
        {
            UpdateCountLabel();
        }

        private void UpdateCountLabel()
        {
            // Visible area and opening row counts, e.g. "12 / 3" for 12 areas and 3 openings.
            string text = dgvAreas.Rows.GetRowCount(DataGridViewElementStates.Visible) + " / " + dgvOpenings.Rows.GetRowCount(DataGridViewElementStates.Visible);
            // Set only when the text changed, since this runs on every paint of either grid.
            if (lAreasCount.Text != text)
                lAreasCount.Text = text;
        }
        #endregion

        #region Views
        /// <summary>
        /// Parses Triangs3D text. Triangles are separated by ';', and each has space-separated
        /// points read with Point3D.Parse. A piece with fewer than three points, such as the empty
        /// piece after a trailing ';', is skipped, and points beyond the third are ignored. Null or
        /// empty text gives no triangles.
        /// </summary>
        private static Point3D[][] ParseTriangles(string triangs3D)
        {
            List<Point3D[]> result = new List<Point3D[]>();
            if (String.IsNullOrEmpty(triangs3D))
                return result.ToArray();
            foreach (string triangle in triangs3D.Split(';'))
            {
                string[] points = triangle.Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (points.Length < 3)
                    continue;
                result.Add(new Point3D[] { Point3D.Parse(points[0]), Point3D.Parse(points[1]), Point3D.Parse(points[2]) });
            }
            return result.ToArray();
        }

        /// <summary>
        /// Tells whether the data row appears among the grid's current, filtered rows and returns
        /// its selection state. It scans every grid row on each call.
        /// </summary>
        private static bool IsShown(DataGridView dgv, DataRow row, out bool selected)
        {
            selected = false;
            foreach (DataGridViewRow r in dgv.Rows)
                if (r.DataBoundItem is DataRowView && ((DataRowView)r.DataBoundItem).Row == row)
                {
                    selected = r.Selected;
                    return true;
                }
            return false;
        }

        /// <summary>
        /// Draws the areas and openings of the grids in the 3D view: shown rows in the active colours,
        /// selected ones highlighted, and (with "all areas") the rest of the building in the inactive colour.
        /// </summary>
        private void Draw3D(bool zoom)
        {
            if (view3D == null || geoData == null)
                return;
            global::Globals.AppSettings s = _globals.AppSettings;
            // The scene is rebuilt from scratch on each call.
            view3D.Clear();
            foreach (GeometryDataSet.AreasRow area in geoData.Areas)
            {
                GeometryDataSet.GeoPropertiesRow geo = area.GeoPropertiesRow;
                // Elements without a geometry row, marked deleted, or without triangles are left
                // out.
                if (geo == null || geo.Deleted || geo.IsNull("Triangs3D"))
                    continue;
                bool selected;
                bool shown = IsShown(dgvAreas, area, out selected);
                // Rows filtered out of the grid are drawn only when ViewInactiveElements is on.
                if (!shown && !ViewInactiveElements)
                    continue;
                // Selection takes priority: selected areas use the highlight colour, other shown
                // areas their zone colour, and hidden ones the inactive colour.
                Color color = selected ? s.UI_ColorAreaHighlight3D : shown ? ZoneColor(area) : s.UI_ColorAreaInactive3D;
                view3D.AddTriangles(ParseTriangles(geo.Triangs3D), color, shown ? s.UI_OpacityActive3D : s.UI_OpacityInactive3D, area);
            }
            foreach (GeometryDataSet.OpeningsRow opening in geoData.Openings)
            {
                GeometryDataSet.GeoPropertiesRow geo = opening.GeoPropertiesRow;
                if (geo == null || geo.Deleted || geo.IsNull("Triangs3D"))
                    continue;
                bool selected;
                bool shown = IsShown(dgvOpenings, opening, out selected);
                if (!shown && !ViewInactiveElements)
                    continue;
                Color color = selected ? s.UI_ColorOpenHighlight3D : shown ? s.UI_ColorOpenActive3D : s.UI_ColorOpenInactive3D;
                view3D.AddTriangles(ParseTriangles(geo.Triangs3D), color, shown ? s.UI_OpacityActive3D : s.UI_OpacityInactive3D, opening);
            }
            // Cleared only after the scene was filled from the current rows.
            Rebuild3D = false;
            if (zoom)
                view3D.ZoomExtents();
            view3D.Invalidate();
        }

        /// <summary>
        /// Returns the zone colour with full alpha, or light grey for an area without a room, a
        /// zone or a stored int colour.
        /// </summary>
        private Color ZoneColor(GeometryDataSet.AreasRow area)
        {
            GeometryDataSet.RoomBooksRow room = area.RoomBooksRow;
            if (room != null && room.ZonesRow != null && room.ZonesRow["Color"] is int)
                return Color.FromArgb(255, Color.FromArgb(room.ZonesRow.Color));
            return Color.LightGray;
        }

        private void Redraw3DForBA()
        {
            Rebuild3D = true;
            Draw3D(false);
        }

        private void bt3DZoomIn_Click(object sender, EventArgs e)
        {
            view3D.ZoomIn();
        }

        private void bt3DZoomOut_Click(object sender, EventArgs e)
        {
            view3D.ZoomOut();
        }

        private void bt3DZoomReset_Click(object sender, EventArgs e)
        {
            view3D.ZoomExtents();
        }

        /// <summary>
        /// Draws the selected area (or opening) in the 2D view with the openings on it, and its TriRects when asked
        /// </summary>
        private void Draw2D()
        {
            // Nothing is drawn while the 2D view is off or the panel has no size.
            if (!View2DActive || graphPanel.Width <= 0 || graphPanel.Height <= 0)
                return;
            GraphicsPath openings = new GraphicsPath();
            GraphicsPath triRects = new GraphicsPath();
            if (geoData != null)
                foreach (DataGridViewRow row in dgvAreas.SelectedRows)
                {
                    GeometryDataSet.AreasRow area = (row.DataBoundItem as DataRowView).Row as GeometryDataSet.AreasRow;
                    foreach (GeometryDataSet.OpeningsRow opening in geoData.Openings)
                        if (opening.AreaID == area.AreaID && !opening.GeoPropertiesRow.Deleted)
                            openings.AddPath(new Clipper.ClipperPolygon(opening.GeoPropertiesRow.Polygon).ToGraphicsPath(), false);
                    // TriRects come from the area's Profile string and are added only while the
                    // check box is on.
                    if (cbShowTriRects.Checked && !area.GeoPropertiesRow.IsNull("Profile"))
                        foreach (ADEWrapper.ADETriRect tri in new ADEWrapper.ADEProfile(area.GeoPropertiesRow["Profile"] as string).TriRects)
                            triRects.AddPath(tri.Profile.ToGraphicsPath(), false);
                }
            // The old background is disposed only after the new one is set, so the panel never
            // holds a disposed image.
            Image old = graphPanel.BackgroundImage;
            graphPanel.BackgroundImage = _globals.Get2DGraphicsBitmap(graphPanel.Width, graphPanel.Height,
                View2DPath ?? new GraphicsPath(), openings, triRects);
            if (old != null)
                old.Dispose();
        }

        private void UpdatePreview()
        {
            // The 2D view is drawn only when active; the 3D view is drawn in every case.
            if (View2DActive)
                Draw2D();
            Draw3D(false);
        }

        /// <summary>
        /// Stores a 2D picture of every area and opening (base64 PNG) for the export; keeps the
        /// pictures there are unless all must be drawn again
        /// </summary>
        private void Generate2DPreviewImages(int width, int height, bool all)
        {
            // The size is kept so EditOpening can redraw a single picture at the same size later.
            _prevWidth = width;
            _prevHeight = height;
            foreach (GeometryDataSet.AreasRow area in geoData.Areas)
            {
                GeometryDataSet.GeoPropertiesRow geo = area.GeoPropertiesRow;
                // With all false, a geometry row that already has a picture is kept. Rows without
                // a polygon are skipped either way.
                if (geo == null || geo.IsNull("Polygon") || (!all && !geo.IsNull("Image2D")))
                    continue;
                GraphicsPath openings = new GraphicsPath();
                // An area's picture includes the outlines of its openings; an opening's picture
                // shows its own outline alone.
                foreach (GeometryDataSet.OpeningsRow opening in geoData.Openings)
                    if (opening.AreaID == area.AreaID)
                        openings.AddPath(new Clipper.ClipperPolygon(opening.GeoPropertiesRow.Polygon).ToGraphicsPath(), false);
                geo.Image2D = BitmapToBase64(_globals.Get2DGraphicsBitmap(width, height, new Clipper.ClipperPolygon(geo.Polygon).ToGraphicsPath(), openings, null));
            }
            foreach (GeometryDataSet.OpeningsRow opening in geoData.Openings)
            {
                GeometryDataSet.GeoPropertiesRow geo = opening.GeoPropertiesRow;
                if (geo == null || geo.IsNull("Polygon") || (!all && !geo.IsNull("Image2D")))
                    continue;
                geo.Image2D = BitmapToBase64(_globals.Get2DGraphicsBitmap(width, height, new Clipper.ClipperPolygon(geo.Polygon).ToGraphicsPath(), null, null));
            }
        }

        /// <summary>
        /// Encodes the image as PNG in memory and returns the bytes as base64 text, the form stored
        /// in Image2D.
        /// </summary>
        private static string BitmapToBase64(Image image)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                image.Save(ms, ImageFormat.Png);
                return Convert.ToBase64String(ms.ToArray());
            }
        }

        private void ShowInARCHline(int cadId)
        {
            // Sends the ID as a one-element list, only when AutoShowInARCHline is on and a
            // connection exists.
            if (_globals.AppSettings.AutoShowInARCHline && _ARCHlineConnection != null)
                _ARCHlineConnection.ShowIDsInARCHline(new ArrayList { cadId }, true);
        }
        #endregion
    }
}
