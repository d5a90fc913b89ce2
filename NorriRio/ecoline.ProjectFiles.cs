/*
 * Main-form logic for project files, grids, views and window state. Projects are GeometryDataSet
 * instances held in geoData and wrapped by a GeometryDB in geoDatabase. They come from three
 * sources: a gzip-compressed or plain XML .ecp file, the ARCHlineReader import, or the
 * BuildingAForm assistant. Each source ends by rebuilding the grids, the building menu and the 3D
 * view. Saving writes the whole dataset, including copies of both mapping tables, as
 * gzip-compressed XML with its schema. The startupFinished and rowUpdateActive flags are set by
 * loading code and read by the event handlers here to skip work while data is being replaced.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.IO.Compression;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Xml.XPath;
using ComponentFactory.Krypton.Docking;
using ComponentFactory.Krypton.Navigator;
using ComponentFactory.Krypton.Toolkit;
using ComponentFactory.Krypton.Workspace;
using ADEWrapper;
using ARCHlineReader;
using ClipperWrapper;
using GeometryDB;
using NorriRio.Properties;
using TORRODOR.ECTBuildingpartsGUI;

namespace NorriRio
{
    public partial class ecoline : KryptonForm
    {
        #region Variables & Constructor

        private void dgvOpenings_CellClick( object sender, DataGridViewCellEventArgs e )
            {
            // A row index of -1 means the column header was clicked, so only real data rows are
            // handled.
            if (e.RowIndex > -1 &&
                e.RowIndex < dgvOpenings.RowCount)
                {
                // Each grid row is bound to a DataRowView, so the typed OpeningsRow is reached
                // through its underlying Row.
                var Opening = (((DataRowView)dgvOpenings.Rows[e.RowIndex].DataBoundItem).Row) as GeometryDataSet.OpeningsRow;
                // The 2D preview path is replaced before UpdatePreview runs, so the preview shows
                // the opening that was clicked.
                View2DPath = geoDatabase.GetOpeningGraphicsPath( Opening, false );
                ShowInARCHline(Opening.CadID);
                UpdatePreview();
                }
            }

        private void btMaximizeApp_Click( object sender, EventArgs e )
            {
            // Toggles between maximized and normal, and swaps the button image so it always offers
            // the opposite action.
            if (WindowState == FormWindowState.Maximized)
                {
                WindowState = FormWindowState.Normal;
                btMaximize.Image = Resources.ButtonFormMaximize;
                }
            else
                {
                WindowState = FormWindowState.Maximized;
                btMaximize.Image = Resources.ButtonFormRestore;
                }
            }

        private void btMinimizeApp_Click( object sender, EventArgs e )
            {
            WindowState = FormWindowState.Minimized;
            }

        private void ecoline_FormClosing( object sender, FormClosingEventArgs e )
            {
            }

        private void ecoline_Load( object sender, EventArgs e )
            {
            // The window geometry and docking layout are restored before the dataset and grids are
            // created. SetupDockingProperties ends by calling UpdateAllCells, and that uses the
            // docked cells it has just set up.
            SetStartingPosition();
            SetupDockingProperties();
            geoData = new GeometryDataSet();
            SetDataGrids();

            // When an autosave file is to be recovered, it is opened as a project and then
            // deleted, so the same recovery is not offered again at the next start.
            if (_loadAutoSaveFile)
                {
                OpenEcolineProject( _globals.AutoSaveFileName );
                _loadAutoSaveFile = false;
                File.Delete( _globals.AutoSaveFileName );
                }
            }

        private void btRoomsApplyFilter_Click( object sender, EventArgs e )
            {
            // The filter is applied by running the page-changed handler again, which rebuilds the
            // room list.
            cellOverview_SelectedPageChanged( sender, e );
            }

        /// <summary>
        /// Colors each row of dgvAreas or dgvOpenings from its GeoProperties row. Deleted elements
        /// get a red background and struck-out text, and they are hidden unless
        /// ShowDeletedElementsInList is set. Other elements get a regular font, and the highlight
        /// color when a building part is assigned. It is also called directly after a project is
        /// opened.
        /// </summary>
        private void HighlightEnergyVals( object sender, DataGridViewBindingCompleteEventArgs e )
            {
            // Skipped while a project is still loading or rows are being updated in bulk, so the
            // rows are not styled against half-built data.
            if (startupFinished == false || rowUpdateActive == true)
                return;
            KryptonDataGridView kryptonDataGridView = sender as KryptonDataGridView;
            if (kryptonDataGridView != dgvAreas && kryptonDataGridView != dgvOpenings)
                return;

            // After a delete the remaining rows keep their styles, so the full pass is needed only
            // for other list changes.
            if (e.ListChangedType != ListChangedType.ItemDeleted)
                {
                foreach (DataGridViewRow myRow in kryptonDataGridView.Rows)
                    {
                    if (myRow.DataBoundItem != null)
                        {
                        DataRow dr = (((DataRowView)myRow.DataBoundItem).Row);
                        GeometryDataSet.GeoPropertiesRow GeoPropertiesRow;
                        // The row's type depends on the grid: dgvAreas rows are AreasRow and
                        // dgvOpenings rows are OpeningsRow. Both expose a GeoPropertiesRow.
                        if (kryptonDataGridView == dgvAreas)
                            {
                            var a = dr as GeometryDataSet.AreasRow;
                            GeoPropertiesRow = a.GeoPropertiesRow;
                            }
                        else
                            {
                            var o = dr as GeometryDataSet.OpeningsRow;
                            GeoPropertiesRow = o.GeoPropertiesRow;
                            }

                        if (GeoPropertiesRow != null)
                            {
                            if (GeoPropertiesRow.Deleted)
                                {
                                // Binding is suspended because a bound DataGridView does not let
                                // the row at the current binding position be hidden. ResumeBinding
                                // below restores it.
                                var currencyManager1 = (CurrencyManager)BindingContext[kryptonDataGridView.DataSource];
                                currencyManager1.SuspendBinding();
                                if (_globals.AppSettings.ShowDeletedElementsInList == false)
                                    {
                                    try
                                        {
                                        myRow.Visible = false;
                                        }
                                    catch (InvalidOperationException)
                                        {
                                        // Mono keeps the row of the binding position visible, even with binding suspended
                                        }
                                    }
                                else
                                    {
                                    myRow.Visible = true;
                                    }
                                myRow.DefaultCellStyle.BackColor = Color.Red;
                                // When the row has no font of its own, the grid font is the base,
                                // so the struck-out font matches the rest of the grid.
                                var f1 = myRow.DefaultCellStyle.Font;
                                if (f1 == null)
                                    {
                                    f1 = kryptonDataGridView.Font;
                                    }
                                myRow.DefaultCellStyle.Font = new Font( f1, FontStyle.Strikeout );
                                currencyManager1.ResumeBinding();
                                }
                            else
                                {
                                // The font is reset to Regular, so a row that was struck out while
                                // deleted looks normal again once it is restored.
                                var f1 = myRow.DefaultCellStyle.Font;
                                if (f1 == null)
                                    {
                                    f1 = kryptonDataGridView.Font;
                                    }
                                myRow.DefaultCellStyle.Font = new Font( f1, FontStyle.Regular );
                                if (!GeoPropertiesRow.IsBuildingPartIDNull())
                                    {
                                    myRow.DefaultCellStyle.BackColor = HighlightColor;
                                    }
                                else
                                    {
                                    // Rows without a building part take the common grid background
                                    // from the palette, which clears a highlight or red color left
                                    // from earlier.
                                    myRow.DefaultCellStyle.BackColor = kpEcoline.GridStyles.GridCommon.StateCommon.Background.Color1;
                                    }
                                }
                            }
                        }
                    }
                }
            }
        private void eco_ProgressEvent( object sender, ProgressEventArgs e )
            {
            // Maximum is set before Value, so a position within the new range is not checked
            // against the old maximum.
            pbEcoline.Maximum = e.max;
            pbEcoline.Value = e.pos;
            lProgressText.Text = e.progressText;
            // Refresh repaints the form at once, so progress is visible while a long import runs
            // on the UI thread.
            Refresh();
            }

        private void PrepareBuildingsMenu()
            {
            //Menü der vorhandenen Gebäude aufbauen
            int i = 0;
            // An index walk is used instead of foreach because items are removed during the loop.
            // The index only moves on when the current item is kept.
            while (i < cmProject.Items.Count)
                {
                KryptonContextMenuItemBase m = cmProject.Items[i];
                if (m is KryptonContextMenuRadioButton)
                    {
                    cmProject.Items.Remove( m );
                    }
                else
                    {
                    i++;
                    }
                }
            bool first = true;
            // One radio item is added per building. The first building is checked and becomes
            // actBuildingRow, so the floor grid starts filtered to it. With no buildings,
            // actBuildingRow keeps whatever value it had before.
            foreach (GeometryDataSet.BuildingsRow B in geoData.Buildings)
                {
                var menuitem = new KryptonContextMenuRadioButton(B.Name);
                menuitem.Click += miBuilding_Click;
                // A building with an empty name is shown as "0", so the menu item still has a
                // label.
                if (String.IsNullOrEmpty(B.Name))
                    {
                    menuitem.Text = "0";
                    }
                menuitem.Tag = B;
                if (first)
                    {
                    menuitem.Checked = true;
                    actBuildingRow = B;
                    first = false;
                    }
                cmProject.Items.Add(menuitem);
                }
            // The floor grid is filtered by BuildingID. For example, a building with ID 3 gives
            // the filter "BuildingID=3".
            if (actBuildingRow != null)
                {
                (dgvFloors.DataSource as BindingSource).Filter = "BuildingID=" + actBuildingRow.BuildingID;
                }
            }

        void miBuilding_Click( object sender, EventArgs e )
            {
            var mi = sender as KryptonContextMenuRadioButton;
            // The building is read back from the Tag set in PrepareBuildingsMenu, and the floor
            // filter follows it.
            actBuildingRow = mi.Tag as GeometryDataSet.BuildingsRow;
            (dgvFloors.DataSource as BindingSource).Filter = "BuildingID=" + actBuildingRow.BuildingID;
            cmProject.Close();
            }

        private void showAllRooms_Click( object sender, EventArgs e )
            {
            (dgvRooms.DataSource as BindingSource).Filter = "";
            }

        private void dgvZones_CellBeginEdit( object sender, DataGridViewCellCancelEventArgs e )
            {
            // Column index 3 is handled as the zone color column. A ColorDialog replaces typing,
            // and the result is stored as an ARGB integer on the ZonesRow.
            if (e.ColumnIndex == 3)
                {
                var selRow = (((DataRowView)dgvZones.Rows[e.RowIndex].DataBoundItem).Row) as GeometryDataSet.ZonesRow;
                var cd = new ColorDialog() { Color = Color.FromArgb( selRow.Color ) };
                if (cd.ShowDialog() == DialogResult.OK)
                    {
                    selRow.Color = cd.Color.ToArgb();
                    }
                dgvZones.Select();
                }
            // Editing is ended after every begin-edit event, so a cell in this grid does not stay
            // in edit mode through this handler.
            dgvZones.EndEdit();
            }

        private void viewChange_Click( object sender, EventArgs e )
            {
            // The view flags are read from the controls first, because Draw3D and Draw2D use them.
            ViewInactiveElements = cbAll3D.Checked;
            View3DActive = pageGraphics3D.Visible;
            View2DActive = pageGraphics2D.Visible;
            // Only the all-elements checkbox forces a full 3D rebuild. Any other sender redraws
            // just the 2D view.
            if (sender == cbAll3D)
                {
                Rebuild3D = true;
                Draw3D( _globals.AppSettings.AutoZoomRotate3D );
                }
            else
                {
                Draw2D();
                }
            }

        /// <summary>
        /// Reads DATA\catalogues.xml under the startup folder and returns the DBPath of the
        /// FILESYSTEM catalogue, with the user-documents placeholder filled in. If several items
        /// are FILESYSTEM, the last one wins. If there are none, the result is an empty string.
        /// </summary>
        private string GetProjectDataFolder()
            {
            string ECTProjectPath = "";
            XPathDocument myXPathDoc = new XPathDocument( System.Windows.Forms.Application.StartupPath + "\\DATA\\catalogues.xml" );

            // create XPathNavigator from XPathDocument
            XPathNavigator myNavigator = myXPathDoc.CreateNavigator();

            XPathNodeIterator it;
            it = myNavigator.Select( "/Catalogues/Items/*" );
            while (it.MoveNext())
                {
                string catalogueType = it.Current.SelectSingleNode( "Type" ).Value;
                if (catalogueType == "FILESYSTEM")
                    {
                    ECTProjectPath = it.Current.SelectSingleNode( "DBPath" ).Value;
                    ECTProjectPath = ECTProjectPath.Replace( "$$USERDOCUMENTSPATH$$$", Environment.GetFolderPath( Environment.SpecialFolder.Personal ) );
                    }
                }
            return ECTProjectPath;
            }
        /// <summary>
        /// Building parts are de-duplicated by the MD5 hash of their XML, stored as UID. Identical
        /// XML returns the existing row. New XML adds a row, named from the drag-event string, and
        /// exports it to the directory. Any failure while adding or exporting returns null.
        /// </summary>
        private GeometryDataSet.BuildingPartsRow SaveBuildingPartToDB( string XML, bool refresh )
            {
            var xmlMD5 = _globals.GetMD5Hash( XML );
            DataRow[] thisBP = geoData.BuildingParts.Select( "UID='" + xmlMD5 + "'" );
            if (thisBP.Length > 0)
                {
                //Baute schon
                return thisBP[0] as GeometryDataSet.BuildingPartsRow;
                }
            else
                {
                GeometryDataSet.BuildingPartsRow newRow = geoData.BuildingParts.NewBuildingPartsRow();
                newRow.XML = XML;
                newRow.UID = xmlMD5;
                newRow.Name = _globals.GetNameFromEcotechDragEventString( XML );
                try
                    {
                    geoData.BuildingParts.AddBuildingPartsRow( newRow );
                    ExportSingleBuildingPartXMLToDirectory( newRow, refresh );
                    return newRow;
                    }
                catch
                    {
                    return null;
                    }
                }
            }

        private void btTellaFen_Click( object sender, EventArgs e )
            {
            Process.Start( "http://www.vendor-homepage.example" );
            }

        /// <summary>
        /// Runs through the areas in two steps. An area below the user's limit is marked Deleted
        /// but kept. An area that rounds to 0.00 m² is removed with all its child rows.
        /// </summary>
        private void DeleteAreasSmallerThan()
            {
            // kleine Flächen löschen
            for (int i = geoData.Areas.Count - 1; i >= 0; i--)
                {
                GeometryDataSet.AreasRow area = geoData.Areas[i];
                // BruttoArea is compared with the setting times 1,000,000. For example, a setting
                // of 0.5 gives a threshold of 500,000, so an area of 400,000 is marked Deleted.
                if (area.BruttoArea < _globals.AppSettings.DeleteAreasSmallerThan * 1000 * 1000) //im m2
                    {
                    area.GeoPropertiesRow.Deleted = true;
                    }
                // For example, an area of 4,000 gives 0.004, which rounds to 0.00 and is removed.
                // An area of 12,000 gives 0.012, which rounds to 0.01 and is kept.
                if (Math.Round( area.BruttoArea / 1000 / 1000, 2 ) < 0.01)
                    {
                    geoData.RecursiveDeleteDataRow( area );
                    }
                }
            }

        /// <summary>
        /// Gate for commands that need an activated installation. A demo project is refused first,
        /// even when the installation is activated.
        /// </summary>
        private bool StartOnlyActivatedCommand()
            {
            if (geoData.Projects.Count > 0 && _globals.IsDemoProject( geoData.Projects[0].ProjectType ))
                {
                KryptonMessageBox.Show( Resources.Msg_DemoFileFormat, Resources.Title_Hint, MessageBoxButtons.OK, MessageBoxIcon.Warning );
                return false;
                }
            if (_globals.isActivated)
                {
                return true;
                }
            KryptonMessageBox.Show( Resources.Msg_NotActivated, Resources.Title_Hint, MessageBoxButtons.OK, MessageBoxIcon.Warning );
            return false;
            }


        /// <summary>
        /// Returns true when the caller may discard the current project. That is the case with no
        /// data, no changes, no project row, or a No or Yes answer. Cancel returns false.
        /// </summary>
        private bool AskForSave()
            {
            if (geoData == null || projectChanged == false)
                {
                return true;
                }
            else if (geoData.Projects.Rows.Count > 0)
                {
                DialogResult d = KryptonMessageBox.Show( Resources.Msg_SaveQuestion, Resources.Title_SaveQuestion, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question );
                switch (d)
                    {
                   default:
                       return true;
                   case DialogResult.Cancel:
                       return false;
                   // After a save attempt, the answer is whether the project is now unchanged. If
                   // the save dialog is cancelled, projectChanged stays set and the caller is
                   // stopped.
                   case DialogResult.Yes:
                       cmdProjectSave_Execute( null, null );
                       return !projectChanged;
                   case DialogResult.No:
                       return true;
                    }
                }
            else
                {
                return true;
                }

            }

        /// <summary>
        /// Chooses the target file. The dialog is shown for Save As, or when there is no saved file
        /// name yet. Otherwise the last file name is reused.
        /// </summary>
        private void SaveEcolineProject( bool saveAs )
            {
            if (geoData.Projects.Count == 0)
                {
                KryptonMessageBox.Show( Resources.Msg_NoProjectOpened, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error );
                }
            else
                {
                if (String.IsNullOrEmpty( projectSaveFileName ) || saveAs)
                    {
                    var dia = new SaveFileDialog();
                    dia.AddExtension = true;
                    dia.DefaultExt = "*.ecp";
                    dia.Filter = "ecoline Project|*.ecp";
                    // When the path label holds a real file path, the dialog starts from that
                    // file. When it shows a status message instead, the dialog uses the project
                    // name and the default save folder.
                    if (lProjectPath.Text != Resources.Msg_NoProjectOpened &&
                        lProjectPath.Text != Resources.Msg_ProjectNotSaved)
                        {
                        dia.FileName = Path.GetFileNameWithoutExtension( lProjectPath.Text );
                        dia.InitialDirectory = Path.GetDirectoryName( Path.GetFullPath( lProjectPath.Text ) );
                        }
                    else
                        {
                        dia.FileName = geoData.Projects[0].ProjectName;
                        dia.InitialDirectory = _globals.AppSettings.App_DefaultProjectSavePath;
                        }
                    if (dia.ShowDialog() == DialogResult.OK)
                        {
                        lProjectPath.Text = dia.FileName;
                        SaveEcolineProject( dia.FileName );
                        projectSaveFileName = dia.FileName;
                        }
                    }
                else
                    {
                    SaveEcolineProject( projectSaveFileName );
                    }
                }
            }
        /// <summary>
        /// Returns false with no dataset or no project row. Otherwise it writes the dataset and
        /// returns true.
        /// </summary>
        private bool SaveEcolineProject( string FileName )
            {
            if ((geoData == null) ||
                (geoData.Projects.Count == 0))
                {
                return false;
                }
            // Removing a table that is not there throws, and that is ignored. The first save has
            // no mapping tables to remove.
            try
                {
                //delete existing Mappings Table
                geoData.Tables.Remove( MappingsTableName );
                }
            catch { }
            try
                {
                //delete existing ActualMappings Table
                geoData.Tables.Remove( ActualMappingsTableName );
                }
            catch { }
            // Copies of the in-memory mapping tables are embedded, so the file holds a snapshot of
            // them. OpenEcolineProject reads them back by name.
            geoData.Tables.Add( MappingsTable.Copy() );
            geoData.Tables.Add( ActualMappingsTable.Copy() );
            var fs = new FileStream( FileName, FileMode.Create );
            var zipStream = new GZipStream( fs, CompressionMode.Compress );

            // WriteSchema stores the table definitions with the data. The loader reads with
            // ReadSchema.
            geoData.WriteXml( zipStream, XmlWriteMode.WriteSchema );
            zipStream.Close();
            fs.Close();
            zipStream.Dispose();
            fs.Dispose();
            // Writing the autosave file does not mark the project as saved, so the user is still
            // asked to save real changes.
            if (!FileName.Equals( _globals.AutoSaveFileName ))
                {
                SetProjectSaved();
                }
            return true;
            }
        private void OpenEcolineProject()
            {
            if (AskForSave())
                {
                var dialog = new OpenFileDialog();
                dialog.AddExtension = true;
                dialog.DefaultExt = "*.ecp";
                dialog.Filter = "ecoline Project|*.ecp";
                dialog.InitialDirectory = _globals.AppSettings.App_DefaultProjectSavePath;
                if (dialog.ShowDialog() == DialogResult.OK)
                    {
                    OpenEcolineProject( dialog.FileName );
                    }
                }
            }

        /// <summary>
        /// Loads a project into a new GeometryDataSet. Gzip-compressed XML is tried first and plain
        /// XML second. FixDB and a new GeometryDB follow. Then the mapping tables are taken from
        /// the file or recreated, and the grids, menu, views and row styling are refreshed.
        /// </summary>
        private void OpenEcolineProject( string FileName )
            {
            SuspendLayout();
            // startupFinished stays false while the dataset is replaced, so handlers such as
            // HighlightEnergyVals and the window-geometry handlers do nothing until loading is
            // done.
            startupFinished = false;
            geoData = new GeometryDataSet();
            MappingsTable = PrepareMappingsTable();
            bool FileIsCompressed = false;
            var fs = new FileStream( FileName, FileMode.Open );

            var zipStream = new GZipStream( fs, CompressionMode.Decompress );
            try
                {
                // Reading through the gzip stream fails on a file that is not compressed. The flag
                // then sends the code to the plain-XML read below.
                geoData.ReadXml( zipStream, XmlReadMode.ReadSchema );
                FileIsCompressed = true;
                }
            catch
                {
                FileIsCompressed = false;
                }

            zipStream.Close();
            fs.Close();
            zipStream.Dispose();
            fs.Dispose();
            // The gzip stream has already been closed, so the plain read opens the file again by
            // name.
            if (!FileIsCompressed)
                {
                // was not compressed at all
                geoData.ReadXml( FileName, XmlReadMode.ReadSchema );
                }
            geoData.FixDB();
            geoDatabase = new GeometryDB.GeometryDB( geoData, _globals );
            startupFinished = true;
            SetDataGrids();
            Invalidate();
            try
                {
                // A mapping table from the file is used only when it has rows. A missing table
                // throws and is recreated empty in the catch.
                if (geoData.Tables[MappingsTableName].Rows.Count > 0)
                    {
                    MappingsTable = geoData.Tables[MappingsTableName];
                    }
                }
            catch
                {
                _globals.SendTraceMsg( "No MappingTable found" );
                MappingsTable = PrepareMappingsTable();
                }

            try
                {
                if (geoData.Tables[ActualMappingsTableName].Rows.Count > 0)
                    {
                    ActualMappingsTable = geoData.Tables[ActualMappingsTableName];
                    // A stored table with fewer than 5 rows is brought up to date. An empty or
                    // missing table is rebuilt from scratch and then updated.
                    if (ActualMappingsTable.Rows.Count < 5)
                        {
                        UpdateActualMappingsTable();
                        }
                    }
                else
                    {
                    ActualMappingsTable = PrepareActualMappingsTable();
                    UpdateActualMappingsTable();
                    }
                }
            catch
                {
                _globals.SendTraceMsg( "No ActualMappingTable found" );
                ActualMappingsTable = PrepareActualMappingsTable();
                UpdateActualMappingsTable();
                }
            ResumeLayout();
            // The mappings grid is bound only after ActualMappingsTable has its final instance.
            ActualMappingSource.DataSource = ActualMappingsTable;
            dgvMappings.DataSource = ActualMappingSource;
            lProjectPath.Text = FileName;
            PrepareBuildingsMenu();

            _ectSession = null;

            // Passing true to ExportBuildingPartsXMLToDirectory is the same flag
            // SaveBuildingPartToDB passes as refresh.
            ExportBuildingPartsXMLToDirectory( true );

            dgvRooms_SelectionChanged( this, new EventArgs() );

            viewChange_Click( this, new EventArgs() );
            View3DActive = true;
            Draw3D( true );
            // Row styling is applied directly with a Reset change type, so both grids are colored
            // without waiting for a binding event.
            HighlightEnergyVals( dgvAreas, new DataGridViewBindingCompleteEventArgs( ListChangedType.Reset ) );
            HighlightEnergyVals( dgvOpenings, new DataGridViewBindingCompleteEventArgs( ListChangedType.Reset ) );

            EnableGeoDataEvents();

            cmdEditAssistantBuilding.Enabled = false;
            // The assistant edit command is enabled only when the project type is set and marks an
            // assistant-made project.
            if (!geoData.Projects[0].IsProjectTypeNull() &&
                _globals.IsBAProject( geoData.Projects[0].ProjectType ))
                {
                cmdEditAssistantBuilding.Enabled = true;
                }
            // The save file name and saved state are set last, so the changes made while loading
            // do not leave the project marked as changed.
            projectSaveFileName = FileName;
            SetTablesToState();
            SetProjectSaved();
            }


        /// <summary>
        /// Imports through ARCHlineReader after the user may save the current project. It returns
        /// false when the reader is not connected or reads no data. On success the dataset is
        /// replaced with the reader's data and postprocessed, and the project is marked changed and
        /// unsaved.
        /// </summary>
        private bool ImportARCHlineProject( string ImportFile )
            {
            if (AskForSave())
                {
                Cursor = Cursors.WaitCursor;
                SuspendLayout();
                ArchlineSource = new ARCHlineReader.ARCHlineReader( System.Windows.Forms.Application.StartupPath, ImportFile, _globals );
                // The reader checks its connection in its constructor. On failure the cursor and
                // layout are restored before returning.
                if (!ArchlineSource.IsConnectedToARCHline)
                    {
                    KryptonMessageBox.Show( Resources.Msg_ALNotConnected, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error );
                    Cursor = Cursors.Default;
                    ResumeLayout();
                    return false;
                    }

                Cursor = Cursors.WaitCursor;
                startupFinished = true;
                geoData = new GeometryDataSet();

                MappingsTable = PrepareMappingsTable();
                ActualMappingsTable = PrepareActualMappingsTable();

                ArchlineSource.ProgressEvent += eco_ProgressEvent;
                if (!ArchlineSource.ReadData())
                    {
                    //ARCHline could not get any data
                    KryptonMessageBox.Show( Resources.Msg_ALGeneralError, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error );
                    Cursor = Cursors.Default;
                    ResumeLayout();
                    return false;
                    }
                else
                    {
                    // Briefly setting TopMost brings this form back in front after the import,
                    // then returns it to normal stacking.
                    TopMost = true;
                    Focus();
                    BringToFront();
                    TopMost = false;

                    geoData = ArchlineSource.EnergyProject.SaveToDataSet();

                    // Connections are managed in steps 1 and 2 in that order. After that come the
                    // optional area splitting and slab-to-roof changes selected in the settings.
                    geoDatabase = new GeometryDB.GeometryDB( geoData, _globals );
                    geoDatabase.ManageConnections( 1 );
                    geoDatabase.ManageConnections( 2 );
                    if (_globals.AppSettings.ALReader_SplitMultiAreas)
                        {
                        geoDatabase.SplitMultipleAreas();
                        }
                    if (_globals.AppSettings.ALReader_SlabtoAirAsRoof)
                        {
                        geoDatabase.ChangeSlabsToRoofs();
                        }

                    startupFinished = true;
                    SetDataGrids();
                    // Small areas are handled after SetDataGrids, so their deleted state shows in
                    // the newly bound grids.
                    DeleteAreasSmallerThan();

                    dgvFloors.DataSource = geoData.BindingSourceFloors;
                    dgvZones.DataSource = geoData.BindingSourceZones;
                    dgvSets.DataSource = geoData.BindingSourceSets;

                    cellOverview_SelectedPageChanged( null, null );
                    PrepareBuildingsMenu();
                    lProgressText.Text = "";
                    pbEcoline.Value = 0;
                    cmdOIBSettings_Execute( null, null );
                    ResumeLayout();
                    startupFinished = true;
                    //manage new DataSet
                    ManageNewDataSet();
                    lProjectPath.Text = Resources.Msg_ProjectNotSaved;
                    View3DActive = true;
                    Draw3D( true );
                    Cursor = Cursors.Default;
                    }
                // This check runs after an import that succeeded. The failure paths have already
                // returned above.
                if (geoData.RoomBooks.Count == 0)
                    {
                    KryptonMessageBox.Show( Resources.Msg_NoRoomsFound, Resources.Title_Hint, MessageBoxButtons.OK, MessageBoxIcon.Warning );
                    }
                SetProjectChanged();
                cmdEditAssistantBuilding.Enabled = false;
                return true;
                }
            return false;
            }
        /// <summary>
        /// Runs the building assistant. The current project is first saved to a temp file, so
        /// Cancel can restore it, including its old save path. With newProject set, or no dataset
        /// yet, the assistant starts on an empty dataset. It returns true only when the assistant
        /// ends with OK and rooms exist.
        /// </summary>
        private bool ImportFromBuildingAssistant( bool newProject )
            {  
            if (AskForSave())
                {
                string oldProjectSaveFileName = projectSaveFileName;
                //set this temporarily
                string tempFile = Path.GetTempFileName();
                // SaveEcolineProject returns false when there is no project. In that case Cancel
                // falls back to a new empty dataset instead of reloading.
                bool oldProjectSaved = SaveEcolineProject( tempFile );
                if (geoData == null || newProject)
                    {
                    geoData = new GeometryDataSet();
                    geoData.Clear();
                    ManageNewDataSet();
                    }
                geoData.FixDB();
                SetDataGrids();
                startupFinished = true;

                var ba = new BuildingAForm( _globals, geoData );
                ba.ecoBAEvent += bform_ecoBAEvent;
                cbAll3D.Checked = true;
                bt3DZoomReset_Click( null, null );
                if (ba.ShowDialog() == DialogResult.Cancel)
                    {
                    if (oldProjectSaved)
                        {
                        // Reloading sets projectSaveFileName and the label to the temp file, so
                        // both are set back to the earlier values, or to unsaved when there was
                        // none.
                        OpenEcolineProject( tempFile );
                        if (oldProjectSaveFileName == null)
                            {
                            projectSaveFileName = "";
                            lProjectPath.Text = Resources.Msg_ProjectNotSaved;
                            }
                        else
                            {
                            projectSaveFileName = oldProjectSaveFileName;
                            lProjectPath.Text = projectSaveFileName;
                            }
                        }
                    else
                        {
                        geoData = new GeometryDataSet();
                        geoData.Clear();
                        geoDatabase = new GeometryDB.GeometryDB( geoData, _globals );
                        SetDataGrids();
                        ManageNewDataSet();
                        cmdEditAssistantBuilding.Enabled = false;
                        }
                    return false;
                    }
                else
                    {
                    if (geoData == null)
                        {
                        return false;
                        }
                    else
                        {
                        geoData.FixDB();
                        // Without any room rows the result is refused and nothing further is
                        // processed.
                        if (geoData.RoomBooks.Count == 0)
                            {
                            KryptonMessageBox.Show( Resources.Msg_NoRoomsFound, Resources.Title_Hint, MessageBoxButtons.OK, MessageBoxIcon.Warning );
                            return false;
                            }

                        geoDatabase = new GeometryDB.GeometryDB( geoData, _globals );
                        geoDatabase.ManageConnections( 1 );
                        geoDatabase.ManageConnections( 2 );
                        if (_globals.AppSettings.ALReader_SplitMultiAreas)
                            {
                            geoDatabase.SplitMultipleAreas();
                            }
                        if (_globals.AppSettings.ALReader_SlabtoAirAsRoof)
                            {
                            geoDatabase.ChangeSlabsToRoofs();
                            }

                        DeleteAreasSmallerThan();

                        dgvFloors.DataSource = geoData.BindingSourceFloors;
                        dgvZones.DataSource = geoData.BindingSourceZones;
                        dgvSets.DataSource = geoData.BindingSourceSets;

                        cellOverview_SelectedPageChanged( null, null );
                        PrepareBuildingsMenu();
                        lProgressText.Text = "";
                        pbEcoline.Value = 0;
                        // When the construction type is not set, the settings dialog asks for it.
                        // Otherwise default U-values are assigned from the stored type.
                        if (geoData.Projects[0].IsConstructionTypeNull())
                            {
                            cmdOIBSettings_Execute( null, null );
                            }
                        else
                            {
                            AssignDefaultUValues();
                            }
                        lProjectPath.Text = Resources.Msg_ProjectNotSaved;
                        //manage new DataSet
                        ManageNewDataSet();
                        View3DActive = true;
                        // Selecting all rows of the active top-level grid and firing its selection
                        // handler fills the dependent grids before the 3D view is drawn.
                        if (activeTopLevel == DataGrids.Floors)
                            {
                            dgvFloors.Focus();
                            dgvFloors.SelectAll();
                            dgvFloors_SelectionChanged( dgvFloors, new EventArgs() );
                            }
                        else
                            {
                            dgvZones.Focus();
                            dgvZones.SelectAll();
                            dgvZones_SelectionChanged( dgvZones, new EventArgs() );
                            }
                        Draw3D( true );
                        Cursor = Cursors.Default;
                        SetProjectChanged();
                        cmdEditAssistantBuilding.Enabled = true;
                        // rowUpdateActive is cleared here, so HighlightEnergyVals styles rows
                        // again.
                        rowUpdateActive = false;
                        return true;
                        }
                    }
                }
            return false;
            }

        /// <summary>
        /// Shows the page of the active top-level grid, Floors or Zones, and selects all its rows.
        /// </summary>
        private void SetTablesToState()
            {
            switch (activeTopLevel)
                {
                case DataGrids.Floors:
                    pageFloors.Select();
                    dgvFloors.SelectAll();
                    break;
                case DataGrids.Zones:
                    pageZones.Select();
                    dgvZones.SelectAll();
                    break;
                }
            }

        private void DoAutoSave()
            {
            // The autosave counter is reset before the write.
            _globals.AutoSaveCounter = 0;
            SaveEcolineProject( _globals.AutoSaveFileName );
            }

        private void SetStartingPosition()
            {
            // A stored width above zero marks saved window geometry. With none stored, the form
            // keeps its default placement.
            if (_globals.AppSettings.App_UIWindowWidth > 0)
                {
                Top = _globals.AppSettings.App_UIWindowTop;
                Left = _globals.AppSettings.App_UIWindowLeft;

                Width = _globals.AppSettings.App_UIWindowWidth;
                Height = _globals.AppSettings.App_UIWindowHeight;
                }
            }

        private void ecoline_SizeChanged( object sender, EventArgs e )
            {
            // Size and position are saved to the settings only while startupFinished is true, so
            // changes made while loading or importing are not stored.
            if (startupFinished)
                {
                _globals.AppSettings.App_UIWindowHeight = Height;
                _globals.AppSettings.App_UIWindowWidth = Width;
                }
            }

        private void ecoline_LocationChanged( object sender, EventArgs e )
            {
            if (startupFinished)
                {
                _globals.AppSettings.App_UIWindowTop = Top;
                _globals.AppSettings.App_UIWindowLeft = Left;
                }
            }

        private void SetupDockingProperties()
            {
            SetButtonGraphics();

            //turns docking on
            dockingManager.ManageWorkspace( dockingWorkspace );
            // The default layout is captured after docking is turned on but before any user layout
            // is loaded, so it keeps the designer arrangement.
            dockingManager.ManageFloating( this );

            //Save Layout as Default Layout
            defaultLayout = dockingManager.SaveConfigToArray();
            if (File.Exists( _globals.UserDataPath + "\\layout.xml" ))
                {
                //check if layout is valid
                XmlDocument xmltest = new XmlDocument();
                xmltest.Load( _globals.UserDataPath + "\\layout.xml" );
                string InnerXMLtest = xmltest.InnerXml;
                Regex regex = new Regex( "<KP" );
                int countKP = regex.Matches( InnerXMLtest ).Count;
                // A saved layout file is loaded only when it contains more than ten "<KP"
                // occurrences. Any other file is deleted and the default layout stays in use.
                if (countKP > 10)
                    {
                    dockingManager.LoadConfigFromFile( _globals.UserDataPath + "\\layout.xml" );
                    }
                else
                    {
                    File.Delete( _globals.UserDataPath + "\\layout.xml" );
                    }
                }
            CreateWindowMenuEntries();
            UpdateAllCells();
            }

        #endregion
        }
    }
