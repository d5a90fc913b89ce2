namespace NorriRio
{
    partial class BuildingAForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems1;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem1;
        private ComponentFactory.Krypton.Docking.KryptonDockableNavigator dockNavAssistant;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageFloorMeasurements;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btCancel;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btOK;
        private ComponentFactory.Krypton.Toolkit.KryptonGroupBox gbFloorMeasurement;
        private ComponentFactory.Krypton.Toolkit.KryptonGroupBox gbRooms;
        private ComponentFactory.Krypton.Toolkit.KryptonGroupBox gbRoomShape;
        internal ComponentFactory.Krypton.Ribbon.KryptonGallery selectFloorShape;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitValN;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btEditFloor;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValN;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValN;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitValM;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValM;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValM;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitValC;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValC;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValC;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitValB;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValB;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValB;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitValL;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValL;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValL;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lZoneType;
        private ComponentFactory.Krypton.Toolkit.KryptonComboBox cbZone;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lNumRooms;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lSelectedZone;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudActualRoom;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lNumFloors;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lSelectedFloor;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudActualFloor;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitFloorHeight;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValFloorHeight;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValFloorHeight;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox tbRoomName;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRoomName;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckButton cbMirrorHorizontal;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRotateDegree;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudRotateRoom;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRotate;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckButton cbMirrorVertical;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitOffsetX;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudOffsetX;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lOffsetX;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitOffsetY;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudOffsetY;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lOffsetY;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitValD;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown numValD;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lValD;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckBox cbZoneHasRoof;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btZoneEditRoof;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRoofAngleLabel;
        private ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudMainRoofAngle;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btProjectSettings;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lColor;
        private ComponentFactory.Krypton.Toolkit.KryptonGroupBox gbOffset;
        private ComponentFactory.Krypton.Toolkit.KryptonGroupBox gbShapeValues;
        private ComponentFactory.Krypton.Toolkit.KryptonGroupBox gbRoof;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRoofMainAngle;
        private System.Windows.Forms.Button btColor;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox tbFloorName;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lFloorName;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btZoneDelete;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btFloorDelete;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckBox cbZoneOwnZoneHeight;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitZoneHeight;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudZoneHeight;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lOffsetZ;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudOffsetZ;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitOffsetZ;
        private System.Windows.Forms.PictureBox pbPreviewSmall;
        internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown nudOffsetComplete;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lOffsetComplete;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lUnitOffsetComplete;
        private ComponentFactory.Krypton.Toolkit.KryptonDropButton btAddRoom;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmAddRoom;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems2;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems3;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuCheckButton kryptonContextMenuCheckButton1;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems4;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem2;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdCopyRoom;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdAddRoom;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btAddZone;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btRenameZone;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem3;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdCopyRoomGeometryOnly;
        private ComponentFactory.Krypton.Toolkit.KryptonDropButton kryptonDropButton1;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdCopyFloor;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenu cmAddFloor;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems kryptonContextMenuItems5;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem4;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdCopyFloorGeometryOnly;
        private ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem kryptonContextMenuItem5;
        private ComponentFactory.Krypton.Toolkit.KryptonCommand cmdAddFloor;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BuildingAForm));
            this.gbRoomShape = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.nudOffsetComplete = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lOffsetComplete = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lUnitOffsetComplete = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.gbShapeValues = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.numValL = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitValD = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lValL = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.numValD = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitValL = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lValD = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lValB = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.numValB = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitValB = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lValC = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.numValC = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitValC = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lValM = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lUnitValN = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.numValM = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitValM = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.numValN = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lValN = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lRotateDegree = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudRotateRoom = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lRotate = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbMirrorVertical = new ComponentFactory.Krypton.Toolkit.KryptonCheckButton();
            this.cbMirrorHorizontal = new ComponentFactory.Krypton.Toolkit.KryptonCheckButton();
            this.selectFloorShape = new ComponentFactory.Krypton.Ribbon.KryptonGallery();
            this.btEditFloor = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.gbRooms = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.btRenameZone = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btAddZone = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btAddRoom = new ComponentFactory.Krypton.Toolkit.KryptonDropButton();
            this.cmdCopyRoom = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.cmAddRoom = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems4 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem3 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdCopyRoomGeometryOnly = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem2 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdAddRoom = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.cbZoneOwnZoneHeight = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.lUnitZoneHeight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudZoneHeight = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.btZoneDelete = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btColor = new System.Windows.Forms.Button();
            this.gbRoof = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.lRoofMainAngle = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbZoneHasRoof = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.nudMainRoofAngle = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lRoofAngleLabel = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btZoneEditRoof = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.gbOffset = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.lOffsetZ = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudOffsetZ = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitOffsetZ = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudOffsetX = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lOffsetY = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudOffsetY = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitOffsetY = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lOffsetX = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lUnitOffsetX = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lColor = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.tbRoomName = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lRoomName = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lZoneType = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbZone = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.lNumRooms = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lSelectedZone = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudActualRoom = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.gbFloorMeasurement = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.kryptonDropButton1 = new ComponentFactory.Krypton.Toolkit.KryptonDropButton();
            this.cmdCopyFloor = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.cmAddFloor = new ComponentFactory.Krypton.Toolkit.KryptonContextMenu();
            this.kryptonContextMenuItems5 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem4 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdCopyFloorGeometryOnly = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.kryptonContextMenuItem5 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.cmdAddFloor = new ComponentFactory.Krypton.Toolkit.KryptonCommand();
            this.btFloorDelete = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.tbFloorName = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lFloorName = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lNumFloors = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lSelectedFloor = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudActualFloor = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lUnitFloorHeight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.numValFloorHeight = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lValFloorHeight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.lRoomsOverlap = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.pbPreviewSmall = new System.Windows.Forms.PictureBox();
            this.btProjectSettings = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btCancel = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.dockNavAssistant = new ComponentFactory.Krypton.Docking.KryptonDockableNavigator();
            this.pageFloorMeasurements = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.kryptonContextMenuItems1 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItem1 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItem();
            this.kryptonContextMenuItems2 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuItems3 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItems();
            this.kryptonContextMenuCheckButton1 = new ComponentFactory.Krypton.Toolkit.KryptonContextMenuCheckButton();
            ((System.ComponentModel.ISupportInitialize)(this.gbRoomShape)).BeginInit();
            this.gbRoomShape.Panel.SuspendLayout();
            this.gbRoomShape.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbShapeValues)).BeginInit();
            this.gbShapeValues.Panel.SuspendLayout();
            this.gbShapeValues.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbRooms)).BeginInit();
            this.gbRooms.Panel.SuspendLayout();
            this.gbRooms.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbRoof)).BeginInit();
            this.gbRoof.Panel.SuspendLayout();
            this.gbRoof.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbOffset)).BeginInit();
            this.gbOffset.Panel.SuspendLayout();
            this.gbOffset.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbZone)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbFloorMeasurement)).BeginInit();
            this.gbFloorMeasurement.Panel.SuspendLayout();
            this.gbFloorMeasurement.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPreviewSmall)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockNavAssistant)).BeginInit();
            this.dockNavAssistant.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageFloorMeasurements)).BeginInit();
            this.pageFloorMeasurements.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbRoomShape
            // 
            resources.ApplyResources(this.gbRoomShape, "gbRoomShape");
            this.gbRoomShape.CaptionOverlap = 1D;
            this.gbRoomShape.Name = "gbRoomShape";
            // 
            // gbRoomShape.Panel
            // 
            this.gbRoomShape.Panel.Controls.Add(this.nudOffsetComplete);
            this.gbRoomShape.Panel.Controls.Add(this.lOffsetComplete);
            this.gbRoomShape.Panel.Controls.Add(this.lUnitOffsetComplete);
            this.gbRoomShape.Panel.Controls.Add(this.gbShapeValues);
            this.gbRoomShape.Panel.Controls.Add(this.lRotateDegree);
            this.gbRoomShape.Panel.Controls.Add(this.nudRotateRoom);
            this.gbRoomShape.Panel.Controls.Add(this.lRotate);
            this.gbRoomShape.Panel.Controls.Add(this.cbMirrorVertical);
            this.gbRoomShape.Panel.Controls.Add(this.cbMirrorHorizontal);
            this.gbRoomShape.Panel.Controls.Add(this.selectFloorShape);
            this.gbRoomShape.Panel.Controls.Add(this.btEditFloor);
            this.gbRoomShape.Values.Heading = resources.GetString("gbRoomShape.Values.Heading");
            // 
            // nudOffsetComplete
            // 
            this.nudOffsetComplete.DecimalPlaces = 2;
            this.nudOffsetComplete.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.nudOffsetComplete, "nudOffsetComplete");
            this.nudOffsetComplete.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.nudOffsetComplete.Minimum = new decimal(new int[] {
            10000,
            0,
            0,
            -2147483648});
            this.nudOffsetComplete.Name = "nudOffsetComplete";
            this.nudOffsetComplete.ValueChanged += new System.EventHandler(this.nudOffsetComplete_ValueChanged);
            // 
            // lOffsetComplete
            // 
            resources.ApplyResources(this.lOffsetComplete, "lOffsetComplete");
            this.lOffsetComplete.Name = "lOffsetComplete";
            this.lOffsetComplete.Values.Text = resources.GetString("lOffsetComplete.Values.Text");
            // 
            // lUnitOffsetComplete
            // 
            resources.ApplyResources(this.lUnitOffsetComplete, "lUnitOffsetComplete");
            this.lUnitOffsetComplete.Name = "lUnitOffsetComplete";
            this.lUnitOffsetComplete.Values.Text = resources.GetString("lUnitOffsetComplete.Values.Text");
            // 
            // gbShapeValues
            // 
            this.gbShapeValues.CaptionOverlap = 1D;
            resources.ApplyResources(this.gbShapeValues, "gbShapeValues");
            this.gbShapeValues.Name = "gbShapeValues";
            // 
            // gbShapeValues.Panel
            // 
            this.gbShapeValues.Panel.Controls.Add(this.numValL);
            this.gbShapeValues.Panel.Controls.Add(this.lUnitValD);
            this.gbShapeValues.Panel.Controls.Add(this.lValL);
            this.gbShapeValues.Panel.Controls.Add(this.numValD);
            this.gbShapeValues.Panel.Controls.Add(this.lUnitValL);
            this.gbShapeValues.Panel.Controls.Add(this.lValD);
            this.gbShapeValues.Panel.Controls.Add(this.lValB);
            this.gbShapeValues.Panel.Controls.Add(this.numValB);
            this.gbShapeValues.Panel.Controls.Add(this.lUnitValB);
            this.gbShapeValues.Panel.Controls.Add(this.lValC);
            this.gbShapeValues.Panel.Controls.Add(this.numValC);
            this.gbShapeValues.Panel.Controls.Add(this.lUnitValC);
            this.gbShapeValues.Panel.Controls.Add(this.lValM);
            this.gbShapeValues.Panel.Controls.Add(this.lUnitValN);
            this.gbShapeValues.Panel.Controls.Add(this.numValM);
            this.gbShapeValues.Panel.Controls.Add(this.lUnitValM);
            this.gbShapeValues.Panel.Controls.Add(this.numValN);
            this.gbShapeValues.Panel.Controls.Add(this.lValN);
            this.gbShapeValues.Values.Heading = resources.GetString("gbShapeValues.Values.Heading");
            // 
            // numValL
            // 
            this.numValL.DecimalPlaces = 2;
            this.numValL.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValL, "numValL");
            this.numValL.Name = "numValL";
            this.numValL.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.numValL.ValueChanged += new System.EventHandler(this.numValA_ValueChanged);
            // 
            // lUnitValD
            // 
            resources.ApplyResources(this.lUnitValD, "lUnitValD");
            this.lUnitValD.Name = "lUnitValD";
            this.lUnitValD.Values.Text = resources.GetString("lUnitValD.Values.Text");
            // 
            // lValL
            // 
            resources.ApplyResources(this.lValL, "lValL");
            this.lValL.Name = "lValL";
            this.lValL.Values.Text = resources.GetString("lValL.Values.Text");
            // 
            // numValD
            // 
            this.numValD.DecimalPlaces = 2;
            this.numValD.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValD, "numValD");
            this.numValD.Name = "numValD";
            this.numValD.Value = new decimal(new int[] {
            35,
            0,
            0,
            65536});
            this.numValD.ValueChanged += new System.EventHandler(this.numValD_ValueChanged_1);
            // 
            // lUnitValL
            // 
            resources.ApplyResources(this.lUnitValL, "lUnitValL");
            this.lUnitValL.Name = "lUnitValL";
            this.lUnitValL.Values.Text = resources.GetString("lUnitValL.Values.Text");
            // 
            // lValD
            // 
            resources.ApplyResources(this.lValD, "lValD");
            this.lValD.Name = "lValD";
            this.lValD.Values.Text = resources.GetString("lValD.Values.Text");
            // 
            // lValB
            // 
            resources.ApplyResources(this.lValB, "lValB");
            this.lValB.Name = "lValB";
            this.lValB.Values.Text = resources.GetString("lValB.Values.Text");
            // 
            // numValB
            // 
            this.numValB.DecimalPlaces = 2;
            this.numValB.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValB, "numValB");
            this.numValB.Name = "numValB";
            this.numValB.Value = new decimal(new int[] {
            650,
            0,
            0,
            131072});
            this.numValB.ValueChanged += new System.EventHandler(this.numValB_ValueChanged);
            // 
            // lUnitValB
            // 
            resources.ApplyResources(this.lUnitValB, "lUnitValB");
            this.lUnitValB.Name = "lUnitValB";
            this.lUnitValB.Values.Text = resources.GetString("lUnitValB.Values.Text");
            // 
            // lValC
            // 
            resources.ApplyResources(this.lValC, "lValC");
            this.lValC.Name = "lValC";
            this.lValC.Values.Text = resources.GetString("lValC.Values.Text");
            // 
            // numValC
            // 
            this.numValC.DecimalPlaces = 2;
            this.numValC.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValC, "numValC");
            this.numValC.Name = "numValC";
            this.numValC.Value = new decimal(new int[] {
            35,
            0,
            0,
            65536});
            this.numValC.ValueChanged += new System.EventHandler(this.numValC_ValueChanged);
            // 
            // lUnitValC
            // 
            resources.ApplyResources(this.lUnitValC, "lUnitValC");
            this.lUnitValC.Name = "lUnitValC";
            this.lUnitValC.Values.Text = resources.GetString("lUnitValC.Values.Text");
            // 
            // lValM
            // 
            resources.ApplyResources(this.lValM, "lValM");
            this.lValM.Name = "lValM";
            this.lValM.Values.Text = resources.GetString("lValM.Values.Text");
            // 
            // lUnitValN
            // 
            resources.ApplyResources(this.lUnitValN, "lUnitValN");
            this.lUnitValN.Name = "lUnitValN";
            this.lUnitValN.Values.Text = resources.GetString("lUnitValN.Values.Text");
            // 
            // numValM
            // 
            this.numValM.DecimalPlaces = 2;
            this.numValM.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValM, "numValM");
            this.numValM.Name = "numValM";
            this.numValM.Value = new decimal(new int[] {
            35,
            0,
            0,
            65536});
            this.numValM.ValueChanged += new System.EventHandler(this.numValD_ValueChanged);
            // 
            // lUnitValM
            // 
            resources.ApplyResources(this.lUnitValM, "lUnitValM");
            this.lUnitValM.Name = "lUnitValM";
            this.lUnitValM.Values.Text = resources.GetString("lUnitValM.Values.Text");
            // 
            // numValN
            // 
            this.numValN.DecimalPlaces = 2;
            this.numValN.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValN, "numValN");
            this.numValN.Name = "numValN";
            this.numValN.Value = new decimal(new int[] {
            35,
            0,
            0,
            65536});
            this.numValN.ValueChanged += new System.EventHandler(this.numValE_ValueChanged);
            // 
            // lValN
            // 
            resources.ApplyResources(this.lValN, "lValN");
            this.lValN.Name = "lValN";
            this.lValN.Values.Text = resources.GetString("lValN.Values.Text");
            // 
            // lRotateDegree
            // 
            resources.ApplyResources(this.lRotateDegree, "lRotateDegree");
            this.lRotateDegree.Name = "lRotateDegree";
            this.lRotateDegree.Values.Text = resources.GetString("lRotateDegree.Values.Text");
            // 
            // nudRotateRoom
            // 
            this.nudRotateRoom.DecimalPlaces = 1;
            this.nudRotateRoom.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            resources.ApplyResources(this.nudRotateRoom, "nudRotateRoom");
            this.nudRotateRoom.Maximum = new decimal(new int[] {
            359,
            0,
            0,
            0});
            this.nudRotateRoom.Name = "nudRotateRoom";
            this.nudRotateRoom.ValueChanged += new System.EventHandler(this.nudRotateRoom_ValueChanged);
            // 
            // lRotate
            // 
            resources.ApplyResources(this.lRotate, "lRotate");
            this.lRotate.Name = "lRotate";
            this.lRotate.Values.Text = resources.GetString("lRotate.Values.Text");
            // 
            // cbMirrorVertical
            // 
            resources.ApplyResources(this.cbMirrorVertical, "cbMirrorVertical");
            this.cbMirrorVertical.Name = "cbMirrorVertical";
            this.cbMirrorVertical.Values.Text = resources.GetString("cbMirrorVertical.Values.Text");
            this.cbMirrorVertical.Click += new System.EventHandler(this.cbMirrorHorizontal_Click);
            // 
            // cbMirrorHorizontal
            // 
            resources.ApplyResources(this.cbMirrorHorizontal, "cbMirrorHorizontal");
            this.cbMirrorHorizontal.Name = "cbMirrorHorizontal";
            this.cbMirrorHorizontal.Values.Text = resources.GetString("cbMirrorHorizontal.Values.Text");
            this.cbMirrorHorizontal.Click += new System.EventHandler(this.cbMirrorHorizontal_Click);
            // 
            // selectFloorShape
            // 
            // 
            // selectFloorShape.ImageList
            // 
            this.selectFloorShape.ImageList = null;
            resources.ApplyResources(this.selectFloorShape, "selectFloorShape");
            this.selectFloorShape.Name = "selectFloorShape";
            this.selectFloorShape.PreferredItemSize = new System.Drawing.Size(1, 1);
            this.selectFloorShape.SmoothScrolling = false;
            this.selectFloorShape.SelectedIndexChanged += new System.EventHandler(this.selectFloorShape_SelectedIndexChanged);
            this.selectFloorShape.Click += new System.EventHandler(this.selectFloorShape_Click);
            // 
            // btEditFloor
            // 
            resources.ApplyResources(this.btEditFloor, "btEditFloor");
            this.btEditFloor.Name = "btEditFloor";
            this.btEditFloor.Values.Text = resources.GetString("btEditFloor.Values.Text");
            this.btEditFloor.Click += new System.EventHandler(this.btEditFloor_Click);
            // 
            // gbRooms
            // 
            resources.ApplyResources(this.gbRooms, "gbRooms");
            this.gbRooms.CaptionOverlap = 1D;
            this.gbRooms.Name = "gbRooms";
            // 
            // gbRooms.Panel
            // 
            this.gbRooms.Panel.Controls.Add(this.btRenameZone);
            this.gbRooms.Panel.Controls.Add(this.btAddZone);
            this.gbRooms.Panel.Controls.Add(this.btAddRoom);
            this.gbRooms.Panel.Controls.Add(this.cbZoneOwnZoneHeight);
            this.gbRooms.Panel.Controls.Add(this.lUnitZoneHeight);
            this.gbRooms.Panel.Controls.Add(this.nudZoneHeight);
            this.gbRooms.Panel.Controls.Add(this.btZoneDelete);
            this.gbRooms.Panel.Controls.Add(this.btColor);
            this.gbRooms.Panel.Controls.Add(this.gbRoof);
            this.gbRooms.Panel.Controls.Add(this.gbOffset);
            this.gbRooms.Panel.Controls.Add(this.lColor);
            this.gbRooms.Panel.Controls.Add(this.tbRoomName);
            this.gbRooms.Panel.Controls.Add(this.lRoomName);
            this.gbRooms.Panel.Controls.Add(this.lZoneType);
            this.gbRooms.Panel.Controls.Add(this.cbZone);
            this.gbRooms.Panel.Controls.Add(this.lNumRooms);
            this.gbRooms.Panel.Controls.Add(this.lSelectedZone);
            this.gbRooms.Panel.Controls.Add(this.nudActualRoom);
            this.gbRooms.Values.Heading = resources.GetString("gbRooms.Values.Heading");
            // 
            // btRenameZone
            // 
            resources.ApplyResources(this.btRenameZone, "btRenameZone");
            this.btRenameZone.Name = "btRenameZone";
            this.btRenameZone.Values.Text = resources.GetString("btRenameZone.Values.Text");
            this.btRenameZone.Click += new System.EventHandler(this.btRenameZone_Click);
            // 
            // btAddZone
            // 
            resources.ApplyResources(this.btAddZone, "btAddZone");
            this.btAddZone.Name = "btAddZone";
            this.btAddZone.Values.Text = resources.GetString("btAddZone.Values.Text");
            this.btAddZone.Click += new System.EventHandler(this.btAddZone_Click);
            // 
            // btAddRoom
            // 
            resources.ApplyResources(this.btAddRoom, "btAddRoom");
            this.btAddRoom.KryptonCommand = this.cmdCopyRoom;
            this.btAddRoom.KryptonContextMenu = this.cmAddRoom;
            this.btAddRoom.Name = "btAddRoom";
            this.btAddRoom.Values.Text = resources.GetString("btAddRoom.Values.Text");
            // 
            // cmdCopyRoom
            // 
            resources.ApplyResources(this.cmdCopyRoom, "cmdCopyRoom");
            this.cmdCopyRoom.Execute += new System.EventHandler(this.cmdCopyRoom_Execute);
            // 
            // cmAddRoom
            // 
            this.cmAddRoom.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems4});
            // 
            // kryptonContextMenuItems4
            // 
            this.kryptonContextMenuItems4.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem3,
            this.kryptonContextMenuItem2});
            // 
            // kryptonContextMenuItem3
            // 
            this.kryptonContextMenuItem3.KryptonCommand = this.cmdCopyRoomGeometryOnly;
            resources.ApplyResources(this.kryptonContextMenuItem3, "kryptonContextMenuItem3");
            // 
            // cmdCopyRoomGeometryOnly
            // 
            resources.ApplyResources(this.cmdCopyRoomGeometryOnly, "cmdCopyRoomGeometryOnly");
            this.cmdCopyRoomGeometryOnly.Execute += new System.EventHandler(this.cmdCopyRoomGeometryOnly_Execute);
            // 
            // kryptonContextMenuItem2
            // 
            this.kryptonContextMenuItem2.KryptonCommand = this.cmdAddRoom;
            resources.ApplyResources(this.kryptonContextMenuItem2, "kryptonContextMenuItem2");
            // 
            // cmdAddRoom
            // 
            resources.ApplyResources(this.cmdAddRoom, "cmdAddRoom");
            this.cmdAddRoom.Execute += new System.EventHandler(this.cmdAddRoom_Execute);
            // 
            // cbZoneOwnZoneHeight
            // 
            resources.ApplyResources(this.cbZoneOwnZoneHeight, "cbZoneOwnZoneHeight");
            this.cbZoneOwnZoneHeight.Name = "cbZoneOwnZoneHeight";
            this.cbZoneOwnZoneHeight.StateCommon.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.cbZoneOwnZoneHeight.Values.Text = resources.GetString("cbZoneOwnZoneHeight.Values.Text");
            this.cbZoneOwnZoneHeight.CheckedChanged += new System.EventHandler(this.cbZoneHeightFromFloor_CheckedChanged);
            // 
            // lUnitZoneHeight
            // 
            resources.ApplyResources(this.lUnitZoneHeight, "lUnitZoneHeight");
            this.lUnitZoneHeight.Name = "lUnitZoneHeight";
            this.lUnitZoneHeight.Values.Text = resources.GetString("lUnitZoneHeight.Values.Text");
            // 
            // nudZoneHeight
            // 
            this.nudZoneHeight.DecimalPlaces = 2;
            resources.ApplyResources(this.nudZoneHeight, "nudZoneHeight");
            this.nudZoneHeight.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            this.nudZoneHeight.Name = "nudZoneHeight";
            this.nudZoneHeight.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
            this.nudZoneHeight.ValueChanged += new System.EventHandler(this.nudZoneHeight_ValueChanged);
            // 
            // btZoneDelete
            // 
            resources.ApplyResources(this.btZoneDelete, "btZoneDelete");
            this.btZoneDelete.Name = "btZoneDelete";
            this.btZoneDelete.StateCommon.Back.Color2 = System.Drawing.Color.Red;
            this.btZoneDelete.Values.Text = resources.GetString("btZoneDelete.Values.Text");
            this.btZoneDelete.Click += new System.EventHandler(this.btZoneDelete_Click);
            // 
            // btColor
            // 
            this.btColor.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(136)))), ((int)(((byte)(193)))), ((int)(((byte)(63)))));
            resources.ApplyResources(this.btColor, "btColor");
            this.btColor.Name = "btColor";
            this.btColor.UseVisualStyleBackColor = true;
            this.btColor.Click += new System.EventHandler(this.btColor_Click);
            // 
            // gbRoof
            // 
            this.gbRoof.CaptionOverlap = 1D;
            resources.ApplyResources(this.gbRoof, "gbRoof");
            this.gbRoof.Name = "gbRoof";
            // 
            // gbRoof.Panel
            // 
            this.gbRoof.Panel.Controls.Add(this.lRoofMainAngle);
            this.gbRoof.Panel.Controls.Add(this.cbZoneHasRoof);
            this.gbRoof.Panel.Controls.Add(this.nudMainRoofAngle);
            this.gbRoof.Panel.Controls.Add(this.lRoofAngleLabel);
            this.gbRoof.Panel.Controls.Add(this.btZoneEditRoof);
            this.gbRoof.Values.Heading = resources.GetString("gbRoof.Values.Heading");
            // 
            // lRoofMainAngle
            // 
            resources.ApplyResources(this.lRoofMainAngle, "lRoofMainAngle");
            this.lRoofMainAngle.Name = "lRoofMainAngle";
            this.lRoofMainAngle.Values.Text = resources.GetString("lRoofMainAngle.Values.Text");
            // 
            // cbZoneHasRoof
            // 
            resources.ApplyResources(this.cbZoneHasRoof, "cbZoneHasRoof");
            this.cbZoneHasRoof.Name = "cbZoneHasRoof";
            this.cbZoneHasRoof.Values.Text = resources.GetString("cbZoneHasRoof.Values.Text");
            this.cbZoneHasRoof.CheckedChanged += new System.EventHandler(this.cbZoneHasRoof_CheckedChanged);
            // 
            // nudMainRoofAngle
            // 
            this.nudMainRoofAngle.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            resources.ApplyResources(this.nudMainRoofAngle, "nudMainRoofAngle");
            this.nudMainRoofAngle.Maximum = new decimal(new int[] {
            89,
            0,
            0,
            0});
            this.nudMainRoofAngle.Minimum = new decimal(new int[] {
            2,
            0,
            0,
            0});
            this.nudMainRoofAngle.Name = "nudMainRoofAngle";
            this.nudMainRoofAngle.Value = new decimal(new int[] {
            30,
            0,
            0,
            0});
            this.nudMainRoofAngle.ValueChanged += new System.EventHandler(this.nudMainRoofAngle_ValueChanged);
            // 
            // lRoofAngleLabel
            // 
            resources.ApplyResources(this.lRoofAngleLabel, "lRoofAngleLabel");
            this.lRoofAngleLabel.Name = "lRoofAngleLabel";
            this.lRoofAngleLabel.Values.Text = resources.GetString("lRoofAngleLabel.Values.Text");
            // 
            // btZoneEditRoof
            // 
            resources.ApplyResources(this.btZoneEditRoof, "btZoneEditRoof");
            this.btZoneEditRoof.Name = "btZoneEditRoof";
            this.btZoneEditRoof.Values.Text = resources.GetString("btZoneEditRoof.Values.Text");
            this.btZoneEditRoof.Click += new System.EventHandler(this.btZoneEditRoof_Click);
            // 
            // gbOffset
            // 
            this.gbOffset.CaptionOverlap = 1D;
            resources.ApplyResources(this.gbOffset, "gbOffset");
            this.gbOffset.Name = "gbOffset";
            // 
            // gbOffset.Panel
            // 
            this.gbOffset.Panel.Controls.Add(this.lOffsetZ);
            this.gbOffset.Panel.Controls.Add(this.nudOffsetZ);
            this.gbOffset.Panel.Controls.Add(this.lUnitOffsetZ);
            this.gbOffset.Panel.Controls.Add(this.nudOffsetX);
            this.gbOffset.Panel.Controls.Add(this.lOffsetY);
            this.gbOffset.Panel.Controls.Add(this.nudOffsetY);
            this.gbOffset.Panel.Controls.Add(this.lUnitOffsetY);
            this.gbOffset.Panel.Controls.Add(this.lOffsetX);
            this.gbOffset.Panel.Controls.Add(this.lUnitOffsetX);
            this.gbOffset.Values.Heading = resources.GetString("gbOffset.Values.Heading");
            // 
            // lOffsetZ
            // 
            resources.ApplyResources(this.lOffsetZ, "lOffsetZ");
            this.lOffsetZ.Name = "lOffsetZ";
            this.lOffsetZ.Values.Text = resources.GetString("lOffsetZ.Values.Text");
            // 
            // nudOffsetZ
            // 
            this.nudOffsetZ.DecimalPlaces = 2;
            this.nudOffsetZ.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.nudOffsetZ, "nudOffsetZ");
            this.nudOffsetZ.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.nudOffsetZ.Minimum = new decimal(new int[] {
            10000,
            0,
            0,
            -2147483648});
            this.nudOffsetZ.Name = "nudOffsetZ";
            this.nudOffsetZ.ValueChanged += new System.EventHandler(this.nudOffsetZ_ValueChanged);
            // 
            // lUnitOffsetZ
            // 
            resources.ApplyResources(this.lUnitOffsetZ, "lUnitOffsetZ");
            this.lUnitOffsetZ.Name = "lUnitOffsetZ";
            this.lUnitOffsetZ.Values.Text = resources.GetString("lUnitOffsetZ.Values.Text");
            // 
            // nudOffsetX
            // 
            this.nudOffsetX.DecimalPlaces = 2;
            this.nudOffsetX.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.nudOffsetX, "nudOffsetX");
            this.nudOffsetX.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.nudOffsetX.Minimum = new decimal(new int[] {
            10000,
            0,
            0,
            -2147483648});
            this.nudOffsetX.Name = "nudOffsetX";
            this.nudOffsetX.ValueChanged += new System.EventHandler(this.nudOffsetX_ValueChanged);
            // 
            // lOffsetY
            // 
            resources.ApplyResources(this.lOffsetY, "lOffsetY");
            this.lOffsetY.Name = "lOffsetY";
            this.lOffsetY.Values.Text = resources.GetString("lOffsetY.Values.Text");
            // 
            // nudOffsetY
            // 
            this.nudOffsetY.DecimalPlaces = 2;
            this.nudOffsetY.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.nudOffsetY, "nudOffsetY");
            this.nudOffsetY.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.nudOffsetY.Minimum = new decimal(new int[] {
            10000,
            0,
            0,
            -2147483648});
            this.nudOffsetY.Name = "nudOffsetY";
            this.nudOffsetY.ValueChanged += new System.EventHandler(this.nudOffsetY_ValueChanged);
            // 
            // lUnitOffsetY
            // 
            resources.ApplyResources(this.lUnitOffsetY, "lUnitOffsetY");
            this.lUnitOffsetY.Name = "lUnitOffsetY";
            this.lUnitOffsetY.Values.Text = resources.GetString("lUnitOffsetY.Values.Text");
            // 
            // lOffsetX
            // 
            resources.ApplyResources(this.lOffsetX, "lOffsetX");
            this.lOffsetX.Name = "lOffsetX";
            this.lOffsetX.Values.Text = resources.GetString("lOffsetX.Values.Text");
            // 
            // lUnitOffsetX
            // 
            resources.ApplyResources(this.lUnitOffsetX, "lUnitOffsetX");
            this.lUnitOffsetX.Name = "lUnitOffsetX";
            this.lUnitOffsetX.Values.Text = resources.GetString("lUnitOffsetX.Values.Text");
            // 
            // lColor
            // 
            resources.ApplyResources(this.lColor, "lColor");
            this.lColor.Name = "lColor";
            this.lColor.Values.Text = resources.GetString("lColor.Values.Text");
            // 
            // tbRoomName
            // 
            resources.ApplyResources(this.tbRoomName, "tbRoomName");
            this.tbRoomName.Name = "tbRoomName";
            this.tbRoomName.TextChanged += new System.EventHandler(this.tbRoomName_TextChanged);
            // 
            // lRoomName
            // 
            resources.ApplyResources(this.lRoomName, "lRoomName");
            this.lRoomName.Name = "lRoomName";
            this.lRoomName.Values.Text = resources.GetString("lRoomName.Values.Text");
            // 
            // lZoneType
            // 
            resources.ApplyResources(this.lZoneType, "lZoneType");
            this.lZoneType.Name = "lZoneType";
            this.lZoneType.Values.Text = resources.GetString("lZoneType.Values.Text");
            // 
            // cbZone
            // 
            this.cbZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbZone.DropDownWidth = 142;
            resources.ApplyResources(this.cbZone, "cbZone");
            this.cbZone.Name = "cbZone";
            this.cbZone.SelectedIndexChanged += new System.EventHandler(this.cbZone_SelectedIndexChanged);
            // 
            // lNumRooms
            // 
            resources.ApplyResources(this.lNumRooms, "lNumRooms");
            this.lNumRooms.Name = "lNumRooms";
            this.lNumRooms.Values.Text = resources.GetString("lNumRooms.Values.Text");
            // 
            // lSelectedZone
            // 
            resources.ApplyResources(this.lSelectedZone, "lSelectedZone");
            this.lSelectedZone.Name = "lSelectedZone";
            this.lSelectedZone.Values.Text = resources.GetString("lSelectedZone.Values.Text");
            // 
            // nudActualRoom
            // 
            resources.ApplyResources(this.nudActualRoom, "nudActualRoom");
            this.nudActualRoom.Maximum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudActualRoom.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudActualRoom.Name = "nudActualRoom";
            this.nudActualRoom.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudActualRoom.ValueChanged += new System.EventHandler(this.nudActualRoom_ValueChanged);
            // 
            // gbFloorMeasurement
            // 
            resources.ApplyResources(this.gbFloorMeasurement, "gbFloorMeasurement");
            this.gbFloorMeasurement.CaptionOverlap = 1D;
            this.gbFloorMeasurement.GroupBorderStyle = ComponentFactory.Krypton.Toolkit.PaletteBorderStyle.GroupBoxNoHeading;
            this.gbFloorMeasurement.Name = "gbFloorMeasurement";
            // 
            // gbFloorMeasurement.Panel
            // 
            this.gbFloorMeasurement.Panel.Controls.Add(this.kryptonDropButton1);
            this.gbFloorMeasurement.Panel.Controls.Add(this.btFloorDelete);
            this.gbFloorMeasurement.Panel.Controls.Add(this.tbFloorName);
            this.gbFloorMeasurement.Panel.Controls.Add(this.lFloorName);
            this.gbFloorMeasurement.Panel.Controls.Add(this.lNumFloors);
            this.gbFloorMeasurement.Panel.Controls.Add(this.lSelectedFloor);
            this.gbFloorMeasurement.Panel.Controls.Add(this.nudActualFloor);
            this.gbFloorMeasurement.Panel.Controls.Add(this.lUnitFloorHeight);
            this.gbFloorMeasurement.Panel.Controls.Add(this.numValFloorHeight);
            this.gbFloorMeasurement.Panel.Controls.Add(this.lValFloorHeight);
            this.gbFloorMeasurement.Values.Heading = resources.GetString("gbFloorMeasurement.Values.Heading");
            // 
            // kryptonDropButton1
            // 
            resources.ApplyResources(this.kryptonDropButton1, "kryptonDropButton1");
            this.kryptonDropButton1.KryptonCommand = this.cmdCopyFloor;
            this.kryptonDropButton1.KryptonContextMenu = this.cmAddFloor;
            this.kryptonDropButton1.Name = "kryptonDropButton1";
            this.kryptonDropButton1.Values.Text = resources.GetString("kryptonDropButton1.Values.Text");
            // 
            // cmdCopyFloor
            // 
            resources.ApplyResources(this.cmdCopyFloor, "cmdCopyFloor");
            this.cmdCopyFloor.Execute += new System.EventHandler(this.cmdCopyFloor_Execute);
            // 
            // cmAddFloor
            // 
            this.cmAddFloor.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItems5});
            // 
            // kryptonContextMenuItems5
            // 
            this.kryptonContextMenuItems5.Items.AddRange(new ComponentFactory.Krypton.Toolkit.KryptonContextMenuItemBase[] {
            this.kryptonContextMenuItem4,
            this.kryptonContextMenuItem5});
            // 
            // kryptonContextMenuItem4
            // 
            this.kryptonContextMenuItem4.KryptonCommand = this.cmdCopyFloorGeometryOnly;
            resources.ApplyResources(this.kryptonContextMenuItem4, "kryptonContextMenuItem4");
            // 
            // cmdCopyFloorGeometryOnly
            // 
            resources.ApplyResources(this.cmdCopyFloorGeometryOnly, "cmdCopyFloorGeometryOnly");
            this.cmdCopyFloorGeometryOnly.Execute += new System.EventHandler(this.cmdCopyFloorGeometryOnly_Execute);
            // 
            // kryptonContextMenuItem5
            // 
            this.kryptonContextMenuItem5.KryptonCommand = this.cmdAddFloor;
            resources.ApplyResources(this.kryptonContextMenuItem5, "kryptonContextMenuItem5");
            // 
            // cmdAddFloor
            // 
            resources.ApplyResources(this.cmdAddFloor, "cmdAddFloor");
            this.cmdAddFloor.Execute += new System.EventHandler(this.cmdAddFloor_Execute);
            // 
            // btFloorDelete
            // 
            resources.ApplyResources(this.btFloorDelete, "btFloorDelete");
            this.btFloorDelete.Name = "btFloorDelete";
            this.btFloorDelete.StateCommon.Back.Color2 = System.Drawing.Color.Red;
            this.btFloorDelete.Values.Text = resources.GetString("btFloorDelete.Values.Text");
            this.btFloorDelete.Click += new System.EventHandler(this.btFloorDelete_Click);
            // 
            // tbFloorName
            // 
            resources.ApplyResources(this.tbFloorName, "tbFloorName");
            this.tbFloorName.Name = "tbFloorName";
            this.tbFloorName.TextChanged += new System.EventHandler(this.tbFloorName_TextChanged);
            // 
            // lFloorName
            // 
            resources.ApplyResources(this.lFloorName, "lFloorName");
            this.lFloorName.Name = "lFloorName";
            this.lFloorName.Values.Text = resources.GetString("lFloorName.Values.Text");
            // 
            // lNumFloors
            // 
            resources.ApplyResources(this.lNumFloors, "lNumFloors");
            this.lNumFloors.Name = "lNumFloors";
            this.lNumFloors.Values.Text = resources.GetString("lNumFloors.Values.Text");
            // 
            // lSelectedFloor
            // 
            resources.ApplyResources(this.lSelectedFloor, "lSelectedFloor");
            this.lSelectedFloor.Name = "lSelectedFloor";
            this.lSelectedFloor.Values.Text = resources.GetString("lSelectedFloor.Values.Text");
            // 
            // nudActualFloor
            // 
            resources.ApplyResources(this.nudActualFloor, "nudActualFloor");
            this.nudActualFloor.Maximum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudActualFloor.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudActualFloor.Name = "nudActualFloor";
            this.nudActualFloor.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudActualFloor.ValueChanged += new System.EventHandler(this.nudActualFloor_ValueChanged);
            // 
            // lUnitFloorHeight
            // 
            resources.ApplyResources(this.lUnitFloorHeight, "lUnitFloorHeight");
            this.lUnitFloorHeight.Name = "lUnitFloorHeight";
            this.lUnitFloorHeight.Values.Text = resources.GetString("lUnitFloorHeight.Values.Text");
            // 
            // numValFloorHeight
            // 
            this.numValFloorHeight.DecimalPlaces = 2;
            this.numValFloorHeight.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            resources.ApplyResources(this.numValFloorHeight, "numValFloorHeight");
            this.numValFloorHeight.Name = "numValFloorHeight";
            this.numValFloorHeight.Value = new decimal(new int[] {
            3,
            0,
            0,
            0});
            this.numValFloorHeight.ValueChanged += new System.EventHandler(this.numValFloorHeight_ValueChanged);
            // 
            // lValFloorHeight
            // 
            resources.ApplyResources(this.lValFloorHeight, "lValFloorHeight");
            this.lValFloorHeight.Name = "lValFloorHeight";
            this.lValFloorHeight.Values.Text = resources.GetString("lValFloorHeight.Values.Text");
            // 
            // kryptonPanel
            // 
            this.kryptonPanel.Controls.Add(this.lRoomsOverlap);
            this.kryptonPanel.Controls.Add(this.pbPreviewSmall);
            this.kryptonPanel.Controls.Add(this.btProjectSettings);
            this.kryptonPanel.Controls.Add(this.btOK);
            this.kryptonPanel.Controls.Add(this.btCancel);
            this.kryptonPanel.Controls.Add(this.dockNavAssistant);
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // lRoomsOverlap
            // 
            resources.ApplyResources(this.lRoomsOverlap, "lRoomsOverlap");
            this.lRoomsOverlap.Name = "lRoomsOverlap";
            this.lRoomsOverlap.StateCommon.ShortText.Color1 = System.Drawing.Color.Red;
            this.lRoomsOverlap.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.lRoomsOverlap.Values.Text = resources.GetString("lRoomsOverlap.Values.Text");
            // 
            // pbPreviewSmall
            // 
            resources.ApplyResources(this.pbPreviewSmall, "pbPreviewSmall");
            this.pbPreviewSmall.Name = "pbPreviewSmall";
            this.pbPreviewSmall.TabStop = false;
            // 
            // btProjectSettings
            // 
            resources.ApplyResources(this.btProjectSettings, "btProjectSettings");
            this.btProjectSettings.Name = "btProjectSettings";
            this.btProjectSettings.Values.Text = resources.GetString("btProjectSettings.Values.Text");
            this.btProjectSettings.Click += new System.EventHandler(this.btProjectSettings_Click);
            // 
            // btOK
            // 
            resources.ApplyResources(this.btOK, "btOK");
            this.btOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btOK.Name = "btOK";
            this.btOK.Values.Text = resources.GetString("btOK.Values.Text");
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // btCancel
            // 
            resources.ApplyResources(this.btCancel, "btCancel");
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Name = "btCancel";
            this.btCancel.Values.Text = resources.GetString("btCancel.Values.Text");
            // 
            // dockNavAssistant
            // 
            resources.ApplyResources(this.dockNavAssistant, "dockNavAssistant");
            this.dockNavAssistant.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.dockNavAssistant.Bar.ItemSizing = ComponentFactory.Krypton.Navigator.BarItemSizing.SameWidthAndHeight;
            this.dockNavAssistant.Button.ButtonDisplayLogic = ComponentFactory.Krypton.Navigator.ButtonDisplayLogic.None;
            this.dockNavAssistant.Button.CloseButtonAction = ComponentFactory.Krypton.Navigator.CloseButtonAction.None;
            this.dockNavAssistant.Button.CloseButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Hide;
            this.dockNavAssistant.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.Text;
            this.dockNavAssistant.Header.HeaderVisibleSecondary = false;
            this.dockNavAssistant.Name = "dockNavAssistant";
            this.dockNavAssistant.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.Panel;
            this.dockNavAssistant.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageFloorMeasurements});
            this.dockNavAssistant.SelectedIndex = 0;
            // 
            // pageFloorMeasurements
            // 
            this.pageFloorMeasurements.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageFloorMeasurements.Controls.Add(this.gbRoomShape);
            this.pageFloorMeasurements.Controls.Add(this.gbRooms);
            this.pageFloorMeasurements.Controls.Add(this.gbFloorMeasurement);
            this.pageFloorMeasurements.Flags = 65534;
            this.pageFloorMeasurements.LastVisibleSet = true;
            this.pageFloorMeasurements.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageFloorMeasurements.Name = "pageFloorMeasurements";
            resources.ApplyResources(this.pageFloorMeasurements, "pageFloorMeasurements");
            this.pageFloorMeasurements.UniqueName = "90B8AB9E008D4459F78849EE5287CA8B";
            // 
            // kryptonContextMenuItem1
            // 
            resources.ApplyResources(this.kryptonContextMenuItem1, "kryptonContextMenuItem1");
            // 
            // kryptonContextMenuCheckButton1
            // 
            resources.ApplyResources(this.kryptonContextMenuCheckButton1, "kryptonContextMenuCheckButton1");
            // 
            // BuildingAForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.kryptonPanel);
            this.MaximizeBox = false;
            this.Name = "BuildingAForm";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Shown += new System.EventHandler(this.BuildingAForm_Shown);
            this.gbRoomShape.Panel.ResumeLayout(false);
            this.gbRoomShape.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbRoomShape)).EndInit();
            this.gbRoomShape.ResumeLayout(false);
            this.gbShapeValues.Panel.ResumeLayout(false);
            this.gbShapeValues.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbShapeValues)).EndInit();
            this.gbShapeValues.ResumeLayout(false);
            this.gbRooms.Panel.ResumeLayout(false);
            this.gbRooms.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbRooms)).EndInit();
            this.gbRooms.ResumeLayout(false);
            this.gbRoof.Panel.ResumeLayout(false);
            this.gbRoof.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbRoof)).EndInit();
            this.gbRoof.ResumeLayout(false);
            this.gbOffset.Panel.ResumeLayout(false);
            this.gbOffset.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbOffset)).EndInit();
            this.gbOffset.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cbZone)).EndInit();
            this.gbFloorMeasurement.Panel.ResumeLayout(false);
            this.gbFloorMeasurement.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbFloorMeasurement)).EndInit();
            this.gbFloorMeasurement.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pbPreviewSmall)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dockNavAssistant)).EndInit();
            this.dockNavAssistant.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageFloorMeasurements)).EndInit();
            this.pageFloorMeasurements.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRoomsOverlap;
    }
}
