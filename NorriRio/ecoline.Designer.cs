namespace NorriRio
{
    public partial class ecoline : ComponentFactory.Krypton.Toolkit.KryptonForm
    {
        private const string MappingsTableName = "Mappings";
        private const string ActualMappingsTableName = "ActualMappings";

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private ComponentFactory.Krypton.Toolkit.KryptonManager kmEcoline;
        private ComponentFactory.Krypton.Toolkit.KryptonPalette kpEcoline;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private ComponentFactory.Krypton.Toolkit.KryptonHeader hdToolBar;
        private ComponentFactory.Krypton.Docking.KryptonDockableWorkspace dockingWorkspace;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell cellRooms;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageRooms;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell cellGraphics;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageGraphics3D;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence kryptonWorkspaceSequence3;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell kryptonWorkspaceCell3;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageEnergyList;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell cellAreas;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageAreas;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell kryptonWorkspaceCell4;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageEnergyDetails;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence kryptonWorkspaceSequence7;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell cellOverview;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageFloors;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell kryptonWorkspaceCell7;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageOpenings;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence kryptonWorkspaceSequence6;
        private ComponentFactory.Krypton.Toolkit.KryptonDataGridView dgvZones;
        private ComponentFactory.Krypton.Toolkit.KryptonDataGridView dgvRooms;
        private KryptonDataGridViewEx dgvAreas;
        private ComponentFactory.Krypton.Toolkit.KryptonDataGridView dgvFloors;
        private System.Windows.Forms.Integration.ElementHost ehEcotechList;
        private System.Windows.Forms.Integration.ElementHost ehEcotechDetails;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageZones;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence kryptonWorkspaceSequence2;
        private KryptonDataGridViewEx dgvOpenings;
        private System.Windows.Forms.ToolStripProgressBar pbEcoline;
        private System.Windows.Forms.SaveFileDialog sfEcotech;
        private System.Windows.Forms.BindingSource geometryDataSetBindingSource;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceSequence kryptonWorkspaceSequence1;
        private ComponentFactory.Krypton.Workspace.KryptonWorkspaceCell kryptonWorkspaceCell6;
        private ComponentFactory.Krypton.Navigator.KryptonPage kryptonPage1;
        private ComponentFactory.Krypton.Navigator.KryptonPage kryptonPage2;
        private ComponentFactory.Krypton.Navigator.KryptonPage kryptonPage4;
        private System.Windows.Forms.ContextMenuStrip dgvZonesContextMenu;
        private System.Windows.Forms.ToolStripMenuItem addZoneToolStripMenuItem;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageSets;
        private ComponentFactory.Krypton.Toolkit.KryptonDataGridView dgvSets;
        private System.Windows.Forms.Integration.ElementHost ehView3D;
        private System.Windows.Forms.ToolStripStatusLabel lProgressText;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel1;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btTellaFen;
        private System.Windows.Forms.ToolStripStatusLabel lProjectPath;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel2;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu dgvElementsContextMenu;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems1;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem1;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdMappingDelete;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdDeleteElementInDGV;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdRestoreElementInDGV;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem2;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem3;
        private ComponentFactory.Krypton.Docking.KryptonDockingManager dockingManager;
        private System.Windows.Forms.ToolStrip tsAreas;
        private System.Windows.Forms.ToolStripButton btShowAllAreas;
        private System.Windows.Forms.ToolStripButton btShowInnerWallsOnly;
        private System.Windows.Forms.ToolStripButton btShowFloorsOnly;
        private System.Windows.Forms.ToolStripButton btShowSlabsOnly;
        private System.Windows.Forms.ToolStripButton btShowRoofsOnly;
        private System.Windows.Forms.ToolStrip toolStrip2;
        private System.Windows.Forms.ToolStripButton btNewEcoRoof;
        private System.Windows.Forms.ToolStripButton btNewEcoSlab;
        private System.Windows.Forms.ToolStripButton btNewEcoFloor;
        private System.Windows.Forms.ToolStripButton btNewEcoWall;
        private System.Windows.Forms.ToolStripButton btNewEcoDoor;
        private System.Windows.Forms.ToolStripButton btNewEcoWindow;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btClose;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btMinimize;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btMaximize;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btFile;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btProject;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmFile;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems2;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems3;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem4;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem5;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem6;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem7;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdImportFromARCHline;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdExportToEcotech;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdExit;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdImportALXMLFile;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btMappings;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdAppSettings;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btSettings;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btHelp;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btWindow;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdProjectOpen;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdProjectSave;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdOIBSettings;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdPrintAreaListPDF;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdAppAbout;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmHelp;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems5;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem10;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmWindow;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmMappings;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems4;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem9;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdSaveMappings;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem8;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdLoadMappings;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmProject;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems6;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems7;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem11;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem12;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem13;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem14;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator kryptonContextMenuSeparator2;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator kryptonContextMenuSeparator1;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems8;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageGraphics2D;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckBox cbAll3D;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckBox cbShowTriRects;
        private System.Windows.Forms.Panel graphPanel;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdUpdate;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem15;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator kryptonContextMenuSeparator5;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator kryptonContextMenuSeparator3;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuSeparator kryptonContextMenuSeparator4;
        private System.Windows.Forms.ToolStrip tsDetails;
        private System.Windows.Forms.ToolStripButton btGenerateAlSet;
        private System.Windows.Forms.ToolStripButton btShowOuterWallsOnly;
        private System.Windows.Forms.ToolStripStatusLabel lLicense;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel3;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem16;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdBlog;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageMappings;
        private ComponentFactory.Krypton.Toolkit.KryptonDataGridView dgvMappings;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdActivation;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem17;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lAreasCount;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdDrawInARCHline;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem18;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdStartBuildingAssistant;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btBetaFeatures;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmBeta;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems9;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem19;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdProjectSaveAs;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem20;
        private System.Windows.Forms.Button bt3DZoomOut;
        private System.Windows.Forms.Button bt3DZoomIn;
        private System.Windows.Forms.Button bt3DZoomReset;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btBuildingAssistant;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmBuildingassistant;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems10;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem21;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem22;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdEditAssistantBuilding;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem23;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdProjectSettings;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdFinalDeleteElementInDGV;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem24;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdShowInARCHline;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem25;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdDeleteAllAsDeletedMarked;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem26;

        private ARCHlineReader.ARCHlineReader ArchlineSource;
        private GeometryDB.GeometryDataSet geoData;
        private GeometryDB.GeometryDB geoDatabase;
        private System.Data.DataRow dragdropRow;
        private PrimitiveType dragdropType;
        private GeometryDB.GeometryDataSet.BuildingsRow actBuildingRow;
        private System.Drawing.Color HighlightColor;
        private System.Drawing.Color ForbiddenColor;
        private byte[] defaultLayout;
        private bool ViewInactiveElements;
        private bool View3DActive;
        private bool View2DActive;
        private System.Drawing.Drawing2D.GraphicsPath View2DPath;
        private Globals _globals;
        private System.Data.DataTable MappingsTable;
        private System.Data.DataTable ActualMappingsTable;
        private System.Collections.Generic.List<string> _alreadyAddedMappings;
        private System.Windows.Forms.BindingSource ActualMappingSource;
        private string _alSetXML;
        private ADEWrapper.ADEWrapper _ARCHlineConnection;
        private string alXMLFile;
        private TORRODOR.ECTBuildingpartsGUI.BTCatalogueCntrl BTCatalogueCntrl;
        private TORRODOR.ECTBuildingpartsGUI.BtCatalogueInfoCntrl BtCatalogueInfoCntrl;
        private string AreasFilterString;
        private string ecoCaption;
        private GeoModel3D.GeoModel3DControl view3D;
        private TORRODOR.ECTBuildingpartsGUI.ECTBuildingpartsSession _ectSession;
        private string _ecoBuildingspartPath;
        private bool startupFinished;
        private bool rowUpdateActive;
        private bool projectChanged;
        private string projectSaveFileName;
        private bool _loadAutoSaveFile;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }

}
