/*
 * Handles the main form's commands, window menu and docking events. Button images and the captions
 * of Krypton dialog buttons come from resources. The window menu has one check box per docking
 * page, tagged with the page's UniqueName; that tag is how menu state and page visibility are kept
 * in step when pages are switched, closed or reset. Workspace and floating events all reapply the
 * same cell styling. Command handlers work on the shared geoData dataset and act on whichever grid
 * has focus, dgvAreas or dgvOpenings. Areas are matched across copies by UniqueID and openings by
 * CadID.
 */
using System;
using System.IO;

using Clipper;
using ComponentFactory.Krypton.Docking;

using System.Windows.Forms;
using System.CodeDom.Compiler;
using System.ComponentModel;

using System.Drawing;

using ComponentFactory.Krypton.Toolkit;
using ComponentFactory.Krypton.Navigator;
using ComponentFactory.Krypton.Workspace;
using System.Collections;
using Geometry;

using System.Data;
using System.Diagnostics;
using System.Security.Policy;

using NorriRio.Properties;

using Microsoft.Win32;

using EPBDBauteildaten;


namespace NorriRio
{
    public partial class ecoline : KryptonForm
    {
        #region Buttongraphics and -tools

        /// <summary>
        /// Assigns the toolbar and window-button images, clears the toolbar header image, and sets
        /// the Krypton global button captions to the resource texts.
        /// </summary>
        private void SetButtonGraphics()
        {
            this.btShowAllAreas.Image = Resources.zone;
            this.btShowOuterWallsOnly.Image = Resources.outerWall;
            this.btShowInnerWallsOnly.Image = Resources.innerWall;
            this.btShowFloorsOnly.Image = Resources.floor;
            this.btShowSlabsOnly.Image = Resources.slab;
            this.btShowRoofsOnly.Image = Resources.roof;
            this.btNewEcoWindow.Image = Resources.window;
            this.btNewEcoDoor.Image = Resources.door;
            this.btNewEcoWall.Image = Resources.wall;
            this.btNewEcoFloor.Image = Resources.floor;
            this.btNewEcoSlab.Image = Resources.slab;
            this.btNewEcoRoof.Image = Resources.roof;

            btClose.Image = Resources.ButtonClose;
            btMinimize.Image = Resources.ButtonFormMinimize;
            btMaximize.Image = Resources.ButtonFormMaximize;

            // Disposes the old header image before dropping the reference, so its resources are
            // released right away rather than when the object is collected.
            if (hdToolBar.Values.Image != null)
            {
                hdToolBar.Values.Image.Dispose();
                hdToolBar.Values.Image = null;
            }

            // Krypton dialogs such as KryptonMessageBox take their button captions from these
            // global strings, so they appear in the resource language.
            kmEcoline.GlobalStrings.Abort = Resources.Bt_Abort;
            kmEcoline.GlobalStrings.Cancel = Resources.Bt_Cancel;
            kmEcoline.GlobalStrings.Close = Resources.Bt_Close;
            kmEcoline.GlobalStrings.Ignore = Resources.Bt_Ignore;
            kmEcoline.GlobalStrings.No = Resources.Bt_No;
            kmEcoline.GlobalStrings.OK = Resources.Bt_OK;
            kmEcoline.GlobalStrings.Retry = Resources.Bt_Retry;
            kmEcoline.GlobalStrings.Yes = Resources.Bt_Yes;
        }

        #endregion


        #region Window menu handling

        /// <summary>
        /// Clears the menu first so that calling this again never leaves duplicate entries. Then it
        /// adds one check box per docking page, followed by the reset entry.
        /// </summary>
        private void CreateWindowMenuEntries()
        {
            cmWindow.Items.Clear();

            foreach (KryptonPage page in dockingManager.Pages)
            {
                KryptonContextMenuCheckBox checkItem;
                // create a menu item with the checked status that matches the page mapped
                checkItem = new KryptonContextMenuCheckBox(page.Text);
                // SwitchPage and SwitchWindowMenuEntry find the page again by this UniqueName.
                checkItem.Tag = page.UniqueName;
                checkItem.Checked = page.Visible;
                checkItem.Click += new EventHandler(SwitchPage);

                cmWindow.Items.Add(checkItem);
            }

            KryptonContextMenuCheckButton resetLayoutItem = new KryptonContextMenuCheckButton(Resources.Menu_ResetToDefaultLayout);

            resetLayoutItem.Click += new EventHandler(miResetLayoutToDefault_Click);

            cmWindow.Items.Add(resetLayoutItem);
            
        }

        /// <summary>
        /// Restores the stored default layout, then checks every page entry. The reset entry is a
        /// check button rather than a check box, so the type test skips it.
        /// </summary>
        private void miResetLayoutToDefault_Click(object sender, EventArgs e)
        {
            dockingManager.LoadConfigFromArray(defaultLayout);

            foreach (KryptonContextMenuItemBase menuItem in cmWindow.Items)
            {
                if (menuItem is KryptonContextMenuCheckBox)
                {
                    KryptonContextMenuCheckBox item = menuItem as KryptonContextMenuCheckBox;
                    item.Checked = true;
                }
            }

            cmWindow.Close();
        }

        /// <summary>
        /// Shows or hides every page whose UniqueName equals the clicked item's Tag, applying the
        /// item's Checked state.
        /// </summary>
        private void SwitchPage(object sender, EventArgs e)
        {
            KryptonContextMenuCheckBox item = sender as KryptonContextMenuCheckBox;

            foreach (KryptonPage page in dockingManager.Pages)
            {
                // Tag is typed object, so this uses string.Equals(object). That compares the text
                // because Tag holds the UniqueName string.
                if (page.UniqueName.Equals(item.Tag))
                {
                    page.Visible = item.Checked;
                }
            }

        }

        #endregion

        #region Events concerning navigator handling

        /// <summary>
        /// Calls the matching grid's SelectionChanged handler with null arguments, so views that
        /// depend on that grid refresh for its current selection. Those handlers must therefore
        /// accept a null sender and null e. For the 3D page, focus moves to the view instead; any
        /// other page does nothing.
        /// </summary>
        private void dockingWorkspace_ActivePageChanged(object sender, ActivePageChangedEventArgs e)
        {
            if (e.NewPage == pageZones)
            {
                dgvZones_SelectionChanged(null, null);
                return;
            }

            if (e.NewPage == pageFloors)
            {
                dgvFloors_SelectionChanged(null, null);
                return;
            }

            if (e.NewPage == pageSets)
            {
                dgvSets_SelectionChanged(null, null);
                return;
            }

            if (e.NewPage == pageRooms)
            {
                dgvRooms_SelectionChanged(null, null);
                return;
            }

            if (e.NewPage == pageMappings)
            {
                dgvMappings_SelectionChanged(null, null);
                return;
            }


            if (e.NewPage == pageGraphics3D)
            {
                ehView3D.Focus();
                return;
            }
        }

        /// <summary>
        /// Restyles every cell. A cell with one page gets a plain header group, and one with two or
        /// more gets header tabs as well. For example, dropping a second page into a cell switches
        /// it to tabs on the next call. This runs after each event that can add, merge, float or
        /// drag cells.
        /// </summary>
        void UpdateAllCells()
        {
            foreach (KryptonWorkspaceCell cell in dockingManager.Cells)
            {
                if (cell.Pages.Count == 1)
                {
                    cell.NavigatorMode = NavigatorMode.HeaderGroup;
                }
                else
                {
                    cell.NavigatorMode = NavigatorMode.HeaderGroupTab;
                }

                // Put the close button inside the header
                cell.Bar.BarOrientation = VisualOrientation.Bottom;

                // Customize the header appearance
                cell.Header.HeaderVisibleSecondary = false;
                cell.Header.HeaderValuesPrimary.MapHeading = MapKryptonPageText.TextTitle;
                cell.Header.HeaderValuesPrimary.MapImage = MapKryptonPageImage.SmallMedium;
                cell.Header.HeaderStylePrimary = HeaderStyle.Primary;

                // Show close button (for all selected pages) all the time
                cell.Button.ButtonDisplayLogic = ButtonDisplayLogic.None;
            }
        }

        // Detect when a page close button is clicked
        private void dockingWorkspace_PageCloseClicked(object sender, UniqueNameEventArgs e)
        {
            // Remove the corresponding menu item from the window menu collection
            SwitchWindowMenuEntry(e.UniqueName);
        }

        // Detect when a page close button is clicked
        private void dockingManager_PageCloseRequest(object sender, CloseRequestEventArgs e)
        {
            // Remove the corresponding menu item from the window menu collection
            SwitchWindowMenuEntry(e.UniqueName);
        }

        /// <summary>
        /// Unchecks the menu entry for a page that was closed. Only check boxes carry a Tag, and
        /// the type test keeps the reset entry, whose Tag is never set, away from the Equals call.
        /// </summary>
        private void SwitchWindowMenuEntry(string UniqueName)
        {

            foreach (KryptonContextMenuItemBase menuItem in cmWindow.Items)
            {
                if (menuItem is KryptonContextMenuCheckBox)
                {
                    KryptonContextMenuCheckBox item = menuItem as KryptonContextMenuCheckBox;
                    if (item.Tag.Equals(UniqueName))
                    {
                        item.Checked = false;
                    }
                }
            }

        }

        /// <summary>
        /// Sets up each new cell so its close button hides the page instead of removing it;
        /// SwitchPage can then show the page again.
        /// </summary>
        private void dockingWorkspace_WorkspaceCellAdding(object sender, WorkspaceCellEventArgs e)
        {
            e.Cell.CloseAction += new EventHandler<CloseActionEventArgs>(Cell_CloseAction);

            UpdateAllCells();
        }

        private void Cell_CloseAction(object sender, CloseActionEventArgs e)
        {
            e.Action = CloseButtonAction.HidePage;
        }

        private void dockingManager_PageFloatingRequest(object sender, CancelUniqueNameEventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingWorkspace_CellPageInserting(object sender, KryptonPageEventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingWorkspace_CellCountChanged(object sender, EventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingWorkspace_AfterPageDrag(object sender, PageDragEndEventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingWorkspace_PageDrop(object sender, PageDropEventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingManager_FloatingWindowAdding(object sender, FloatingWindowEventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingManager_DoDragDropEnd(object sender, EventArgs e)
        {
            UpdateAllCells();
        }

        private void dockingManager_DoDragDropQuit(object sender, EventArgs e)
        {
            UpdateAllCells();
        }

        /// <summary>
        /// Floating windows bring their own workspace control. Hooking the same handler gives their
        /// cells the same close behaviour and styling.
        /// </summary>
        private void dockingManager_FloatspaceAdding(object sender, FloatspaceEventArgs e)
        {
            // Attach event to defined all cells themes and behaviors to floating forms
            e.FloatspaceControl.WorkspaceCellAdding += new EventHandler<WorkspaceCellEventArgs>(dockingWorkspace_WorkspaceCellAdding);
        }

        private void control_MouseEnter(object sender, EventArgs e)
        {
        }


        /// <summary>
        /// Hovering over the graphics cell focuses the 3D view, so input reaches it without a
        /// click.
        /// </summary>
        private void cellGraphics_MouseEnter(object sender, EventArgs e)
        {
            ehView3D.Focus();
        }

        /// <summary>
        /// Redraws the 2D view for the new page size through the shared view-change handler.
        /// </summary>
        private void pageGraphics2D_SizeChanged(object sender, EventArgs e)
        {
            viewChange_Click(sender, e);
        }

        #endregion

        #region General button handling

        /// <summary>
        /// Deletes alXMLFile before importing, so data left from an earlier import cannot be read.
        /// If the import fails, the method stops. Otherwise the session is cleared, building parts
        /// are exported, and the 3D view is redrawn.
        /// </summary>
        private void cmdImportFromARCHline_Execute(object sender, EventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;
            File.Delete(alXMLFile);

            if (!ImportARCHlineProject(alXMLFile))
                return;

            _ectSession = null;

            ExportBuildingPartsXMLToDirectory(true);
            Draw3D(true);
            
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Needs an activated command and an open project. It renders 320×200 preview images before
        /// writing. Without a preset ExportFileName the user picks a file, with the project name
        /// plus ".xml" suggested. With a preset name it writes there, brings the "Ecotech32" window
        /// forward, and then clears the name so the next export asks again.
        /// </summary>
        private void cmdExportToEcotech_Execute(object sender, EventArgs e)
        {
            if (!StartOnlyActivatedCommand())
                return;

            if (geoData.Projects.Count == 0)
            {
                KryptonMessageBox.Show(Resources.Msg_NoProjectOpened, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            Generate2DPreviewImages(320, 200, false);
            
            if (string.IsNullOrEmpty(_globals.ExportFileName))
            {
                sfEcotech.FileName = geoData.Projects[0].ProjectName + ".xml";

                if (sfEcotech.ShowDialog() == DialogResult.OK)
                {
                    EcotechWriter.EcotechWriter _ecoTechWriter = new EcotechWriter.EcotechWriter(sfEcotech.FileName, _globals);
                    _ecoTechWriter.WriteProject(geoData);
                }
            }
            else
            {
                EcotechWriter.EcotechWriter _ecoTechWriter = new EcotechWriter.EcotechWriter(_globals.ExportFileName, _globals);

                _globals.ActivateApplicationWindow("Ecotech32");

                _ecoTechWriter.WriteProject(geoData);
                _globals.ExportFileName = null;
            }

        }

        /// <summary>
        /// Only offers the file dialog after AskForSave returns true, and starts it in the default
        /// project folder.
        /// </summary>
        private void cmdImportALXMLFile_Execute(object sender, EventArgs e)
        {
            if (AskForSave())
            {
                OpenFileDialog ofd = new OpenFileDialog();
                ofd.AddExtension = true;
                ofd.DefaultExt = "*.xml";
                ofd.Filter = "XML|*.xml";
                ofd.InitialDirectory = _globals.AppSettings.App_DefaultProjectSavePath;

                if (ofd.ShowDialog() == DialogResult.OK)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    ImportARCHlineProject(ofd.FileName);
                    Cursor.Current = Cursors.Default;
                }

            }
        }

        private void cmdProjectOpen_Execute(object sender, EventArgs e)
        {
            OpenEcolineProject();
        }

        private void cmdProjectSave_Execute(object sender, EventArgs e)
        {
            SaveEcolineProject(false);
        }

        private void cmdProjectSaveAs_Execute(object sender, EventArgs e)
        {
            SaveEcolineProject(true);
        }

        /// <summary>
        /// Edits the first project's OIB data in a dialog that is filled from the row beforehand.
        /// </summary>
        private void cmdOIBSettings_Execute(object sender, EventArgs e)
        {
            if (geoData.Projects.Count == 0)
            {
                KryptonMessageBox.Show(Resources.Msg_NoProjectOpened, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            OIBSettings f = new OIBSettings(_globals);

            GeometryDB.GeometryDataSet.ProjectsRow rowProj = geoData.Projects[0];

            // Getters on a typed row throw when a column is null, and the empty catch swallows
            // that. The first throw also skips every later field, so those stay unfilled.
            try
            {
                f.tbBuildingYear.Text = rowProj.BuildingYear;
                f.cbBuildingType.Text = rowProj.BuildingType;
                f.cbConstructionType.Text = rowProj.ConstructionType;
                f.cbProvince.Text = rowProj.Province;
                f.cbProvision.Text = rowProj.Provision;
            }
            catch { }

            DialogResult dialogresult = f.ShowDialog();

            // Writes back on OK, and also after Cancel while BuildingYear is still null. So once
            // the dialog has been shown, the columns hold values, even if they are empty strings.
            // Default U-values are reassigned only on OK.
            if (dialogresult == DialogResult.OK || rowProj.IsBuildingYearNull())
            {
                rowProj.BuildingYear = f.tbBuildingYear.Text;
                rowProj.BuildingType = f.cbBuildingType.Text;
                rowProj.ConstructionType = f.cbConstructionType.Text;
                rowProj.Province = f.cbProvince.Text;
                rowProj.Provision = f.cbProvision.Text;

                if (dialogresult == DialogResult.OK)
                    AssignDefaultUValues();
            }
        }

        private void cmdPrintAreaListPDF_Execute(object sender, EventArgs e)
        {
            if (!StartOnlyActivatedCommand())
                return;

            if (geoData.Projects.Count == 0)
            {
                KryptonMessageBox.Show(Resources.Msg_NoProjectOpened, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            SaveFileDialog sfd = new SaveFileDialog();

            sfd.AddExtension = true;
            sfd.DefaultExt = "*.pdf";
            sfd.Filter = "PDF|*.pdf";

            // lProjectPath.Text holds either a file path or one of these two messages. Only a real
            // path is used to suggest the PDF name and folder; otherwise the project name and the
            // default folder are suggested.
            if (lProjectPath.Text != Resources.Msg_NoProjectOpened && lProjectPath.Text != Resources.Msg_ProjectNotSaved)
            {
                sfd.FileName = Path.GetFileNameWithoutExtension(lProjectPath.Text);
                sfd.InitialDirectory = Path.GetDirectoryName(Path.GetFullPath(lProjectPath.Text));
            }
            else
            {
                sfd.FileName = geoData.Projects[0].ProjectName;
                sfd.InitialDirectory = _globals.AppSettings.App_DefaultProjectSavePath;
            }

            if (sfd.ShowDialog() == DialogResult.OK)
            {
                Cursor.Current = Cursors.WaitCursor;

                // Progress reports go to the status bar through eco_ProgressEvent, which is reset
                // once writing finishes.
                PDFWriter _pdfWriter = new PDFWriter(Application.StartupPath, sfd.FileName, _globals);
                _pdfWriter.ProgressEvent += new ProgressEventHandler(eco_ProgressEvent);

                _pdfWriter.Write(geoData, true);

                lProgressText.Text = "";
                pbEcoline.Value = 0;

                // Shell execution opens the finished PDF with whatever program is registered for
                // PDF files.
                Process process = new Process();
                process.StartInfo.UseShellExecute = true;
                process.StartInfo.FileName = sfd.FileName;
                process.Start();
            }

            Cursor.Current = Cursors.Default;            
        }

        private void cmdAppSettings_Execute(object sender, EventArgs e)
        {
            // Only the main instance may change application settings.
            if (!_globals.isMainInstance)
            {
                KryptonMessageBox.Show(Resources.Msg_NotInitialInstance, Resources.Title_Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // The flag is set while the dialog is open and cleared before UpdateAreaNames and the
            // re-highlighting run. It is cleared again after the if, so it is false after both OK
            // and Cancel.
            rowUpdateActive = true;
            SettingsDlg dlg = new SettingsDlg(_globals);

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                Draw3D(false);
                rowUpdateActive = false;
                UpdateAreaNames();
                HighlightEnergyVals(dgvAreas, new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
                HighlightEnergyVals(dgvOpenings, new DataGridViewBindingCompleteEventArgs(ListChangedType.Reset));
            }
            rowUpdateActive = false;
        }

        private void cmAppAbout_Execute(object sender, EventArgs e)
        {
            new AboutDlg().ShowDialog();
        }

        private void cmdExit_Execute(object sender, EventArgs e)
        {
            CloseProgram();
        }

        /// <summary>
        /// CheckForUpdates fills in the dialog's message before the dialog is shown. Its result is
        /// ignored, so the dialog appears in every case.
        /// </summary>
        private void cmdUpdate_Execute(object sender, EventArgs e)
        {
            UpdateCheck uc = new UpdateCheck(false, _globals);
            uc.CheckForUpdates();

            uc.ShowDialog();
        }

        private void cmdBlog_Execute(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start("http://blog.example");
        }

        /// <summary>
        /// Acts on the focused grid only. For each selected row it unlinks the building part and
        /// clears both energy parameters. It then removes the mapping keyed by the area type and
        /// the old EnergyParam1. The same is repeated for every row sharing the selected row's
        /// UniqueID (for areas) or CadID (for openings), which includes the row itself.
        /// </summary>
        private void cmdDeleteMapping_Execute(object sender, EventArgs e)
        {
            if (dgvAreas.Focused)
            {
                foreach (DataGridViewRow row in dgvAreas.Rows)
                {
                    if (row.Selected)
                    {
                        GeometryDB.GeometryDataSet.AreasRow areaRow = ((row.DataBoundItem as System.Data.DataRowView).Row as GeometryDB.GeometryDataSet.AreasRow);

                        string oldID = areaRow.EnergyParam1;

                        //First remove the selected mapping
                        areaRow.GeoPropertiesRow.BuildingPartsRow = null;
                        areaRow.EnergyParam1 = "";
                        areaRow.EnergyParam2 = "";
                        DeleteSingleActualMapping(areaRow.AreaTypeID, oldID);

                        //Then repeat the procedure for all other samples of the same selected area
                        foreach (GeometryDB.GeometryDataSet.AreasRow otherRow in geoData.Areas)
                        {
                            if (otherRow.UniqueID == areaRow.UniqueID)
                            {
                                oldID = otherRow.EnergyParam1;

                                otherRow.GeoPropertiesRow.BuildingPartsRow = null;
                                otherRow.EnergyParam1 = "";
                                otherRow.EnergyParam2 = "";
                                DeleteSingleActualMapping(otherRow.AreaTypeID, oldID);
                            }
                        }
                    }
                }

                // ItemChanged redoes the energy highlighting after the mappings were cleared.
                HighlightEnergyVals(dgvAreas, new DataGridViewBindingCompleteEventArgs(ListChangedType.ItemChanged));
            }

            if (dgvOpenings.Focused)
            {
                foreach (DataGridViewRow row in dgvOpenings.Rows)
                {
                    if (row.Selected)
                    {
                        GeometryDB.GeometryDataSet.OpeningsRow openingRow = ((row.DataBoundItem as System.Data.DataRowView).Row as GeometryDB.GeometryDataSet.OpeningsRow);

                        string oldID = openingRow.EnergyParam1;

                        openingRow.GeoPropertiesRow.BuildingPartsRow = null;
                        openingRow.EnergyParam1 = "";
                        openingRow.EnergyParam2 = "";
                        DeleteSingleActualMapping(openingRow.AreaTypeID, oldID);

                        foreach (GeometryDB.GeometryDataSet.OpeningsRow otherRow in geoData.Openings)
                        {
                            if (otherRow.CadID == openingRow.CadID)
                            {
                                oldID = otherRow.EnergyParam1;

                                otherRow.GeoPropertiesRow.BuildingPartsRow = null;
                                otherRow.EnergyParam1 = "";
                                otherRow.EnergyParam2 = "";
                                DeleteSingleActualMapping(otherRow.AreaTypeID, oldID);
                            }
                        }
                    }
                }

                HighlightEnergyVals(dgvOpenings, new DataGridViewBindingCompleteEventArgs(ListChangedType.ItemChanged));
            }


        }

        /// <summary>
        /// Soft delete: marks the selected elements and their copies as Deleted without removing
        /// any rows.
        /// </summary>
        private void cmdDeleteElement_Execute(object sender, EventArgs e)
        {

            if (dgvAreas.Focused)
            {
                ElementDelResOperations(dgvAreas, true);
            }
            if (dgvOpenings.Focused)
            {
                ElementDelResOperations(dgvOpenings, true);
            }

        }

        /// <summary>
        /// Removes rows for good, after a confirmation. The else if means that at most one grid is
        /// processed.
        /// </summary>
        private void cmdFinalDeleteElementInDGV_Execute(object sender, EventArgs e)
        {
            if (dgvAreas.Focused)
            {
                ElementDelResOperations(dgvAreas, true, true);
            }
            else if (dgvOpenings.Focused)
            {
                ElementDelResOperations(dgvOpenings, true, true);
            }
        }

        /// <summary>
        /// Walks backwards because RecursiveDeleteDataRow removes rows, which shifts every later
        /// index. A forward loop would skip the row after each removal.
        /// </summary>
        private void cmdDeleteAllAsDeletedMarked_Execute(object sender, EventArgs e)
        {
            for (int i = geoData.Openings.Count - 1; i >= 0; i--)
            {
                if (geoData.Openings[i].GeoPropertiesRow.Deleted)
                    geoData.RecursiveDeleteDataRow(geoData.Openings[i]);
            }

            for (int i = geoData.Areas.Count - 1; i >= 0; i--)
            {
                if (geoData.Areas[i].GeoPropertiesRow.Deleted)
                    geoData.RecursiveDeleteDataRow(geoData.Areas[i]);
            }
        }

        private void cmdRestoreElement_Execute(object sender, EventArgs e)
        {
            if (dgvAreas.Focused)
            {
                ElementDelResOperations(dgvAreas, false);
            }
            if (dgvOpenings.Focused)
            {
                ElementDelResOperations(dgvOpenings, false);
            }
        }

        /// <summary>
        /// Sets Deleted to the value of delete on each selected row and on every copy of it (same
        /// UniqueID for areas, same CadID for openings). When finalDelete is set, it asks for
        /// confirmation first and then removes the copies and the row itself. The ID check keeps
        /// the selected row out of the copy loop, so it is removed only once, after its copies. For
        /// example, with rows whose AreaIDs are 1, 2 and 3 sharing UniqueID 7, selecting AreaID 2
        /// handles 3, then 1, then 2.
        /// </summary>
        private void ElementDelResOperations(KryptonDataGridView dgv, bool delete, bool finalDelete = false)
        {
            if (finalDelete)
            {
                // Answering No returns before anything is marked or removed.
                if (KryptonMessageBox.Show(string.Format(Resources.Msg_ReallyDelete, ""), Resources.Title_Hint, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    return;
            }

            if (dgv == dgvAreas)
            {
                foreach (DataGridViewRow row in dgvAreas.SelectedRows)
                {
                    GeometryDB.GeometryDataSet.AreasRow areaRow = ((row.DataBoundItem as System.Data.DataRowView).Row as GeometryDB.GeometryDataSet.AreasRow);
                    areaRow.GeoPropertiesRow.Deleted = delete;

                    // The loop runs backwards because final deletion removes rows from
                    // geoData.Areas while it is being walked.
                    for (int i = geoData.Areas.Count - 1; i >= 0; i--)
                    {
                        GeometryDB.GeometryDataSet.AreasRow otherRow = geoData.Areas[i];

                        if (otherRow.UniqueID == areaRow.UniqueID && otherRow.AreaID != areaRow.AreaID)
                        {
                            otherRow.GeoPropertiesRow.Deleted = delete;

                            if (finalDelete)
                            {
                                geoData.RecursiveDeleteDataRow(otherRow);
                            }

                        }
                    }

                    if (finalDelete)
                    {
                        geoData.RecursiveDeleteDataRow(areaRow);
                    }

                }
                HighlightEnergyVals(dgvAreas, new DataGridViewBindingCompleteEventArgs(ListChangedType.ItemChanged));
                dgvAreas.Invalidate();
            }

            if (dgv == dgvOpenings)
            {
                foreach (DataGridViewRow row in dgvOpenings.SelectedRows)
                {
                    GeometryDB.GeometryDataSet.OpeningsRow openingRow = (row.DataBoundItem as System.Data.DataRowView).Row as GeometryDB.GeometryDataSet.OpeningsRow;
                    openingRow.GeoPropertiesRow.Deleted = delete;

                    for (int i = geoData.Openings.Count - 1; i >= 0; i--)
                    {
                        GeometryDB.GeometryDataSet.OpeningsRow otherRow = geoData.Openings[i];

                        if (otherRow.CadID == openingRow.CadID && otherRow.OpeningID != openingRow.OpeningID)
                        {
                            otherRow.GeoPropertiesRow.Deleted = delete;

                            if (finalDelete)
                            {
                                geoData.RecursiveDeleteDataRow(otherRow);
                            }
                        }

                    }
                    if (finalDelete)
                    {
                        geoData.RecursiveDeleteDataRow(openingRow);
                    }

                }
                HighlightEnergyVals(dgvOpenings, new DataGridViewBindingCompleteEventArgs(ListChangedType.ItemChanged));
                dgvOpenings.Invalidate();
            }
            // The project is marked changed and the preview refreshed, whichever grid was passed
            // in.
            SetProjectChanged();
            UpdatePreview();
        }


        /// <summary>
        /// Converts each selected area's polygon to a profile through ClipperPolygon and draws it
        /// in ARCHline.
        /// </summary>
        private void cmdDrawInARCHline_Execute(object sender, EventArgs e)
        {

            if (dgvAreas.Focused)
            {
                foreach (DataGridViewRow row in dgvAreas.Rows)
                {
                    if (row.Selected)
                    {
                        GeometryDB.GeometryDataSet.AreasRow areaRow = ((row.DataBoundItem as System.Data.DataRowView).Row as GeometryDB.GeometryDataSet.AreasRow);

                        Clipper.ClipperPolygon cPolygon = new Clipper.ClipperPolygon(areaRow.GeoPropertiesRow.Polygon);

                        ADEWrapper.ADEProfile pLayout = cPolygon.ToADEProfile();

                        pLayout.DrawInARCHline();
                    }
                }
            }

        }


        /// <summary>
        /// Collects the CadIDs of the selected areas. When an area's own CadID is not positive, it
        /// falls back to its room's CadID, and an area with neither adds nothing. The list is sent
        /// even when it is empty, for example when dgvOpenings has focus.
        /// </summary>
        private void cmdShowInARCHline_Execute(object sender, EventArgs e)
        {
            ArrayList alSelectedIds = new ArrayList();

            if (dgvAreas.Focused)
            {
                foreach (DataGridViewRow row in dgvAreas.SelectedRows)
                {
                    GeometryDB.GeometryDataSet.AreasRow areaRow = (row.DataBoundItem as System.Data.DataRowView).Row as GeometryDB.GeometryDataSet.AreasRow;

                    

                    if (areaRow.CadID > 0)
                    {
                        alSelectedIds.Add(areaRow.CadID);
                    }
                    else if (areaRow.RoomBooksRow.CadID > 0)
                    {
                        alSelectedIds.Add(areaRow.RoomBooksRow.CadID);
                    }
                }
            }

            _ARCHlineConnection.ShowIDsInARCHline(alSelectedIds, true);

        }

        /// <summary>
        /// HandleRegistration runs after the activation dialog so that its result takes effect.
        /// </summary>
        private void cmdActivation_Execute(object sender, EventArgs e)
        {
            _globals.ShowActivationDialog();
            HandleRegistration();
        }

        #endregion


        private void cmdStartBuildingAssistant_Execute(object sender, EventArgs e)
        {
            ImportFromBuildingAssistant(true);
        }



    }
}
