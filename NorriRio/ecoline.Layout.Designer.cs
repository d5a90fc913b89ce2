namespace NorriRio
{
    partial class ecoline
    {

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ecoline));
            this.tsAreas = new System.Windows.Forms.ToolStrip();
            this.btShowRoofsOnly = new System.Windows.Forms.ToolStripButton();
            this.btShowSlabsOnly = new System.Windows.Forms.ToolStripButton();
            this.btShowFloorsOnly = new System.Windows.Forms.ToolStripButton();
            this.btShowInnerWallsOnly = new System.Windows.Forms.ToolStripButton();
            this.btShowOuterWallsOnly = new System.Windows.Forms.ToolStripButton();
            this.btShowAllAreas = new System.Windows.Forms.ToolStripButton();
            this.kmEcoline = new ComponentFactory.Krypton.Toolkit.KryptonManager(this.components);
            this.kpEcoline = new ComponentFactory.Krypton.Toolkit.KryptonPalette(this.components);
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.pbEcoline = new System.Windows.Forms.ToolStripProgressBar();
            this.lProgressText = new System.Windows.Forms.ToolStripStatusLabel();
            this.lProjectPath = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel2 = new System.Windows.Forms.ToolStripStatusLabel();
            this.lLicense = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel3 = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.hdToolBar = new ComponentFactory.Krypton.Toolkit.KryptonHeader();
            this.btMinimize = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.btMaximize = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.btClose = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.btBetaFeatures = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmBeta = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems9 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem19 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdStartBuildingAssistant = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.btHelp = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmHelp = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems5 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem17 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdActivation = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem15 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdUpdate = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem16 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdBlog = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem10 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdAppAbout = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.btSettings = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmdAppSettings = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.btWindow = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmWindow = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems6 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.btMappings = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmMappings = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems4 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem9 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdSaveMappings = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem8 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdLoadMappings = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.btBuildingAssistant = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmBuildingassistant = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems10 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem21 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.kryptonContextMenuItem22 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdEditAssistantBuilding = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.btProject = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmProject = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems7 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem23 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdProjectSettings = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem11 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdProjectOpen = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem12 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdProjectSave = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem20 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdProjectSaveAs = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem13 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdOIBSettings = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuSeparator5 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator();
            this.kryptonContextMenuItem14 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdPrintAreaListPDF = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuSeparator2 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator();
            this.btFile = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.cmFile = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems3 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem4 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdImportFromARCHline = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem5 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdExportToEcotech = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem6 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdImportALXMLFile = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem7 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdExit = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.dockingWorkspace = new ComponentFactory.Krypton.Docking.KryptonDockableWorkspace();
            this.kryptonWorkspaceSequence3 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence();
            this.kryptonWorkspaceCell3 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageEnergyList = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.toolStrip2 = new System.Windows.Forms.ToolStrip();
            this.btNewEcoRoof = new System.Windows.Forms.ToolStripButton();
            this.btNewEcoSlab = new System.Windows.Forms.ToolStripButton();
            this.btNewEcoFloor = new System.Windows.Forms.ToolStripButton();
            this.btNewEcoWall = new System.Windows.Forms.ToolStripButton();
            this.btNewEcoDoor = new System.Windows.Forms.ToolStripButton();
            this.btNewEcoWindow = new System.Windows.Forms.ToolStripButton();
            this.ehEcotechList = new System.Windows.Forms.Integration.ElementHost();
            this.kryptonWorkspaceCell4 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageEnergyDetails = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.tsDetails = new System.Windows.Forms.ToolStrip();
            this.btGenerateAlSet = new System.Windows.Forms.ToolStripButton();
            this.ehEcotechDetails = new System.Windows.Forms.Integration.ElementHost();
            this.kryptonWorkspaceSequence2 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence();
            this.kryptonWorkspaceSequence7 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence();
            this.cellOverview = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageZones = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.dgvZones = new ComponentFactory.Krypton.Toolkit.KryptonDataGridView();
            this.dgvZonesContextMenu = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addZoneToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pageFloors = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.dgvFloors = new ComponentFactory.Krypton.Toolkit.KryptonDataGridView();
            this.cellRooms = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageRooms = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.dgvRooms = new ComponentFactory.Krypton.Toolkit.KryptonDataGridView();
            this.pageSets = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.dgvSets = new ComponentFactory.Krypton.Toolkit.KryptonDataGridView();
            this.pageMappings = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.dgvMappings = new ComponentFactory.Krypton.Toolkit.KryptonDataGridView();
            this.cellGraphics = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageGraphics3D = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.bt3DZoomReset = new System.Windows.Forms.Button();
            this.bt3DZoomOut = new System.Windows.Forms.Button();
            this.bt3DZoomIn = new System.Windows.Forms.Button();
            this.cbAll3D = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.ehView3D = new System.Windows.Forms.Integration.ElementHost();
            this.pageGraphics2D = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.graphPanel = new System.Windows.Forms.Panel();
            this.cbShowTriRects = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.kryptonWorkspaceSequence6 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence();
            this.cellAreas = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageAreas = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.lAreasCount = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.dgvAreas = new NorriRio.KryptonDataGridViewEx();
            this.dgvElementsContextMenu = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems1 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem1 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdMappingDelete = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem2 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdDeleteElementInDGV = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem3 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdRestoreElementInDGV = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem24 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdFinalDeleteElementInDGV = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem18 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdDrawInARCHline = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem25 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdShowInARCHline = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonWorkspaceCell7 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.pageOpenings = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.dgvOpenings = new NorriRio.KryptonDataGridViewEx();
            this.sfEcotech = new System.Windows.Forms.SaveFileDialog();
            this.kryptonWorkspaceSequence1 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence();
            this.kryptonWorkspaceCell6 = new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell();
            this.kryptonPage1 = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.kryptonPage2 = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.kryptonPage4 = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.geometryDataSetBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.btTellaFen = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            this.dockingManager = new ComponentFactory.Krypton.Docking.KryptonDockingManager();
            this.kryptonContextMenuItems2 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuSeparator1 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator();
            this.kryptonContextMenuItems8 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuSeparator3 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator();
            this.kryptonContextMenuSeparator4 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator();
            this.cmdDeleteAllAsDeletedMarked = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem26 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.tsAreas.SuspendLayout();
            this.statusStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dockingWorkspace)).BeginInit();
            this.dockingWorkspace.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell3)).BeginInit();
            this.kryptonWorkspaceCell3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageEnergyList)).BeginInit();
            this.pageEnergyList.SuspendLayout();
            this.toolStrip2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell4)).BeginInit();
            this.kryptonWorkspaceCell4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageEnergyDetails)).BeginInit();
            this.pageEnergyDetails.SuspendLayout();
            this.tsDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cellOverview)).BeginInit();
            this.cellOverview.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageZones)).BeginInit();
            this.pageZones.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvZones)).BeginInit();
            this.dgvZonesContextMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageFloors)).BeginInit();
            this.pageFloors.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvFloors)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cellRooms)).BeginInit();
            this.cellRooms.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageRooms)).BeginInit();
            this.pageRooms.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRooms)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pageSets)).BeginInit();
            this.pageSets.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSets)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pageMappings)).BeginInit();
            this.pageMappings.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvMappings)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cellGraphics)).BeginInit();
            this.cellGraphics.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageGraphics3D)).BeginInit();
            this.pageGraphics3D.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageGraphics2D)).BeginInit();
            this.pageGraphics2D.SuspendLayout();
            this.graphPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cellAreas)).BeginInit();
            this.cellAreas.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageAreas)).BeginInit();
            this.pageAreas.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAreas)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell7)).BeginInit();
            this.kryptonWorkspaceCell7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageOpenings)).BeginInit();
            this.pageOpenings.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvOpenings)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell6)).BeginInit();
            this.kryptonWorkspaceCell6.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPage1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPage2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPage4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.geometryDataSetBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // tsAreas
            // 
            this.tsAreas.AllowMerge = false;
            this.tsAreas.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tsAreas, "tsAreas");
            this.tsAreas.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsAreas.ImageScalingSize = new System.Drawing.Size(28, 28);
            this.tsAreas.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btShowRoofsOnly,
            this.btShowSlabsOnly,
            this.btShowFloorsOnly,
            this.btShowInnerWallsOnly,
            this.btShowOuterWallsOnly,
            this.btShowAllAreas});
            this.tsAreas.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.tsAreas.MinimumSize = new System.Drawing.Size(0, 30);
            this.tsAreas.Name = "tsAreas";
            this.tsAreas.Stretch = true;
            // 
            // btShowRoofsOnly
            // 
            this.btShowRoofsOnly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btShowRoofsOnly, "btShowRoofsOnly");
            this.btShowRoofsOnly.Name = "btShowRoofsOnly";
            this.btShowRoofsOnly.Click += new System.EventHandler(this.roofsVisible_Click);
            // 
            // btShowSlabsOnly
            // 
            this.btShowSlabsOnly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btShowSlabsOnly, "btShowSlabsOnly");
            this.btShowSlabsOnly.Name = "btShowSlabsOnly";
            this.btShowSlabsOnly.Click += new System.EventHandler(this.slabsVisible_Click);
            // 
            // btShowFloorsOnly
            // 
            this.btShowFloorsOnly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btShowFloorsOnly, "btShowFloorsOnly");
            this.btShowFloorsOnly.Name = "btShowFloorsOnly";
            this.btShowFloorsOnly.Click += new System.EventHandler(this.floorsVisible_Click);
            // 
            // btShowInnerWallsOnly
            // 
            this.btShowInnerWallsOnly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btShowInnerWallsOnly, "btShowInnerWallsOnly");
            this.btShowInnerWallsOnly.Name = "btShowInnerWallsOnly";
            this.btShowInnerWallsOnly.Click += new System.EventHandler(this.innerWallsVisible_Click);
            // 
            // btShowOuterWallsOnly
            // 
            this.btShowOuterWallsOnly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btShowOuterWallsOnly, "btShowOuterWallsOnly");
            this.btShowOuterWallsOnly.Name = "btShowOuterWallsOnly";
            this.btShowOuterWallsOnly.Click += new System.EventHandler(this.outerWallsVisible_Click);
            // 
            // btShowAllAreas
            // 
            this.btShowAllAreas.BackColor = System.Drawing.Color.LightGray;
            this.btShowAllAreas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btShowAllAreas, "btShowAllAreas");
            this.btShowAllAreas.Name = "btShowAllAreas";
            this.btShowAllAreas.Click += new System.EventHandler(this.allAreasVisible_Click);
            // 
            // kmEcoline
            // 
            this.kmEcoline.GlobalPalette = this.kpEcoline;
            this.kmEcoline.GlobalPaletteMode = ComponentFactory.Krypton.Toolkit.PaletteModeManager.Custom;
            // 
            // kpEcoline
            // 
            this.kpEcoline.BasePaletteMode = ComponentFactory.Krypton.Toolkit.PaletteMode.Office2010Silver;
            this.kpEcoline.ButtonSpecs.Close.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonSpecs.Close.Image")));
            this.kpEcoline.ButtonSpecs.Common.Style = ((ComponentFactory.Krypton.Toolkit.PaletteButtonStyle)(resources.GetObject("kpEcoline.ButtonSpecs.Common.Style")));
            this.kpEcoline.ButtonSpecs.FormClose.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonSpecs.FormClose.Image")));
            this.kpEcoline.ButtonSpecs.FormMax.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonSpecs.FormMax.Image")));
            this.kpEcoline.ButtonSpecs.FormMin.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonSpecs.FormMin.Image")));
            this.kpEcoline.ButtonSpecs.FormRestore.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonSpecs.FormRestore.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.OverrideDefault.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedNormal.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedPressed.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCheckedTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateCommon.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateCommon.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateDisabled.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateNormal.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StatePressed.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Back.Image")));
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterMiddle;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonButtonSpec.StateTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedNormal.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedNormal.Back.Color2 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedNormal.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedNormal.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedNormal.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedPressed.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedPressed.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedPressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedPressed.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedPressed.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedPressed.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedTracking.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedTracking.Back.Color2 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedTracking.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedTracking.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedTracking.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCheckedTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateCommon.Border.Rounding = 8;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StatePressed.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StatePressed.Back.Color2 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StatePressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StatePressed.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StatePressed.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateTracking.Back.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.False;
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateTracking.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonLowProfile.StateTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.OverrideDefault.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonStandalone.OverrideDefault.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.OverrideDefault.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonStandalone.OverrideDefault.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.OverrideDefault.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonStandalone.OverrideDefault.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedNormal.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedNormal.Back.Color2 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedNormal.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedNormal.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedNormal.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedNormal.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedPressed.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedPressed.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedPressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedPressed.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedPressed.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedTracking.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedTracking.Back.Color2 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedTracking.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedTracking.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCheckedTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCommon.Border.Rounding = 8;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateCommon.Content.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateNormal.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StatePressed.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StatePressed.Back.Color2 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StatePressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StatePressed.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StatePressed.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateTracking.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateTracking.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateTracking.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateTracking.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateTracking.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ButtonStyles.ButtonStandalone.StateTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ContextMenu.StateCommon.ControlOuter.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ContextMenu.StateCommon.ControlOuter.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.ContextMenu.StateCommon.ControlOuter.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ControlStyles.ControlCommon.StateCommon.Border.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ControlStyles.ControlCommon.StateCommon.Border.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ControlStyles.ControlCommon.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ControlStyles.ControlCommon.StateCommon.Border.Draw = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.kpEcoline.ControlStyles.ControlCommon.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ControlStyles.ControlCommon.StateDisabled.Border.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.ControlStyles.ControlCommon.StateDisabled.Border.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ControlStyles.ControlCommon.StateDisabled.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.ControlStyles.ControlCommon.StateDisabled.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.DragDrop.DropDockActive = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.DragDrop.Feedback = ComponentFactory.Krypton.Toolkit.PaletteDragFeedback.Square;
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.FormStyles.FormCommon.StateCommon.Back.Image")));
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.BottomRight;
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Border.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Border.Rounding = 0;
            this.kpEcoline.FormStyles.FormCommon.StateCommon.Border.Width = 1;
            this.kpEcoline.GridStyles.GridCommon.StateCommon.Background.Color1 = System.Drawing.Color.White;
            this.kpEcoline.GridStyles.GridCommon.StateCommon.Background.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.GridStyles.GridCommon.StateCommon.BackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelClient;
            this.kpEcoline.GridStyles.GridCommon.StateCommon.HeaderColumn.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.GridStyles.GridCommon.StateCommon.HeaderColumn.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(178)))), ((int)(((byte)(178)))), ((int)(((byte)(178)))));
            this.kpEcoline.GridStyles.GridCommon.StateCommon.HeaderColumn.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.GridStyles.GridCommon.StateCommon.HeaderRow.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(214)))), ((int)(((byte)(214)))));
            this.kpEcoline.GridStyles.GridCommon.StateCommon.HeaderRow.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.GridStyles.GridCommon.StateSelected.DataCell.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.HeaderGroup.StateCommon.PrimaryHeaderPadding = new System.Windows.Forms.Padding(-1, -1, -1, 15);
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(62)))), ((int)(((byte)(88)))), ((int)(((byte)(27)))));
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Back.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.HeaderStyles.HeaderForm.StateCommon.Back.Image")));
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Back.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.CenterLeft;
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Border.Rounding = 0;
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Border.Width = 0;
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Content.Padding = new System.Windows.Forms.Padding(100, -1, -1, -1);
            this.kpEcoline.HeaderStyles.HeaderForm.StateCommon.Content.ShortText.Color1 = System.Drawing.Color.White;
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Back.Color1 = System.Drawing.Color.White;
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Back.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(178)))), ((int)(((byte)(178)))), ((int)(((byte)(178)))));
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Border.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Border.Rounding = 8;
            this.kpEcoline.HeaderStyles.HeaderPrimary.StateCommon.Border.Width = 1;
            this.kpEcoline.HeaderStyles.HeaderSecondary.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.HeaderStyles.HeaderSecondary.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.HeaderStyles.HeaderSecondary.StateDisabled.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.HeaderStyles.HeaderSecondary.StateDisabled.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.HeaderStyles.HeaderSecondary.StateDisabled.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.Images.CheckBox.CheckedDisabled = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.CheckedDisabled")));
            this.kpEcoline.Images.CheckBox.CheckedNormal = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.CheckedNormal")));
            this.kpEcoline.Images.CheckBox.CheckedPressed = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.CheckedPressed")));
            this.kpEcoline.Images.CheckBox.CheckedTracking = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.CheckedTracking")));
            this.kpEcoline.Images.CheckBox.IndeterminateDisabled = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.IndeterminateDisabled")));
            this.kpEcoline.Images.CheckBox.IndeterminateNormal = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.IndeterminateNormal")));
            this.kpEcoline.Images.CheckBox.IndeterminatePressed = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.IndeterminatePressed")));
            this.kpEcoline.Images.CheckBox.IndeterminateTracking = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.IndeterminateTracking")));
            this.kpEcoline.Images.CheckBox.UncheckedDisabled = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.UncheckedDisabled")));
            this.kpEcoline.Images.CheckBox.UncheckedNormal = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.UncheckedNormal")));
            this.kpEcoline.Images.CheckBox.UncheckedPressed = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.UncheckedPressed")));
            this.kpEcoline.Images.CheckBox.UncheckedTracking = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.CheckBox.UncheckedTracking")));
            this.kpEcoline.Images.RadioButton.CheckedDisabled = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.CheckedDisabled")));
            this.kpEcoline.Images.RadioButton.CheckedNormal = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.CheckedNormal")));
            this.kpEcoline.Images.RadioButton.CheckedPressed = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.CheckedPressed")));
            this.kpEcoline.Images.RadioButton.CheckedTracking = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.CheckedTracking")));
            this.kpEcoline.Images.RadioButton.UncheckedDisabled = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.UncheckedDisabled")));
            this.kpEcoline.Images.RadioButton.UncheckedNormal = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.UncheckedNormal")));
            this.kpEcoline.Images.RadioButton.UncheckedPressed = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.UncheckedPressed")));
            this.kpEcoline.Images.RadioButton.UncheckedTracking = ((System.Drawing.Image)(resources.GetObject("kpEcoline.Images.RadioButton.UncheckedTracking")));
            this.kpEcoline.InputControlStyles.InputControlStandalone.StateActive.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.InputControlStyles.InputControlStandalone.StateActive.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.PanelStyles.PanelClient.StateCommon.Color1 = System.Drawing.Color.White;
            this.kpEcoline.PanelStyles.PanelCustom1.StateCommon.Color1 = System.Drawing.Color.White;
            this.kpEcoline.PanelStyles.PanelCustom1.StateCommon.Image = ((System.Drawing.Image)(resources.GetObject("kpEcoline.PanelStyles.PanelCustom1.StateCommon.Image")));
            this.kpEcoline.PanelStyles.PanelCustom1.StateCommon.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.BottomRight;
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StateCommon.Back.Color1 = System.Drawing.Color.Transparent;
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StatePressed.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StatePressed.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StateTracking.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.SeparatorStyles.SeparatorCustom1.StateTracking.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.TabStyles.TabHighProfile.StateSelected.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TabStyles.TabHighProfile.StateSelected.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TabStyles.TabHighProfile.StateSelected.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.kpEcoline.TabStyles.TabHighProfile.StateSelected.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.TabStyles.TabHighProfile.StateTracking.Back.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TabStyles.TabHighProfile.StateTracking.Back.Color2 = System.Drawing.Color.Transparent;
            this.kpEcoline.TabStyles.TabHighProfile.StateTracking.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TabStyles.TabHighProfile.StateTracking.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.TabStyles.TabLowProfile.StateCommon.Border.Color2 = System.Drawing.Color.White;
            this.kpEcoline.TabStyles.TabLowProfile.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.TabStyles.TabLowProfile.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.TabStyles.TabStandardProfile.StateCommon.Border.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TabStyles.TabStandardProfile.StateCommon.Border.Color2 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TabStyles.TabStandardProfile.StateCommon.Border.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.GlassBottom;
            this.kpEcoline.TabStyles.TabStandardProfile.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
            this.kpEcoline.ToolMenuStatus.Button.ButtonCheckedGradientBegin = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonCheckedGradientEnd = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonCheckedGradientMiddle = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.Button.ButtonCheckedHighlightBorder = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonPressedBorder = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonPressedGradientBegin = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonPressedGradientEnd = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonPressedGradientMiddle = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.Button.ButtonPressedHighlightBorder = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonSelectedBorder = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.ButtonSelectedGradientBegin = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.Button.ButtonSelectedGradientEnd = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.Button.ButtonSelectedGradientMiddle = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.Button.ButtonSelectedHighlightBorder = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.CheckBackground = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.Button.CheckPressedBackground = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Button.CheckSelectedBackground = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Grip.GripDark = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Grip.GripLight = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.Menu.MenuBorder = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemBorder = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemPressedGradientBegin = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemPressedGradientEnd = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemPressedGradientMiddle = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemSelected = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemSelectedGradientBegin = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Menu.MenuItemSelectedGradientEnd = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.MenuStrip.MenuStripGradientBegin = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.MenuStrip.MenuStripGradientEnd = System.Drawing.Color.Transparent;
            this.kpEcoline.ToolMenuStatus.Separator.SeparatorDark = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.ToolMenuStatus.Separator.SeparatorLight = System.Drawing.Color.FromArgb(((int)(((byte)(232)))), ((int)(((byte)(232)))), ((int)(((byte)(232)))));
            this.kpEcoline.ToolMenuStatus.StatusStrip.StatusStripGradientBegin = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.StatusStrip.StatusStripGradientEnd = System.Drawing.Color.FromArgb(((int)(((byte)(178)))), ((int)(((byte)(178)))), ((int)(((byte)(178)))));
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripBorder = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripContentPanelGradientBegin = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripContentPanelGradientEnd = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripDropDownBackground = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripGradientBegin = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripGradientEnd = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripGradientMiddle = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripPanelGradientBegin = System.Drawing.Color.White;
            this.kpEcoline.ToolMenuStatus.ToolStrip.ToolStripPanelGradientEnd = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.OverrideFocus.Position.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.OverrideFocus.Position.Color2 = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.OverrideFocus.Position.Color3 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.OverrideFocus.Position.Color4 = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.OverrideFocus.Position.Color5 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.StatePressed.Position.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.StatePressed.Position.Color2 = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.StatePressed.Position.Color3 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.StatePressed.Position.Color4 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.StatePressed.Position.Color5 = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.StateTracking.Position.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.StateTracking.Position.Color2 = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.StateTracking.Position.Color3 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            this.kpEcoline.TrackBar.StateTracking.Position.Color4 = System.Drawing.Color.White;
            this.kpEcoline.TrackBar.StateTracking.Position.Color5 = System.Drawing.Color.FromArgb(((int)(((byte)(140)))), ((int)(((byte)(198)))), ((int)(((byte)(63)))));
            // 
            // statusStrip1
            // 
            resources.ApplyResources(this.statusStrip1, "statusStrip1");
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.pbEcoline,
            this.lProgressText,
            this.lProjectPath,
            this.toolStripStatusLabel2,
            this.lLicense,
            this.toolStripStatusLabel3,
            this.toolStripStatusLabel1});
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode;
            this.statusStrip1.SizingGrip = false;
            // 
            // pbEcoline
            // 
            resources.ApplyResources(this.pbEcoline, "pbEcoline");
            this.pbEcoline.Name = "pbEcoline";
            // 
            // lProgressText
            // 
            resources.ApplyResources(this.lProgressText, "lProgressText");
            this.lProgressText.Name = "lProgressText";
            // 
            // lProjectPath
            // 
            resources.ApplyResources(this.lProjectPath, "lProjectPath");
            this.lProjectPath.Name = "lProjectPath";
            this.lProjectPath.Spring = true;
            // 
            // toolStripStatusLabel2
            // 
            this.toolStripStatusLabel2.Name = "toolStripStatusLabel2";
            resources.ApplyResources(this.toolStripStatusLabel2, "toolStripStatusLabel2");
            // 
            // lLicense
            // 
            this.lLicense.Name = "lLicense";
            resources.ApplyResources(this.lLicense, "lLicense");
            // 
            // toolStripStatusLabel3
            // 
            this.toolStripStatusLabel3.Name = "toolStripStatusLabel3";
            resources.ApplyResources(this.toolStripStatusLabel3, "toolStripStatusLabel3");
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            resources.ApplyResources(this.toolStripStatusLabel1, "toolStripStatusLabel1");
            // 
            // hdToolBar
            // 
            this.hdToolBar.AllowButtonSpecToolTips = true;
            resources.ApplyResources(this.hdToolBar, "hdToolBar");
            this.hdToolBar.ButtonSpecs.AddRange(new ComponentFactory.Krypton.Toolkit.ButtonSpecAny[] {
            this.btMinimize,
            this.btMaximize,
            this.btClose,
            this.btBetaFeatures,
            this.btHelp,
            this.btSettings,
            this.btWindow,
            this.btMappings,
            this.btBuildingAssistant,
            this.btProject,
            this.btFile});
            this.hdToolBar.Name = "hdToolBar";
            this.hdToolBar.Values.Description = resources.GetString("hdToolBar.Values.Description");
            this.hdToolBar.Values.Heading = resources.GetString("hdToolBar.Values.Heading");
            // 
            // btMinimize
            // 
            resources.ApplyResources(this.btMinimize, "btMinimize");
            this.btMinimize.UniqueName = "039709A8D7954ADA0DA24B969F20A3FB";
            this.btMinimize.Click += new System.EventHandler(this.btMinimizeApp_Click);
            // 
            // btMaximize
            // 
            resources.ApplyResources(this.btMaximize, "btMaximize");
            this.btMaximize.UniqueName = "8071E99739704EB565AB1EDEDE482E4F";
            this.btMaximize.Click += new System.EventHandler(this.btMaximizeApp_Click);
            // 
            // btClose
            // 
            resources.ApplyResources(this.btClose, "btClose");
            this.btClose.UniqueName = "35E6BBC0063946FB30A1F1DE082B9081";
            this.btClose.Click += new System.EventHandler(this.cmdExit_Execute);
            // 
            // btBetaFeatures
            // 
            resources.ApplyResources(this.btBetaFeatures, "btBetaFeatures");
            this.btBetaFeatures.KryptonContextMenu = this.cmBeta;
            this.btBetaFeatures.UniqueName = "3B97DC757AD14A37AE864C481C1909DE";
            this.cmBeta.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems9});
            this.kryptonContextMenuItems9.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem19});
            this.kryptonContextMenuItem19.KryptonCommand = this.cmdStartBuildingAssistant;
            resources.ApplyResources(this.kryptonContextMenuItem19, "kryptonContextMenuItem19");
            resources.ApplyResources(this.cmdStartBuildingAssistant, "cmdStartBuildingAssistant");
            this.cmdStartBuildingAssistant.Execute += new System.EventHandler(this.cmdStartBuildingAssistant_Execute);
            // 
            // btHelp
            // 
            resources.ApplyResources(this.btHelp, "btHelp");
            this.btHelp.KryptonContextMenu = this.cmHelp;
            this.btHelp.UniqueName = "19C545ED97FC4215E4A5A6841F219F8B";
            this.cmHelp.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems5});
            this.kryptonContextMenuItems5.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem17,
            this.kryptonContextMenuItem15,
            this.kryptonContextMenuItem16,
            this.kryptonContextMenuItem10});
            this.kryptonContextMenuItem17.KryptonCommand = this.cmdActivation;
            resources.ApplyResources(this.kryptonContextMenuItem17, "kryptonContextMenuItem17");
            resources.ApplyResources(this.cmdActivation, "cmdActivation");
            this.cmdActivation.Execute += new System.EventHandler(this.cmdActivation_Execute);
            // 
            // kryptonContextMenuItem15
            // 
            this.kryptonContextMenuItem15.KryptonCommand = this.cmdUpdate;
            resources.ApplyResources(this.kryptonContextMenuItem15, "kryptonContextMenuItem15");
            resources.ApplyResources(this.cmdUpdate, "cmdUpdate");
            this.cmdUpdate.Execute += new System.EventHandler(this.cmdUpdate_Execute);
            // 
            // kryptonContextMenuItem16
            // 
            this.kryptonContextMenuItem16.KryptonCommand = this.cmdBlog;
            resources.ApplyResources(this.kryptonContextMenuItem16, "kryptonContextMenuItem16");
            resources.ApplyResources(this.cmdBlog, "cmdBlog");
            this.cmdBlog.Execute += new System.EventHandler(this.cmdBlog_Execute);
            // 
            // kryptonContextMenuItem10
            // 
            this.kryptonContextMenuItem10.KryptonCommand = this.cmdAppAbout;
            resources.ApplyResources(this.kryptonContextMenuItem10, "kryptonContextMenuItem10");
            resources.ApplyResources(this.cmdAppAbout, "cmdAppAbout");
            this.cmdAppAbout.Execute += new System.EventHandler(this.cmAppAbout_Execute);
            // 
            // btSettings
            // 
            resources.ApplyResources(this.btSettings, "btSettings");
            this.btSettings.KryptonCommand = this.cmdAppSettings;
            this.btSettings.UniqueName = "8A84B2CAD0F8486F10932604FECCCBEF";
            resources.ApplyResources(this.cmdAppSettings, "cmdAppSettings");
            this.cmdAppSettings.Execute += new System.EventHandler(this.cmdAppSettings_Execute);
            // 
            // btWindow
            // 
            resources.ApplyResources(this.btWindow, "btWindow");
            this.btWindow.KryptonContextMenu = this.cmWindow;
            this.btWindow.UniqueName = "8913189F3E3D4C0473B493B9E3E1B6D8";
            this.cmWindow.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems6});
            // 
            // btMappings
            // 
            resources.ApplyResources(this.btMappings, "btMappings");
            this.btMappings.KryptonContextMenu = this.cmMappings;
            this.btMappings.UniqueName = "6120226F1C6D4962518C861C0EC458E6";
            this.cmMappings.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems4});
            this.kryptonContextMenuItems4.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem9,
            this.kryptonContextMenuItem8});
            this.kryptonContextMenuItem9.KryptonCommand = this.cmdSaveMappings;
            resources.ApplyResources(this.kryptonContextMenuItem9, "kryptonContextMenuItem9");
            resources.ApplyResources(this.cmdSaveMappings, "cmdSaveMappings");
            this.cmdSaveMappings.Execute += new System.EventHandler(this.cmdSaveMappings_Ececute);
            // 
            // kryptonContextMenuItem8
            // 
            this.kryptonContextMenuItem8.KryptonCommand = this.cmdLoadMappings;
            resources.ApplyResources(this.kryptonContextMenuItem8, "kryptonContextMenuItem8");
            resources.ApplyResources(this.cmdLoadMappings, "cmdLoadMappings");
            this.cmdLoadMappings.Execute += new System.EventHandler(this.cmdLoadMappings_Execute);
            // 
            // btBuildingAssistant
            // 
            resources.ApplyResources(this.btBuildingAssistant, "btBuildingAssistant");
            this.btBuildingAssistant.KryptonContextMenu = this.cmBuildingassistant;
            this.btBuildingAssistant.UniqueName = "77D7BCA7F5BA4C7A1F826C05800CF676";
            this.cmBuildingassistant.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems10});
            this.kryptonContextMenuItems10.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem21,
            this.kryptonContextMenuItem22});
            this.kryptonContextMenuItem21.KryptonCommand = this.cmdStartBuildingAssistant;
            resources.ApplyResources(this.kryptonContextMenuItem21, "kryptonContextMenuItem21");
            this.kryptonContextMenuItem22.KryptonCommand = this.cmdEditAssistantBuilding;
            resources.ApplyResources(this.kryptonContextMenuItem22, "kryptonContextMenuItem22");
            resources.ApplyResources(this.cmdEditAssistantBuilding, "cmdEditAssistantBuilding");
            this.cmdEditAssistantBuilding.Execute += new System.EventHandler(this.cmdEditAssistantBuilding_Execute);
            // 
            // btProject
            // 
            resources.ApplyResources(this.btProject, "btProject");
            this.btProject.KryptonContextMenu = this.cmProject;
            this.btProject.UniqueName = "885A09832A3843C66489E40770EEFEE9";
            this.cmProject.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems7,
            this.kryptonContextMenuSeparator2});
            this.kryptonContextMenuItems7.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem23,
            this.kryptonContextMenuItem11,
            this.kryptonContextMenuItem12,
            this.kryptonContextMenuItem20,
            this.kryptonContextMenuItem13,
            this.kryptonContextMenuSeparator5,
            this.kryptonContextMenuItem14});
            this.kryptonContextMenuItem23.KryptonCommand = this.cmdProjectSettings;
            resources.ApplyResources(this.kryptonContextMenuItem23, "kryptonContextMenuItem23");
            resources.ApplyResources(this.cmdProjectSettings, "cmdProjectSettings");
            this.cmdProjectSettings.Execute += new System.EventHandler(this.cmdProjectSettings_Execute);
            // 
            // kryptonContextMenuItem11
            // 
            this.kryptonContextMenuItem11.KryptonCommand = this.cmdProjectOpen;
            resources.ApplyResources(this.kryptonContextMenuItem11, "kryptonContextMenuItem11");
            resources.ApplyResources(this.cmdProjectOpen, "cmdProjectOpen");
            this.cmdProjectOpen.Execute += new System.EventHandler(this.cmdProjectOpen_Execute);
            // 
            // kryptonContextMenuItem12
            // 
            this.kryptonContextMenuItem12.KryptonCommand = this.cmdProjectSave;
            resources.ApplyResources(this.kryptonContextMenuItem12, "kryptonContextMenuItem12");
            resources.ApplyResources(this.cmdProjectSave, "cmdProjectSave");
            this.cmdProjectSave.Execute += new System.EventHandler(this.cmdProjectSave_Execute);
            // 
            // kryptonContextMenuItem20
            // 
            this.kryptonContextMenuItem20.KryptonCommand = this.cmdProjectSaveAs;
            resources.ApplyResources(this.kryptonContextMenuItem20, "kryptonContextMenuItem20");
            resources.ApplyResources(this.cmdProjectSaveAs, "cmdProjectSaveAs");
            this.cmdProjectSaveAs.Execute += new System.EventHandler(this.cmdProjectSaveAs_Execute);
            // 
            // kryptonContextMenuItem13
            // 
            this.kryptonContextMenuItem13.KryptonCommand = this.cmdOIBSettings;
            resources.ApplyResources(this.kryptonContextMenuItem13, "kryptonContextMenuItem13");
            resources.ApplyResources(this.cmdOIBSettings, "cmdOIBSettings");
            this.cmdOIBSettings.Execute += new System.EventHandler(this.cmdOIBSettings_Execute);
            // 
            // kryptonContextMenuItem14
            // 
            this.kryptonContextMenuItem14.KryptonCommand = this.cmdPrintAreaListPDF;
            resources.ApplyResources(this.kryptonContextMenuItem14, "kryptonContextMenuItem14");
            resources.ApplyResources(this.cmdPrintAreaListPDF, "cmdPrintAreaListPDF");
            this.cmdPrintAreaListPDF.Execute += new System.EventHandler(this.cmdPrintAreaListPDF_Execute);
            // 
            // btFile
            // 
            resources.ApplyResources(this.btFile, "btFile");
            this.btFile.KryptonContextMenu = this.cmFile;
            this.btFile.UniqueName = "D3B7F38E44FF4976318359FA87BD35B2";
            this.cmFile.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems3});
            this.kryptonContextMenuItems3.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem4,
            this.kryptonContextMenuItem5,
            this.kryptonContextMenuItem6,
            this.kryptonContextMenuItem7});
            this.kryptonContextMenuItem4.KryptonCommand = this.cmdImportFromARCHline;
            resources.ApplyResources(this.kryptonContextMenuItem4, "kryptonContextMenuItem4");
            resources.ApplyResources(this.cmdImportFromARCHline, "cmdImportFromARCHline");
            this.cmdImportFromARCHline.Execute += new System.EventHandler(this.cmdImportFromARCHline_Execute);
            // 
            // kryptonContextMenuItem5
            // 
            this.kryptonContextMenuItem5.KryptonCommand = this.cmdExportToEcotech;
            resources.ApplyResources(this.kryptonContextMenuItem5, "kryptonContextMenuItem5");
            resources.ApplyResources(this.cmdExportToEcotech, "cmdExportToEcotech");
            this.cmdExportToEcotech.Execute += new System.EventHandler(this.cmdExportToEcotech_Execute);
            // 
            // kryptonContextMenuItem6
            // 
            this.kryptonContextMenuItem6.KryptonCommand = this.cmdImportALXMLFile;
            resources.ApplyResources(this.kryptonContextMenuItem6, "kryptonContextMenuItem6");
            resources.ApplyResources(this.cmdImportALXMLFile, "cmdImportALXMLFile");
            this.cmdImportALXMLFile.Execute += new System.EventHandler(this.cmdImportALXMLFile_Execute);
            // 
            // kryptonContextMenuItem7
            // 
            this.kryptonContextMenuItem7.KryptonCommand = this.cmdExit;
            resources.ApplyResources(this.kryptonContextMenuItem7, "kryptonContextMenuItem7");
            resources.ApplyResources(this.cmdExit, "cmdExit");
            this.cmdExit.Execute += new System.EventHandler(this.cmdExit_Execute);
            // 
            // dockingWorkspace
            // 
            resources.ApplyResources(this.dockingWorkspace, "dockingWorkspace");
            this.dockingWorkspace.AutoHiddenHost = false;
            this.dockingWorkspace.CompactFlags = ((ComponentFactory.Krypton.Workspace.CompactFlags)(0));
            this.dockingWorkspace.Name = "dockingWorkspace";
            this.dockingWorkspace.Root.Children.AddRange(new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence[] {
            this.kryptonWorkspaceSequence3,
            this.kryptonWorkspaceSequence2});
            this.dockingWorkspace.Root.UniqueName = "21E6B9D52A764038C2969E386C6D28D6";
            this.dockingWorkspace.Root.WorkspaceControl = this.dockingWorkspace;
            this.dockingWorkspace.SeparatorStyle = ComponentFactory.Krypton.Toolkit.SeparatorStyle.Custom1;
            this.dockingWorkspace.ShowMaximizeButton = false;
            this.dockingWorkspace.StateCommon.Back.Color1 = System.Drawing.Color.Transparent;
            this.dockingWorkspace.StateCommon.Back.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.Linear;
            this.dockingWorkspace.TabStop = true;
            this.dockingWorkspace.CellPageInserting += new System.EventHandler<ComponentFactory.Krypton.Navigator.KryptonPageEventArgs>(this.dockingWorkspace_CellPageInserting);
            this.dockingWorkspace.PageCloseClicked += new System.EventHandler<ComponentFactory.Krypton.Docking.UniqueNameEventArgs>(this.dockingWorkspace_PageCloseClicked);
            this.dockingWorkspace.CellCountChanged += new System.EventHandler(this.dockingWorkspace_CellCountChanged);
            this.dockingWorkspace.WorkspaceCellAdding += new System.EventHandler<ComponentFactory.Krypton.Workspace.WorkspaceCellEventArgs>(this.dockingWorkspace_WorkspaceCellAdding);
            this.dockingWorkspace.ActivePageChanged += new System.EventHandler<ComponentFactory.Krypton.Workspace.ActivePageChangedEventArgs>(this.dockingWorkspace_ActivePageChanged);
            this.dockingWorkspace.AfterPageDrag += new System.EventHandler<ComponentFactory.Krypton.Navigator.PageDragEndEventArgs>(this.dockingWorkspace_AfterPageDrag);
            this.dockingWorkspace.PageDrop += new System.EventHandler<ComponentFactory.Krypton.Navigator.PageDropEventArgs>(this.dockingWorkspace_PageDrop);
            // 
            // kryptonWorkspaceSequence3
            // 
            this.kryptonWorkspaceSequence3.Children.AddRange(new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell[] {
            this.kryptonWorkspaceCell3,
            this.kryptonWorkspaceCell4});
            this.kryptonWorkspaceSequence3.Orientation = System.Windows.Forms.Orientation.Vertical;
            this.kryptonWorkspaceSequence3.StarSize = "20*,80*";
            this.kryptonWorkspaceSequence3.UniqueName = "7E7CBA73ABCD4B6F65AE8D677CFA609D";
            this.kryptonWorkspaceSequence3.WorkspaceControl = null;
            // 
            // kryptonWorkspaceCell3
            // 
            this.kryptonWorkspaceCell3.AllowPageDrag = true;
            this.kryptonWorkspaceCell3.AllowTabFocus = false;
            this.kryptonWorkspaceCell3.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.kryptonWorkspaceCell3.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.kryptonWorkspaceCell3.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.TextTitle;
            this.kryptonWorkspaceCell3.Header.HeaderVisibleSecondary = false;
            this.kryptonWorkspaceCell3.Name = "kryptonWorkspaceCell3";
            this.kryptonWorkspaceCell3.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroup;
            this.kryptonWorkspaceCell3.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageEnergyList});
            this.kryptonWorkspaceCell3.SelectedIndex = 0;
            this.kryptonWorkspaceCell3.StarSize = "33*,67*";
            this.kryptonWorkspaceCell3.ToolTips.AllowButtonSpecToolTips = true;
            this.kryptonWorkspaceCell3.ToolTips.AllowPageToolTips = true;
            this.kryptonWorkspaceCell3.UniqueName = "497C9FF3451F4CEE8DA68B041F79ECA6";
            // 
            // pageEnergyList
            // 
            this.pageEnergyList.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageEnergyList.Controls.Add(this.toolStrip2);
            this.pageEnergyList.Controls.Add(this.ehEcotechList);
            this.pageEnergyList.Flags = 65534;
            resources.ApplyResources(this.pageEnergyList, "pageEnergyList");
            this.pageEnergyList.LastVisibleSet = true;
            this.pageEnergyList.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageEnergyList.Name = "pageEnergyList";
            this.pageEnergyList.UniqueName = "6435FBBA5C1747F869910C75B143F630";
            // 
            // toolStrip2
            // 
            this.toolStrip2.AllowMerge = false;
            this.toolStrip2.BackColor = System.Drawing.Color.Transparent;
            this.toolStrip2.CanOverflow = false;
            resources.ApplyResources(this.toolStrip2, "toolStrip2");
            this.toolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip2.ImageScalingSize = new System.Drawing.Size(28, 28);
            this.toolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btNewEcoRoof,
            this.btNewEcoSlab,
            this.btNewEcoFloor,
            this.btNewEcoWall,
            this.btNewEcoDoor,
            this.btNewEcoWindow});
            this.toolStrip2.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            this.toolStrip2.MinimumSize = new System.Drawing.Size(0, 30);
            this.toolStrip2.Name = "toolStrip2";
            this.toolStrip2.Stretch = true;
            // 
            // btNewEcoRoof
            // 
            this.btNewEcoRoof.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btNewEcoRoof, "btNewEcoRoof");
            this.btNewEcoRoof.Name = "btNewEcoRoof";
            this.btNewEcoRoof.Click += new System.EventHandler(this.btECONewRoof_Click);
            // 
            // btNewEcoSlab
            // 
            this.btNewEcoSlab.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btNewEcoSlab, "btNewEcoSlab");
            this.btNewEcoSlab.Name = "btNewEcoSlab";
            this.btNewEcoSlab.Click += new System.EventHandler(this.btECONewSlab_Click);
            // 
            // btNewEcoFloor
            // 
            this.btNewEcoFloor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btNewEcoFloor, "btNewEcoFloor");
            this.btNewEcoFloor.Name = "btNewEcoFloor";
            this.btNewEcoFloor.Click += new System.EventHandler(this.btECONewFloor_Click);
            // 
            // btNewEcoWall
            // 
            this.btNewEcoWall.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btNewEcoWall, "btNewEcoWall");
            this.btNewEcoWall.Name = "btNewEcoWall";
            this.btNewEcoWall.Click += new System.EventHandler(this.btEcoNewWall_Click);
            // 
            // btNewEcoDoor
            // 
            this.btNewEcoDoor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btNewEcoDoor, "btNewEcoDoor");
            this.btNewEcoDoor.Name = "btNewEcoDoor";
            this.btNewEcoDoor.Click += new System.EventHandler(this.btECONewDoor_Click);
            // 
            // btNewEcoWindow
            // 
            this.btNewEcoWindow.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btNewEcoWindow, "btNewEcoWindow");
            this.btNewEcoWindow.Name = "btNewEcoWindow";
            this.btNewEcoWindow.Click += new System.EventHandler(this.btECONewWindow_Click);
            // 
            // ehEcotechList
            // 
            resources.ApplyResources(this.ehEcotechList, "ehEcotechList");
            this.ehEcotechList.BackColor = System.Drawing.Color.Transparent;
            this.ehEcotechList.BackColorTransparent = true;
            this.ehEcotechList.Name = "ehEcotechList";
            this.ehEcotechList.Child = null;
            // 
            // kryptonWorkspaceCell4
            // 
            this.kryptonWorkspaceCell4.AllowPageDrag = true;
            this.kryptonWorkspaceCell4.AllowTabFocus = false;
            this.kryptonWorkspaceCell4.Bar.TabStyle = ComponentFactory.Krypton.Toolkit.TabStyle.StandardProfile;
            this.kryptonWorkspaceCell4.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.kryptonWorkspaceCell4.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.kryptonWorkspaceCell4.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.TextTitle;
            this.kryptonWorkspaceCell4.Header.HeaderVisibleSecondary = false;
            this.kryptonWorkspaceCell4.Name = "kryptonWorkspaceCell4";
            this.kryptonWorkspaceCell4.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroup;
            this.kryptonWorkspaceCell4.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageEnergyDetails});
            this.kryptonWorkspaceCell4.SelectedIndex = 0;
            this.kryptonWorkspaceCell4.StarSize = "67*,33*";
            this.kryptonWorkspaceCell4.ToolTips.AllowButtonSpecToolTips = true;
            this.kryptonWorkspaceCell4.ToolTips.AllowPageToolTips = true;
            this.kryptonWorkspaceCell4.UniqueName = "202F64F9AFD748BAA7B3ACBF35A8BB2C";
            // 
            // pageEnergyDetails
            // 
            this.pageEnergyDetails.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageEnergyDetails.Controls.Add(this.tsDetails);
            this.pageEnergyDetails.Controls.Add(this.ehEcotechDetails);
            this.pageEnergyDetails.Flags = 65534;
            resources.ApplyResources(this.pageEnergyDetails, "pageEnergyDetails");
            this.pageEnergyDetails.LastVisibleSet = true;
            this.pageEnergyDetails.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageEnergyDetails.Name = "pageEnergyDetails";
            this.pageEnergyDetails.UniqueName = "B1FC47AA4ECA450D3481AC097E5CEFA0";
            // 
            // tsDetails
            // 
            this.tsDetails.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tsDetails, "tsDetails");
            this.tsDetails.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsDetails.ImageScalingSize = new System.Drawing.Size(28, 28);
            this.tsDetails.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btGenerateAlSet});
            this.tsDetails.Name = "tsDetails";
            // 
            // btGenerateAlSet
            // 
            this.btGenerateAlSet.BackColor = System.Drawing.Color.LightGray;
            this.btGenerateAlSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.btGenerateAlSet, "btGenerateAlSet");
            this.btGenerateAlSet.Name = "btGenerateAlSet";
            this.btGenerateAlSet.Click += new System.EventHandler(this.btGenerateAlSet_Click);
            // 
            // ehEcotechDetails
            // 
            this.ehEcotechDetails.BackColor = System.Drawing.Color.Transparent;
            this.ehEcotechDetails.BackColorTransparent = true;
            resources.ApplyResources(this.ehEcotechDetails, "ehEcotechDetails");
            this.ehEcotechDetails.Name = "ehEcotechDetails";
            this.ehEcotechDetails.Child = null;
            // 
            // kryptonWorkspaceSequence2
            // 
            this.kryptonWorkspaceSequence2.Children.AddRange(new ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence[] {
            this.kryptonWorkspaceSequence7,
            this.kryptonWorkspaceSequence6});
            this.kryptonWorkspaceSequence2.Orientation = System.Windows.Forms.Orientation.Vertical;
            this.kryptonWorkspaceSequence2.UniqueName = "D397642E38EB46B481AFFD16B17EF546";
            this.kryptonWorkspaceSequence2.WorkspaceControl = null;
            // 
            // kryptonWorkspaceSequence7
            // 
            this.kryptonWorkspaceSequence7.Children.AddRange(new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell[] {
            this.cellOverview,
            this.cellRooms,
            this.cellGraphics});
            this.kryptonWorkspaceSequence7.UniqueName = "A14E023C95DE4521A0A450AD86EB9AB3";
            this.kryptonWorkspaceSequence7.WorkspaceControl = null;
            // 
            // cellOverview
            // 
            this.cellOverview.AllowPageDrag = true;
            this.cellOverview.AllowTabFocus = false;
            this.cellOverview.Bar.BarMinimumHeight = 0;
            this.cellOverview.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.cellOverview.Bar.CheckButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.Alternate;
            this.cellOverview.Bar.TabStyle = ComponentFactory.Krypton.Toolkit.TabStyle.StandardProfile;
            this.cellOverview.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.cellOverview.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.cellOverview.Header.HeaderPositionBar = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.cellOverview.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.TextTitle;
            this.cellOverview.Header.HeaderValuesPrimary.MapImage = ((ComponentFactory.Krypton.Navigator.MapKryptonPageImage)(resources.GetObject("cellOverview.Header.HeaderValuesPrimary.MapImage")));
            this.cellOverview.Header.HeaderVisibleSecondary = false;
            this.cellOverview.Name = "cellOverview";
            this.cellOverview.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroupTab;
            this.cellOverview.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageZones,
            this.pageFloors});
            this.cellOverview.SelectedIndex = 0;
            this.cellOverview.ToolTips.AllowButtonSpecToolTips = true;
            this.cellOverview.ToolTips.AllowPageToolTips = true;
            this.cellOverview.UniqueName = "6E770DB990CC46316FB7B95512792362";
            this.cellOverview.SelectedPageChanged += new System.EventHandler(this.cellOverview_SelectedPageChanged);
            // 
            // pageZones
            // 
            this.pageZones.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageZones.Controls.Add(this.dgvZones);
            this.pageZones.Flags = 65534;
            resources.ApplyResources(this.pageZones, "pageZones");
            this.pageZones.LastVisibleSet = true;
            this.pageZones.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageZones.Name = "pageZones";
            this.pageZones.UniqueName = "B5D2E69B34BB464712816DD1AF774A6E";
            this.pageZones.Enter += new System.EventHandler(this.pageZones_Enter);
            // 
            // dgvZones
            // 
            this.dgvZones.AllowDrop = true;
            this.dgvZones.AllowUserToAddRows = false;
            this.dgvZones.AllowUserToResizeRows = false;
            this.dgvZones.ContextMenuStrip = this.dgvZonesContextMenu;
            resources.ApplyResources(this.dgvZones, "dgvZones");
            this.dgvZones.Name = "dgvZones";
            this.dgvZones.RowHeadersVisible = false;
            this.dgvZones.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvZones.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvZones_CellFormatting);
            this.dgvZones.CellMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvZones_CellMouseClick);
            this.dgvZones.SelectionChanged += new System.EventHandler(this.dgvZones_SelectionChanged);
            this.dgvZones.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvZones_DragDrop);
            this.dgvZones.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvZones.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            this.dgvZones.MouseEnter += new System.EventHandler(this.control_MouseEnter);
            this.dgvZones.MouseLeave += new System.EventHandler(this.dgvZones_MouseLeave);
            // 
            // dgvZonesContextMenu
            // 
            resources.ApplyResources(this.dgvZonesContextMenu, "dgvZonesContextMenu");
            this.dgvZonesContextMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addZoneToolStripMenuItem});
            this.dgvZonesContextMenu.Name = "dgvZonesContextMenu";
            // 
            // addZoneToolStripMenuItem
            // 
            this.addZoneToolStripMenuItem.Name = "addZoneToolStripMenuItem";
            resources.ApplyResources(this.addZoneToolStripMenuItem, "addZoneToolStripMenuItem");
            // 
            // pageFloors
            // 
            this.pageFloors.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageFloors.Controls.Add(this.dgvFloors);
            this.pageFloors.Flags = 65534;
            resources.ApplyResources(this.pageFloors, "pageFloors");
            this.pageFloors.LastVisibleSet = true;
            this.pageFloors.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageFloors.Name = "pageFloors";
            this.pageFloors.UniqueName = "16CB0464DEFE433B22A1EF096A905875";
            this.pageFloors.Enter += new System.EventHandler(this.pageFloors_Enter);
            // 
            // dgvFloors
            // 
            this.dgvFloors.AllowDrop = true;
            this.dgvFloors.AllowUserToAddRows = false;
            this.dgvFloors.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvFloors, "dgvFloors");
            this.dgvFloors.MultiSelect = false;
            this.dgvFloors.Name = "dgvFloors";
            this.dgvFloors.RowHeadersVisible = false;
            this.dgvFloors.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvFloors.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvFloors_CellFormatting);
            this.dgvFloors.SelectionChanged += new System.EventHandler(this.dgvFloors_SelectionChanged);
            this.dgvFloors.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvFloors_DragDrop);
            this.dgvFloors.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvFloors.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            // 
            // cellRooms
            // 
            this.cellRooms.AllowPageDrag = true;
            this.cellRooms.AllowTabFocus = false;
            this.cellRooms.Bar.BarMinimumHeight = 0;
            this.cellRooms.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.cellRooms.Bar.TabStyle = ComponentFactory.Krypton.Toolkit.TabStyle.StandardProfile;
            this.cellRooms.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.cellRooms.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.cellRooms.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.TextTitle;
            this.cellRooms.Header.HeaderValuesPrimary.MapImage = ((ComponentFactory.Krypton.Navigator.MapKryptonPageImage)(resources.GetObject("cellRooms.Header.HeaderValuesPrimary.MapImage")));
            this.cellRooms.Header.HeaderVisibleSecondary = false;
            this.cellRooms.Name = "cellRooms";
            this.cellRooms.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroupTab;
            this.cellRooms.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageRooms,
            this.pageSets,
            this.pageMappings});
            this.cellRooms.SelectedIndex = 0;
            this.cellRooms.ToolTips.AllowButtonSpecToolTips = true;
            this.cellRooms.ToolTips.AllowPageToolTips = true;
            this.cellRooms.UniqueName = "7F1BD9916A61424221B29604F032D0A0";
            // 
            // pageRooms
            // 
            this.pageRooms.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageRooms.Controls.Add(this.dgvRooms);
            this.pageRooms.Flags = 65534;
            resources.ApplyResources(this.pageRooms, "pageRooms");
            this.pageRooms.LastVisibleSet = true;
            this.pageRooms.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageRooms.Name = "pageRooms";
            this.pageRooms.UniqueName = "8ABBBEBFBD6F413CFDBCEDEFF2D5BF68";
            this.pageRooms.Enter += new System.EventHandler(this.pageRooms_Enter);
            // 
            // dgvRooms
            // 
            this.dgvRooms.AllowDrop = true;
            this.dgvRooms.AllowUserToAddRows = false;
            this.dgvRooms.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvRooms, "dgvRooms");
            this.dgvRooms.Name = "dgvRooms";
            this.dgvRooms.RowHeadersVisible = false;
            this.dgvRooms.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvRooms.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvRooms_CellContentClick);
            this.dgvRooms.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvRooms_CellFormatting);
            this.dgvRooms.SelectionChanged += new System.EventHandler(this.dgvRooms_SelectionChanged);
            this.dgvRooms.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvRooms_DragDrop);
            this.dgvRooms.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvRooms.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            this.dgvRooms.DragLeave += new System.EventHandler(this.dgv_DragLeave);
            this.dgvRooms.MouseEnter += new System.EventHandler(this.control_MouseEnter);
            this.dgvRooms.MouseMove += new System.Windows.Forms.MouseEventHandler(this.dgvRooms_MouseMove);
            // 
            // pageSets
            // 
            this.pageSets.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageSets.Controls.Add(this.dgvSets);
            this.pageSets.Flags = 65534;
            resources.ApplyResources(this.pageSets, "pageSets");
            this.pageSets.LastVisibleSet = true;
            this.pageSets.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageSets.Name = "pageSets";
            this.pageSets.UniqueName = "0040B6A3188F4865EBBF60C713BC25A4";
            this.pageSets.Enter += new System.EventHandler(this.pageSets_Enter);
            // 
            // dgvSets
            // 
            this.dgvSets.AllowDrop = true;
            this.dgvSets.AllowUserToAddRows = false;
            this.dgvSets.AllowUserToDeleteRows = false;
            this.dgvSets.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvSets, "dgvSets");
            this.dgvSets.Name = "dgvSets";
            this.dgvSets.ReadOnly = true;
            this.dgvSets.RowHeadersVisible = false;
            this.dgvSets.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvSets.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvSets_CellFormatting);
            this.dgvSets.SelectionChanged += new System.EventHandler(this.dgvSets_SelectionChanged);
            this.dgvSets.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvSets_DragDrop);
            this.dgvSets.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvSets.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            // 
            // pageMappings
            // 
            this.pageMappings.AllowDrop = true;
            this.pageMappings.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageMappings.Controls.Add(this.dgvMappings);
            this.pageMappings.Flags = 65534;
            this.pageMappings.LastVisibleSet = true;
            this.pageMappings.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageMappings.Name = "pageMappings";
            resources.ApplyResources(this.pageMappings, "pageMappings");
            this.pageMappings.UniqueName = "3769C2CF27EB4F01199D5CFD610DC1B3";
            this.pageMappings.Enter += new System.EventHandler(this.pageMappings_Enter);
            // 
            // dgvMappings
            // 
            this.dgvMappings.AllowDrop = true;
            this.dgvMappings.AllowUserToAddRows = false;
            this.dgvMappings.AllowUserToDeleteRows = false;
            this.dgvMappings.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvMappings, "dgvMappings");
            this.dgvMappings.Name = "dgvMappings";
            this.dgvMappings.ReadOnly = true;
            this.dgvMappings.RowHeadersVisible = false;
            this.dgvMappings.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvMappings.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvMappings_CellFormatting);
            this.dgvMappings.SelectionChanged += new System.EventHandler(this.dgvMappings_SelectionChanged);
            this.dgvMappings.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvMappings_DragDrop);
            this.dgvMappings.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvMappings.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            // 
            // cellGraphics
            // 
            this.cellGraphics.AllowPageDrag = true;
            this.cellGraphics.AllowTabFocus = false;
            this.cellGraphics.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.cellGraphics.Bar.TabStyle = ComponentFactory.Krypton.Toolkit.TabStyle.StandardProfile;
            this.cellGraphics.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.cellGraphics.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.cellGraphics.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.TextTitle;
            this.cellGraphics.Header.HeaderValuesSecondary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.None;
            this.cellGraphics.Header.HeaderVisibleSecondary = false;
            this.cellGraphics.Name = "cellGraphics";
            this.cellGraphics.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroupTab;
            this.cellGraphics.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageGraphics3D,
            this.pageGraphics2D});
            this.cellGraphics.SelectedIndex = 0;
            this.cellGraphics.ToolTips.AllowButtonSpecToolTips = true;
            this.cellGraphics.ToolTips.AllowPageToolTips = true;
            this.cellGraphics.UniqueName = "FF292DA24373451F6AA6438DE7B256F2";
            this.cellGraphics.MouseEnter += new System.EventHandler(this.cellGraphics_MouseEnter);
            // 
            // pageGraphics3D
            // 
            this.pageGraphics3D.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageGraphics3D.Controls.Add(this.bt3DZoomReset);
            this.pageGraphics3D.Controls.Add(this.bt3DZoomOut);
            this.pageGraphics3D.Controls.Add(this.bt3DZoomIn);
            this.pageGraphics3D.Controls.Add(this.cbAll3D);
            this.pageGraphics3D.Controls.Add(this.ehView3D);
            this.pageGraphics3D.Flags = 65534;
            resources.ApplyResources(this.pageGraphics3D, "pageGraphics3D");
            this.pageGraphics3D.LastVisibleSet = true;
            this.pageGraphics3D.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageGraphics3D.Name = "pageGraphics3D";
            this.pageGraphics3D.UniqueName = "81722E6A041646588BAFB01428062FA0";
            // 
            // bt3DZoomReset
            // 
            resources.ApplyResources(this.bt3DZoomReset, "bt3DZoomReset");
            this.bt3DZoomReset.BackColor = System.Drawing.Color.Transparent;
            this.bt3DZoomReset.Name = "bt3DZoomReset";
            this.bt3DZoomReset.UseVisualStyleBackColor = false;
            this.bt3DZoomReset.Click += new System.EventHandler(this.bt3DZoomReset_Click);
            // 
            // bt3DZoomOut
            // 
            resources.ApplyResources(this.bt3DZoomOut, "bt3DZoomOut");
            this.bt3DZoomOut.BackColor = System.Drawing.Color.Transparent;
            this.bt3DZoomOut.Name = "bt3DZoomOut";
            this.bt3DZoomOut.UseVisualStyleBackColor = false;
            this.bt3DZoomOut.Click += new System.EventHandler(this.bt3DZoomOut_Click);
            // 
            // bt3DZoomIn
            // 
            resources.ApplyResources(this.bt3DZoomIn, "bt3DZoomIn");
            this.bt3DZoomIn.BackColor = System.Drawing.Color.Transparent;
            this.bt3DZoomIn.Name = "bt3DZoomIn";
            this.bt3DZoomIn.UseVisualStyleBackColor = false;
            this.bt3DZoomIn.Click += new System.EventHandler(this.bt3DZoomIn_Click);
            // 
            // cbAll3D
            // 
            resources.ApplyResources(this.cbAll3D, "cbAll3D");
            this.cbAll3D.Checked = true;
            this.cbAll3D.CheckState = System.Windows.Forms.CheckState.Checked;
            this.cbAll3D.Name = "cbAll3D";
            this.cbAll3D.Values.Text = resources.GetString("cbAll3D.Values.Text");
            this.cbAll3D.CheckedChanged += new System.EventHandler(this.viewChange_Click);
            // 
            // ehView3D
            // 
            this.ehView3D.BackColor = System.Drawing.Color.Transparent;
            this.ehView3D.BackColorTransparent = true;
            resources.ApplyResources(this.ehView3D, "ehView3D");
            this.ehView3D.Name = "ehView3D";
            this.ehView3D.Child = null;
            // 
            // pageGraphics2D
            // 
            this.pageGraphics2D.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageGraphics2D.Controls.Add(this.graphPanel);
            this.pageGraphics2D.Flags = 65534;
            resources.ApplyResources(this.pageGraphics2D, "pageGraphics2D");
            this.pageGraphics2D.LastVisibleSet = true;
            this.pageGraphics2D.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageGraphics2D.Name = "pageGraphics2D";
            this.pageGraphics2D.UniqueName = "5A3B1F2C64664160EF983C759B4D08FC";
            this.pageGraphics2D.SizeChanged += new System.EventHandler(this.pageGraphics2D_SizeChanged);
            // 
            // graphPanel
            // 
            this.graphPanel.Controls.Add(this.cbShowTriRects);
            resources.ApplyResources(this.graphPanel, "graphPanel");
            this.graphPanel.Name = "graphPanel";
            // 
            // cbShowTriRects
            // 
            resources.ApplyResources(this.cbShowTriRects, "cbShowTriRects");
            this.cbShowTriRects.Name = "cbShowTriRects";
            this.cbShowTriRects.Values.Text = resources.GetString("cbShowTriRects.Values.Text");
            this.cbShowTriRects.CheckedChanged += new System.EventHandler(this.viewChange_Click);
            // 
            // kryptonWorkspaceSequence6
            // 
            this.kryptonWorkspaceSequence6.Children.AddRange(new ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell[] {
            this.cellAreas,
            this.kryptonWorkspaceCell7});
            this.kryptonWorkspaceSequence6.StarSize = "25*,75*";
            this.kryptonWorkspaceSequence6.UniqueName = "180EE6703C234AC8F092E2CF542BBF5F";
            this.kryptonWorkspaceSequence6.WorkspaceControl = null;
            // 
            // cellAreas
            // 
            this.cellAreas.AllowPageDrag = true;
            this.cellAreas.AllowTabFocus = false;
            this.cellAreas.Bar.BarAnimation = false;
            this.cellAreas.Bar.BarMapText = ComponentFactory.Krypton.Navigator.MapKryptonPageText.None;
            this.cellAreas.Bar.BarMinimumHeight = 0;
            this.cellAreas.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Left;
            this.cellAreas.Bar.CheckButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.NavigatorStack;
            this.cellAreas.Bar.TabStyle = ComponentFactory.Krypton.Toolkit.TabStyle.StandardProfile;
            this.cellAreas.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.cellAreas.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.cellAreas.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.TextTitle;
            this.cellAreas.Header.HeaderVisibleSecondary = false;
            this.cellAreas.Name = "cellAreas";
            this.cellAreas.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroup;
            this.cellAreas.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageAreas});
            this.cellAreas.SelectedIndex = 0;
            this.cellAreas.StarSize = "60*,40*";
            this.cellAreas.ToolTips.AllowButtonSpecToolTips = true;
            this.cellAreas.ToolTips.AllowPageToolTips = true;
            this.cellAreas.UniqueName = "569C5B9A4FEA4C8E0D91B6C69D039B54";
            // 
            // pageAreas
            // 
            this.pageAreas.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageAreas.Controls.Add(this.lAreasCount);
            this.pageAreas.Controls.Add(this.tsAreas);
            this.pageAreas.Controls.Add(this.dgvAreas);
            this.pageAreas.Flags = 65534;
            resources.ApplyResources(this.pageAreas, "pageAreas");
            this.pageAreas.LastVisibleSet = true;
            this.pageAreas.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageAreas.Name = "pageAreas";
            this.pageAreas.UniqueName = "1A5904875B344CE0ACBB672FA61E0690";
            // 
            // lAreasCount
            // 
            resources.ApplyResources(this.lAreasCount, "lAreasCount");
            this.lAreasCount.Name = "lAreasCount";
            this.lAreasCount.Values.Text = resources.GetString("lAreasCount.Values.Text");
            // 
            // dgvAreas
            // 
            this.dgvAreas.AllowDrop = true;
            this.dgvAreas.AllowUserToAddRows = false;
            this.dgvAreas.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvAreas, "dgvAreas");
            this.dgvAreas.KryptonContextMenu = this.dgvElementsContextMenu;
            this.dgvAreas.MultiSelect = false;
            this.dgvAreas.Name = "dgvAreas";
            this.dgvAreas.RowHeadersVisible = false;
            this.dgvAreas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvAreas.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvAreas_CellContentClick);
            this.dgvAreas.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvAreas_CellFormatting);
            this.dgvAreas.CellMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvElements_CellMouseClick);
            this.dgvAreas.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvElements_CellMouseClick);
            this.dgvAreas.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.HighlightEnergyVals);
            this.dgvAreas.SelectionChanged += new System.EventHandler(this.dgvAreas_SelectionChanged);
            this.dgvAreas.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvAreas_DragDrop);
            this.dgvAreas.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvAreas.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            this.dgvAreas.DragLeave += new System.EventHandler(this.dgv_DragLeave);
            this.dgvAreas.Paint += new System.Windows.Forms.PaintEventHandler(this.dgvAreas_Paint);
            this.dgvAreas.MouseEnter += new System.EventHandler(this.control_MouseEnter);
            // 
            // dgvElementsContextMenu
            // 
            this.dgvElementsContextMenu.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems1});
            this.kryptonContextMenuItems1.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem1,
            this.kryptonContextMenuItem2,
            this.kryptonContextMenuItem3,
            this.kryptonContextMenuItem24,
            this.kryptonContextMenuItem26,
            this.kryptonContextMenuItem18,
            this.kryptonContextMenuItem25});
            this.kryptonContextMenuItem1.KryptonCommand = this.cmdMappingDelete;
            resources.ApplyResources(this.kryptonContextMenuItem1, "kryptonContextMenuItem1");
            resources.ApplyResources(this.cmdMappingDelete, "cmdMappingDelete");
            this.cmdMappingDelete.Execute += new System.EventHandler(this.cmdDeleteMapping_Execute);
            // 
            // kryptonContextMenuItem2
            // 
            this.kryptonContextMenuItem2.KryptonCommand = this.cmdDeleteElementInDGV;
            resources.ApplyResources(this.kryptonContextMenuItem2, "kryptonContextMenuItem2");
            resources.ApplyResources(this.cmdDeleteElementInDGV, "cmdDeleteElementInDGV");
            this.cmdDeleteElementInDGV.Execute += new System.EventHandler(this.cmdDeleteElement_Execute);
            // 
            // kryptonContextMenuItem3
            // 
            this.kryptonContextMenuItem3.KryptonCommand = this.cmdRestoreElementInDGV;
            resources.ApplyResources(this.kryptonContextMenuItem3, "kryptonContextMenuItem3");
            resources.ApplyResources(this.cmdRestoreElementInDGV, "cmdRestoreElementInDGV");
            this.cmdRestoreElementInDGV.Execute += new System.EventHandler(this.cmdRestoreElement_Execute);
            // 
            // kryptonContextMenuItem24
            // 
            this.kryptonContextMenuItem24.KryptonCommand = this.cmdFinalDeleteElementInDGV;
            resources.ApplyResources(this.kryptonContextMenuItem24, "kryptonContextMenuItem24");
            resources.ApplyResources(this.cmdFinalDeleteElementInDGV, "cmdFinalDeleteElementInDGV");
            this.cmdFinalDeleteElementInDGV.Execute += new System.EventHandler(this.cmdFinalDeleteElementInDGV_Execute);
            // 
            // kryptonContextMenuItem18
            // 
            this.kryptonContextMenuItem18.KryptonCommand = this.cmdDrawInARCHline;
            resources.ApplyResources(this.kryptonContextMenuItem18, "kryptonContextMenuItem18");
            resources.ApplyResources(this.cmdDrawInARCHline, "cmdDrawInARCHline");
            this.cmdDrawInARCHline.Execute += new System.EventHandler(this.cmdDrawInARCHline_Execute);
            // 
            // kryptonContextMenuItem25
            // 
            this.kryptonContextMenuItem25.KryptonCommand = this.cmdShowInARCHline;
            resources.ApplyResources(this.kryptonContextMenuItem25, "kryptonContextMenuItem25");
            resources.ApplyResources(this.cmdShowInARCHline, "cmdShowInARCHline");
            this.cmdShowInARCHline.Execute += new System.EventHandler(this.cmdShowInARCHline_Execute);
            // 
            // kryptonWorkspaceCell7
            // 
            this.kryptonWorkspaceCell7.AllowPageDrag = true;
            this.kryptonWorkspaceCell7.AllowTabFocus = false;
            this.kryptonWorkspaceCell7.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.kryptonWorkspaceCell7.Bar.TabStyle = ComponentFactory.Krypton.Toolkit.TabStyle.StandardProfile;
            this.kryptonWorkspaceCell7.Button.CloseButton.ToolTipBody = resources.GetString("kryptonWorkspaceCell7.Button.CloseButton.ToolTipBody");
            this.kryptonWorkspaceCell7.Button.CloseButton.UniqueName = "44CF01FA6DEB487E5887B3E35C00F65E";
            this.kryptonWorkspaceCell7.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.HidePage;
            this.kryptonWorkspaceCell7.Button.ContextButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Logic;
            this.kryptonWorkspaceCell7.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.Text;
            this.kryptonWorkspaceCell7.Header.HeaderVisibleSecondary = false;
            this.kryptonWorkspaceCell7.Name = "kryptonWorkspaceCell7";
            this.kryptonWorkspaceCell7.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.HeaderGroup;
            this.kryptonWorkspaceCell7.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageOpenings});
            this.kryptonWorkspaceCell7.SelectedIndex = 0;
            this.kryptonWorkspaceCell7.StarSize = "40*,60*";
            this.kryptonWorkspaceCell7.ToolTips.AllowButtonSpecToolTips = true;
            this.kryptonWorkspaceCell7.ToolTips.AllowPageToolTips = true;
            this.kryptonWorkspaceCell7.UniqueName = "590F0871AF2642E70AADB6D401359B34";
            // 
            // pageOpenings
            // 
            this.pageOpenings.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageOpenings.Controls.Add(this.dgvOpenings);
            this.pageOpenings.Flags = 65534;
            resources.ApplyResources(this.pageOpenings, "pageOpenings");
            this.pageOpenings.LastVisibleSet = true;
            this.pageOpenings.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageOpenings.Name = "pageOpenings";
            this.pageOpenings.UniqueName = "B1EF5580C8354F500398B50F1544BD90";
            // 
            // dgvOpenings
            // 
            this.dgvOpenings.AllowDrop = true;
            this.dgvOpenings.AllowUserToAddRows = false;
            this.dgvOpenings.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvOpenings, "dgvOpenings");
            this.dgvOpenings.KryptonContextMenu = this.dgvElementsContextMenu;
            this.dgvOpenings.MultiSelect = false;
            this.dgvOpenings.Name = "dgvOpenings";
            this.dgvOpenings.RowHeadersVisible = false;
            this.dgvOpenings.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvOpenings.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvOpenings_CellClick);
            this.dgvOpenings.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvOpenings_CellDoubleClick);
            this.dgvOpenings.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvOpenings_CellFormatting);
            this.dgvOpenings.CellMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvElements_CellMouseClick);
            this.dgvOpenings.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.HighlightEnergyVals);
            this.dgvOpenings.SelectionChanged += new System.EventHandler(this.dgvOpenings_SelectionChanged);
            this.dgvOpenings.DragDrop += new System.Windows.Forms.DragEventHandler(this.dgvOpenings_DragDrop);
            this.dgvOpenings.DragEnter += new System.Windows.Forms.DragEventHandler(this.dgv_DragEnter);
            this.dgvOpenings.DragOver += new System.Windows.Forms.DragEventHandler(this.dgv_DragOver);
            this.dgvOpenings.DragLeave += new System.EventHandler(this.dgv_DragLeave);
            this.dgvOpenings.Paint += new System.Windows.Forms.PaintEventHandler(this.dgvOpenings_Paint);
            this.dgvOpenings.MouseEnter += new System.EventHandler(this.control_MouseEnter);
            // 
            // sfEcotech
            // 
            this.sfEcotech.DefaultExt = "xml";
            resources.ApplyResources(this.sfEcotech, "sfEcotech");
            // 
            // kryptonWorkspaceSequence1
            // 
            this.kryptonWorkspaceSequence1.UniqueName = "0841628061AE4FF23E818973853D3697";
            this.kryptonWorkspaceSequence1.WorkspaceControl = null;
            // 
            // kryptonWorkspaceCell6
            // 
            this.kryptonWorkspaceCell6.AllowPageDrag = true;
            this.kryptonWorkspaceCell6.AllowTabFocus = false;
            this.kryptonWorkspaceCell6.Name = "kryptonWorkspaceCell6";
            this.kryptonWorkspaceCell6.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.kryptonPage1,
            this.kryptonPage2});
            this.kryptonWorkspaceCell6.SelectedIndex = 0;
            this.kryptonWorkspaceCell6.UniqueName = "A2C8246F6BC247ABA0BFBDE6F53EF798";
            // 
            // kryptonPage1
            // 
            this.kryptonPage1.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.kryptonPage1.Flags = 65534;
            this.kryptonPage1.LastVisibleSet = true;
            this.kryptonPage1.MinimumSize = new System.Drawing.Size(50, 50);
            this.kryptonPage1.Name = "kryptonPage1";
            resources.ApplyResources(this.kryptonPage1, "kryptonPage1");
            this.kryptonPage1.UniqueName = "D4885BB5F60F4084AA8BE436491533F9";
            // 
            // kryptonPage2
            // 
            this.kryptonPage2.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.kryptonPage2.Flags = 65534;
            this.kryptonPage2.LastVisibleSet = true;
            this.kryptonPage2.MinimumSize = new System.Drawing.Size(50, 50);
            this.kryptonPage2.Name = "kryptonPage2";
            resources.ApplyResources(this.kryptonPage2, "kryptonPage2");
            this.kryptonPage2.UniqueName = "89D31F54A54849BEB1BF15FAA8304D40";
            // 
            // kryptonPage4
            // 
            this.kryptonPage4.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.kryptonPage4.Flags = 65534;
            this.kryptonPage4.LastVisibleSet = true;
            this.kryptonPage4.MinimumSize = new System.Drawing.Size(50, 50);
            this.kryptonPage4.Name = "kryptonPage4";
            resources.ApplyResources(this.kryptonPage4, "kryptonPage4");
            this.kryptonPage4.UniqueName = "F563DB1055B4466E84A95ABD72DEECC3";
            // 
            // geometryDataSetBindingSource
            // 
            this.geometryDataSetBindingSource.DataSource = typeof(GeometryDB.GeometryDataSet);
            this.geometryDataSetBindingSource.Position = 0;
            // 
            // btTellaFen
            // 
            resources.ApplyResources(this.btTellaFen, "btTellaFen");
            this.btTellaFen.UniqueName = "21BA2E4AAC2B4AA113BBDF3E0992E6D8";
            this.btTellaFen.Click += new System.EventHandler(this.btTellaFen_Click);
            // 
            // dockingManager
            // 
            this.dockingManager.PageCloseRequest += new System.EventHandler<ComponentFactory.Krypton.Docking.CloseRequestEventArgs>(this.dockingManager_PageCloseRequest);
            this.dockingManager.PageFloatingRequest += new System.EventHandler<ComponentFactory.Krypton.Docking.CancelUniqueNameEventArgs>(this.dockingManager_PageFloatingRequest);
            this.dockingManager.FloatspaceAdding += new System.EventHandler<ComponentFactory.Krypton.Docking.FloatspaceEventArgs>(this.dockingManager_FloatspaceAdding);
            this.dockingManager.FloatingWindowAdding += new System.EventHandler<ComponentFactory.Krypton.Docking.FloatingWindowEventArgs>(this.dockingManager_FloatingWindowAdding);
            this.dockingManager.DoDragDropEnd += new System.EventHandler(this.dockingManager_DoDragDropEnd);
            this.dockingManager.DoDragDropQuit += new System.EventHandler(this.dockingManager_DoDragDropQuit);
            // 
            // cmdDeleteAllAsDeletedMarked
            // 
            resources.ApplyResources(this.cmdDeleteAllAsDeletedMarked, "cmdDeleteAllAsDeletedMarked");
            this.cmdDeleteAllAsDeletedMarked.Execute += new System.EventHandler(this.cmdDeleteAllAsDeletedMarked_Execute);
            // 
            // kryptonContextMenuItem26
            // 
            this.kryptonContextMenuItem26.KryptonCommand = this.cmdDeleteAllAsDeletedMarked;
            resources.ApplyResources(this.kryptonContextMenuItem26, "kryptonContextMenuItem26");
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ButtonSpecs.AddRange(new ComponentFactory.Krypton.Toolkit.ButtonSpecAny[] {
            this.btTellaFen});
            this.ControlBox = false;
            this.Controls.Add(this.dockingWorkspace);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.hdToolBar);
            this.KeyPreview = true;
            this.Name = "ecoline";
            this.ShowIcon = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ecoline_FormClosing);
            this.Load += new System.EventHandler(this.ecoline_Load);
            this.LocationChanged += new System.EventHandler(this.ecoline_LocationChanged);
            this.SizeChanged += new System.EventHandler(this.ecoline_SizeChanged);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(ecoline_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(ecoline_KeyUp);
            this.tsAreas.ResumeLayout(false);
            this.tsAreas.PerformLayout();
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dockingWorkspace)).EndInit();
            this.dockingWorkspace.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell3)).EndInit();
            this.kryptonWorkspaceCell3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageEnergyList)).EndInit();
            this.pageEnergyList.ResumeLayout(false);
            this.pageEnergyList.PerformLayout();
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell4)).EndInit();
            this.kryptonWorkspaceCell4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageEnergyDetails)).EndInit();
            this.pageEnergyDetails.ResumeLayout(false);
            this.pageEnergyDetails.PerformLayout();
            this.tsDetails.ResumeLayout(false);
            this.tsDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cellOverview)).EndInit();
            this.cellOverview.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageZones)).EndInit();
            this.pageZones.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvZones)).EndInit();
            this.dgvZonesContextMenu.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageFloors)).EndInit();
            this.pageFloors.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvFloors)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cellRooms)).EndInit();
            this.cellRooms.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageRooms)).EndInit();
            this.pageRooms.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvRooms)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pageSets)).EndInit();
            this.pageSets.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvSets)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pageMappings)).EndInit();
            this.pageMappings.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvMappings)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cellGraphics)).EndInit();
            this.cellGraphics.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageGraphics3D)).EndInit();
            this.pageGraphics3D.ResumeLayout(false);
            this.pageGraphics3D.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageGraphics2D)).EndInit();
            this.pageGraphics2D.ResumeLayout(false);
            this.graphPanel.ResumeLayout(false);
            this.graphPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cellAreas)).EndInit();
            this.cellAreas.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageAreas)).EndInit();
            this.pageAreas.ResumeLayout(false);
            this.pageAreas.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAreas)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell7)).EndInit();
            this.kryptonWorkspaceCell7.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageOpenings)).EndInit();
            this.pageOpenings.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvOpenings)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonWorkspaceCell6)).EndInit();
            this.kryptonWorkspaceCell6.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPage1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPage2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPage4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.geometryDataSetBindingSource)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }

}
