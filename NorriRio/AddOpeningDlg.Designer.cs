namespace NorriRio
{
    using ComponentFactory.Krypton.Docking;
    using ComponentFactory.Krypton.Navigator;
    using ComponentFactory.Krypton.Toolkit;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Resources;
    using System.Windows.Forms;

    public partial class AddOpeningDlg : KryptonForm
    {
        private IContainer components;
        private KryptonPanel kryptonPanel;
        internal KryptonTextBox tbName;
        private KryptonLabel lName;
        internal KryptonTextBox tbEnergyValue;
        private KryptonLabel lEnergyValue;
        private KryptonButton btCancel;
        private KryptonButton btOk;
        private KryptonLabel lInnerDistance;
        private KryptonLabel lCount;
        private KryptonLabel lWallDistance;
        private KryptonLabel lHeight;
        private KryptonLabel lWidth;
        internal KryptonNumericUpDown nudWallDistance;
        internal KryptonNumericUpDown nudHeight;
        internal KryptonNumericUpDown nudWidth;
        internal KryptonNumericUpDown nudInnerDistance;
        internal KryptonNumericUpDown nudCount;
        internal KryptonNumericUpDown nudParapetHeight;
        private KryptonLabel lParapetHeight;
        private PictureBox pbPreview;
        private KryptonCheckBox cbUseSettingForAll;
        private Label lEditDialogCaption;
        private KryptonLabel lOpeningDoesntFit;
        private KryptonDockableNavigator dnAddOpening;
        private KryptonPage pageWithValues;
        private KryptonPage pageWithPercent;
        private KryptonGroupBox gbInfo;
        private KryptonLabel lOpeningUnit;
        private KryptonTextBox tbOpeningArea;
        private KryptonLabel lAreaOpening;
        private KryptonLabel lAreaUnit;
        private KryptonTextBox tbAreaArea;
        private KryptonLabel lAreaArea;
        private KryptonLabel lPercentage;
        internal KryptonNumericUpDown nudPercentage;
        private KryptonCheckBox cbRoofAreasToo;
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddOpeningDlg));
            this.gbInfo = new ComponentFactory.Krypton.Toolkit.KryptonGroupBox();
            this.lOpeningUnit = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.tbOpeningArea = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lAreaOpening = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lAreaUnit = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.tbAreaArea = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lAreaArea = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.cbRoofAreasToo = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.dnAddOpening = new ComponentFactory.Krypton.Docking.KryptonDockableNavigator();
            this.pageWithValues = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.lWallDistance = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudInnerDistance = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.nudCount = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lWidth = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudWallDistance = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.nudHeight = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lHeight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lParapetHeight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudWidth = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lCount = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudParapetHeight = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lInnerDistance = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.pageWithPercent = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.lPercentage = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.nudPercentage = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lOpeningDoesntFit = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lEditDialogCaption = new System.Windows.Forms.Label();
            this.cbUseSettingForAll = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.pbPreview = new System.Windows.Forms.PictureBox();
            this.tbName = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lName = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.tbEnergyValue = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lEnergyValue = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btCancel = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btOk = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            ((System.ComponentModel.ISupportInitialize)(this.gbInfo)).BeginInit();
            this.gbInfo.Panel.SuspendLayout();
            this.gbInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dnAddOpening)).BeginInit();
            this.dnAddOpening.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageWithValues)).BeginInit();
            this.pageWithValues.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageWithPercent)).BeginInit();
            this.pageWithPercent.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPreview)).BeginInit();
            this.SuspendLayout();
            // 
            // gbInfo
            // 
            resources.ApplyResources(this.gbInfo, "gbInfo");
            this.gbInfo.CaptionOverlap = 1D;
            this.gbInfo.Name = "gbInfo";
            // 
            // gbInfo.Panel
            // 
            resources.ApplyResources(this.gbInfo.Panel, "gbInfo.Panel");
            this.gbInfo.Panel.Controls.Add(this.lOpeningUnit);
            this.gbInfo.Panel.Controls.Add(this.tbOpeningArea);
            this.gbInfo.Panel.Controls.Add(this.lAreaOpening);
            this.gbInfo.Panel.Controls.Add(this.lAreaUnit);
            this.gbInfo.Panel.Controls.Add(this.tbAreaArea);
            this.gbInfo.Panel.Controls.Add(this.lAreaArea);
            this.gbInfo.Values.Description = resources.GetString("gbInfo.Values.Description");
            this.gbInfo.Values.Heading = resources.GetString("gbInfo.Values.Heading");
            this.gbInfo.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("gbInfo.Values.ImageTransparentColor")));
            // 
            // lOpeningUnit
            // 
            resources.ApplyResources(this.lOpeningUnit, "lOpeningUnit");
            this.lOpeningUnit.Name = "lOpeningUnit";
            this.lOpeningUnit.Values.ExtraText = resources.GetString("lOpeningUnit.Values.ExtraText");
            this.lOpeningUnit.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lOpeningUnit.Values.ImageTransparentColor")));
            this.lOpeningUnit.Values.Text = resources.GetString("lOpeningUnit.Values.Text");
            // 
            // tbOpeningArea
            // 
            resources.ApplyResources(this.tbOpeningArea, "tbOpeningArea");
            this.tbOpeningArea.Name = "tbOpeningArea";
            this.tbOpeningArea.ReadOnly = true;
            this.tbOpeningArea.TabStop = false;
            // 
            // lAreaOpening
            // 
            resources.ApplyResources(this.lAreaOpening, "lAreaOpening");
            this.lAreaOpening.Name = "lAreaOpening";
            this.lAreaOpening.Values.ExtraText = resources.GetString("lAreaOpening.Values.ExtraText");
            this.lAreaOpening.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lAreaOpening.Values.ImageTransparentColor")));
            this.lAreaOpening.Values.Text = resources.GetString("lAreaOpening.Values.Text");
            // 
            // lAreaUnit
            // 
            resources.ApplyResources(this.lAreaUnit, "lAreaUnit");
            this.lAreaUnit.Name = "lAreaUnit";
            this.lAreaUnit.Values.ExtraText = resources.GetString("lAreaUnit.Values.ExtraText");
            this.lAreaUnit.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lAreaUnit.Values.ImageTransparentColor")));
            this.lAreaUnit.Values.Text = resources.GetString("lAreaUnit.Values.Text");
            // 
            // tbAreaArea
            // 
            resources.ApplyResources(this.tbAreaArea, "tbAreaArea");
            this.tbAreaArea.Name = "tbAreaArea";
            this.tbAreaArea.ReadOnly = true;
            this.tbAreaArea.TabStop = false;
            // 
            // lAreaArea
            // 
            resources.ApplyResources(this.lAreaArea, "lAreaArea");
            this.lAreaArea.Name = "lAreaArea";
            this.lAreaArea.Values.ExtraText = resources.GetString("lAreaArea.Values.ExtraText");
            this.lAreaArea.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lAreaArea.Values.ImageTransparentColor")));
            this.lAreaArea.Values.Text = resources.GetString("lAreaArea.Values.Text");
            // 
            // kryptonPanel
            // 
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Controls.Add(this.cbRoofAreasToo);
            this.kryptonPanel.Controls.Add(this.dnAddOpening);
            this.kryptonPanel.Controls.Add(this.lOpeningDoesntFit);
            this.kryptonPanel.Controls.Add(this.lEditDialogCaption);
            this.kryptonPanel.Controls.Add(this.cbUseSettingForAll);
            this.kryptonPanel.Controls.Add(this.pbPreview);
            this.kryptonPanel.Controls.Add(this.tbName);
            this.kryptonPanel.Controls.Add(this.lName);
            this.kryptonPanel.Controls.Add(this.tbEnergyValue);
            this.kryptonPanel.Controls.Add(this.lEnergyValue);
            this.kryptonPanel.Controls.Add(this.btCancel);
            this.kryptonPanel.Controls.Add(this.btOk);
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // cbRoofAreasToo
            // 
            resources.ApplyResources(this.cbRoofAreasToo, "cbRoofAreasToo");
            this.cbRoofAreasToo.Name = "cbRoofAreasToo";
            this.cbRoofAreasToo.Values.ExtraText = resources.GetString("cbRoofAreasToo.Values.ExtraText");
            this.cbRoofAreasToo.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("cbRoofAreasToo.Values.ImageTransparentColor")));
            this.cbRoofAreasToo.Values.Text = resources.GetString("cbRoofAreasToo.Values.Text");
            // 
            // dnAddOpening
            // 
            resources.ApplyResources(this.dnAddOpening, "dnAddOpening");
            // 
            // dnAddOpening.Bar
            // 
            this.dnAddOpening.Bar.BarMapImage = ((ComponentFactory.Krypton.Navigator.MapKryptonPageImage)(resources.GetObject("dnAddOpening.Bar.BarMapImage")));
            this.dnAddOpening.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.dnAddOpening.Bar.ItemSizing = ComponentFactory.Krypton.Navigator.BarItemSizing.SameWidthAndHeight;
            // 
            // dnAddOpening.Button
            // 
            this.dnAddOpening.Button.ButtonDisplayLogic = ComponentFactory.Krypton.Navigator.ButtonDisplayLogic.None;
            this.dnAddOpening.Button.CloseButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Hide;
            this.dnAddOpening.Button.CloseButtonShortcut = ((System.Windows.Forms.Keys)(resources.GetObject("dnAddOpening.Button.CloseButtonShortcut")));
            this.dnAddOpening.Button.ContextButtonShortcut = ((System.Windows.Forms.Keys)(resources.GetObject("dnAddOpening.Button.ContextButtonShortcut")));
            this.dnAddOpening.Button.NextButtonShortcut = ((System.Windows.Forms.Keys)(resources.GetObject("dnAddOpening.Button.NextButtonShortcut")));
            this.dnAddOpening.Button.PreviousButtonShortcut = ((System.Windows.Forms.Keys)(resources.GetObject("dnAddOpening.Button.PreviousButtonShortcut")));
            this.dnAddOpening.Header.HeaderVisiblePrimary = false;
            this.dnAddOpening.Header.HeaderVisibleSecondary = false;
            this.dnAddOpening.Name = "dnAddOpening";
            this.dnAddOpening.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.Group;
            this.dnAddOpening.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageWithValues,
            this.pageWithPercent});
            this.dnAddOpening.SelectedIndex = 0;
            this.dnAddOpening.SelectedPageChanged += new System.EventHandler(this.dnAddOpening_SelectedPageChanged);
            // 
            // pageWithValues
            // 
            resources.ApplyResources(this.pageWithValues, "pageWithValues");
            this.pageWithValues.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageWithValues.Controls.Add(this.lWallDistance);
            this.pageWithValues.Controls.Add(this.nudInnerDistance);
            this.pageWithValues.Controls.Add(this.nudCount);
            this.pageWithValues.Controls.Add(this.lWidth);
            this.pageWithValues.Controls.Add(this.nudWallDistance);
            this.pageWithValues.Controls.Add(this.nudHeight);
            this.pageWithValues.Controls.Add(this.lHeight);
            this.pageWithValues.Controls.Add(this.lParapetHeight);
            this.pageWithValues.Controls.Add(this.nudWidth);
            this.pageWithValues.Controls.Add(this.lCount);
            this.pageWithValues.Controls.Add(this.nudParapetHeight);
            this.pageWithValues.Controls.Add(this.lInnerDistance);
            this.pageWithValues.Flags = 65534;
            this.pageWithValues.LastVisibleSet = true;
            this.pageWithValues.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageWithValues.Name = "pageWithValues";
            this.pageWithValues.UniqueName = "BFD617377273439F8B96E08A7C97BACC";
            // 
            // lWallDistance
            // 
            resources.ApplyResources(this.lWallDistance, "lWallDistance");
            this.lWallDistance.Name = "lWallDistance";
            this.lWallDistance.Values.ExtraText = resources.GetString("lWallDistance.Values.ExtraText");
            this.lWallDistance.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lWallDistance.Values.ImageTransparentColor")));
            this.lWallDistance.Values.Text = resources.GetString("lWallDistance.Values.Text");
            // 
            // nudInnerDistance
            // 
            resources.ApplyResources(this.nudInnerDistance, "nudInnerDistance");
            this.nudInnerDistance.DecimalPlaces = 2;
            this.nudInnerDistance.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            this.nudInnerDistance.Name = "nudInnerDistance";
            this.nudInnerDistance.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudInnerDistance.ValueChanged += new System.EventHandler(this.nud_ValueChanged);
            // 
            // nudCount
            // 
            resources.ApplyResources(this.nudCount, "nudCount");
            this.nudCount.Name = "nudCount";
            this.nudCount.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudCount.ValueChanged += new System.EventHandler(this.nudCount_ValueChanged);
            // 
            // lWidth
            // 
            resources.ApplyResources(this.lWidth, "lWidth");
            this.lWidth.Name = "lWidth";
            this.lWidth.Values.ExtraText = resources.GetString("lWidth.Values.ExtraText");
            this.lWidth.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lWidth.Values.ImageTransparentColor")));
            this.lWidth.Values.Text = resources.GetString("lWidth.Values.Text");
            // 
            // nudWallDistance
            // 
            resources.ApplyResources(this.nudWallDistance, "nudWallDistance");
            this.nudWallDistance.DecimalPlaces = 2;
            this.nudWallDistance.Increment = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            this.nudWallDistance.Name = "nudWallDistance";
            this.nudWallDistance.Value = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudWallDistance.ValueChanged += new System.EventHandler(this.nud_ValueChanged);
            // 
            // nudHeight
            // 
            resources.ApplyResources(this.nudHeight, "nudHeight");
            this.nudHeight.DecimalPlaces = 2;
            this.nudHeight.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.nudHeight.Name = "nudHeight";
            this.nudHeight.Value = new decimal(new int[] {
            15,
            0,
            0,
            65536});
            this.nudHeight.ValueChanged += new System.EventHandler(this.nud_ValueChanged);
            // 
            // lHeight
            // 
            resources.ApplyResources(this.lHeight, "lHeight");
            this.lHeight.Name = "lHeight";
            this.lHeight.Values.ExtraText = resources.GetString("lHeight.Values.ExtraText");
            this.lHeight.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lHeight.Values.ImageTransparentColor")));
            this.lHeight.Values.Text = resources.GetString("lHeight.Values.Text");
            // 
            // lParapetHeight
            // 
            resources.ApplyResources(this.lParapetHeight, "lParapetHeight");
            this.lParapetHeight.Name = "lParapetHeight";
            this.lParapetHeight.Values.ExtraText = resources.GetString("lParapetHeight.Values.ExtraText");
            this.lParapetHeight.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lParapetHeight.Values.ImageTransparentColor")));
            this.lParapetHeight.Values.Text = resources.GetString("lParapetHeight.Values.Text");
            // 
            // nudWidth
            // 
            resources.ApplyResources(this.nudWidth, "nudWidth");
            this.nudWidth.DecimalPlaces = 2;
            this.nudWidth.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.nudWidth.Name = "nudWidth";
            this.nudWidth.Value = new decimal(new int[] {
            12,
            0,
            0,
            65536});
            this.nudWidth.ValueChanged += new System.EventHandler(this.nud_ValueChanged);
            // 
            // lCount
            // 
            resources.ApplyResources(this.lCount, "lCount");
            this.lCount.Name = "lCount";
            this.lCount.Values.ExtraText = resources.GetString("lCount.Values.ExtraText");
            this.lCount.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lCount.Values.ImageTransparentColor")));
            this.lCount.Values.Text = resources.GetString("lCount.Values.Text");
            // 
            // nudParapetHeight
            // 
            resources.ApplyResources(this.nudParapetHeight, "nudParapetHeight");
            this.nudParapetHeight.DecimalPlaces = 2;
            this.nudParapetHeight.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.nudParapetHeight.Name = "nudParapetHeight";
            this.nudParapetHeight.Value = new decimal(new int[] {
            9,
            0,
            0,
            65536});
            this.nudParapetHeight.ValueChanged += new System.EventHandler(this.nud_ValueChanged);
            // 
            // lInnerDistance
            // 
            resources.ApplyResources(this.lInnerDistance, "lInnerDistance");
            this.lInnerDistance.Name = "lInnerDistance";
            this.lInnerDistance.Values.ExtraText = resources.GetString("lInnerDistance.Values.ExtraText");
            this.lInnerDistance.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lInnerDistance.Values.ImageTransparentColor")));
            this.lInnerDistance.Values.Text = resources.GetString("lInnerDistance.Values.Text");
            // 
            // pageWithPercent
            // 
            resources.ApplyResources(this.pageWithPercent, "pageWithPercent");
            this.pageWithPercent.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageWithPercent.Controls.Add(this.gbInfo);
            this.pageWithPercent.Controls.Add(this.lPercentage);
            this.pageWithPercent.Controls.Add(this.nudPercentage);
            this.pageWithPercent.Flags = 65534;
            this.pageWithPercent.LastVisibleSet = true;
            this.pageWithPercent.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageWithPercent.Name = "pageWithPercent";
            this.pageWithPercent.UniqueName = "955653771DE6479F7C8D7A4CB60A65D1";
            // 
            // lPercentage
            // 
            resources.ApplyResources(this.lPercentage, "lPercentage");
            this.lPercentage.Name = "lPercentage";
            this.lPercentage.Values.ExtraText = resources.GetString("lPercentage.Values.ExtraText");
            this.lPercentage.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lPercentage.Values.ImageTransparentColor")));
            this.lPercentage.Values.Text = resources.GetString("lPercentage.Values.Text");
            // 
            // nudPercentage
            // 
            resources.ApplyResources(this.nudPercentage, "nudPercentage");
            this.nudPercentage.DecimalPlaces = 2;
            this.nudPercentage.Increment = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.nudPercentage.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudPercentage.Name = "nudPercentage";
            this.nudPercentage.Value = new decimal(new int[] {
            20,
            0,
            0,
            0});
            this.nudPercentage.ValueChanged += new System.EventHandler(this.nudPercentage_ValueChanged);
            // 
            // lOpeningDoesntFit
            // 
            resources.ApplyResources(this.lOpeningDoesntFit, "lOpeningDoesntFit");
            this.lOpeningDoesntFit.Name = "lOpeningDoesntFit";
            this.lOpeningDoesntFit.StateCommon.ShortText.Color1 = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.lOpeningDoesntFit.Values.ExtraText = resources.GetString("lOpeningDoesntFit.Values.ExtraText");
            this.lOpeningDoesntFit.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lOpeningDoesntFit.Values.ImageTransparentColor")));
            this.lOpeningDoesntFit.Values.Text = resources.GetString("lOpeningDoesntFit.Values.Text");
            // 
            // lEditDialogCaption
            // 
            resources.ApplyResources(this.lEditDialogCaption, "lEditDialogCaption");
            this.lEditDialogCaption.Name = "lEditDialogCaption";
            // 
            // cbUseSettingForAll
            // 
            resources.ApplyResources(this.cbUseSettingForAll, "cbUseSettingForAll");
            this.cbUseSettingForAll.Name = "cbUseSettingForAll";
            this.cbUseSettingForAll.Values.ExtraText = resources.GetString("cbUseSettingForAll.Values.ExtraText");
            this.cbUseSettingForAll.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("cbUseSettingForAll.Values.ImageTransparentColor")));
            this.cbUseSettingForAll.Values.Text = resources.GetString("cbUseSettingForAll.Values.Text");
            // 
            // pbPreview
            // 
            resources.ApplyResources(this.pbPreview, "pbPreview");
            this.pbPreview.Name = "pbPreview";
            this.pbPreview.TabStop = false;
            this.pbPreview.SizeChanged += new System.EventHandler(this.pbPreview_SizeChanged);
            // 
            // tbName
            // 
            resources.ApplyResources(this.tbName, "tbName");
            this.tbName.Name = "tbName";
            // 
            // lName
            // 
            resources.ApplyResources(this.lName, "lName");
            this.lName.Name = "lName";
            this.lName.Values.ExtraText = resources.GetString("lName.Values.ExtraText");
            this.lName.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lName.Values.ImageTransparentColor")));
            this.lName.Values.Text = resources.GetString("lName.Values.Text");
            // 
            // tbEnergyValue
            // 
            resources.ApplyResources(this.tbEnergyValue, "tbEnergyValue");
            this.tbEnergyValue.Name = "tbEnergyValue";
            this.tbEnergyValue.ReadOnly = true;
            this.tbEnergyValue.TabStop = false;
            // 
            // lEnergyValue
            // 
            resources.ApplyResources(this.lEnergyValue, "lEnergyValue");
            this.lEnergyValue.Name = "lEnergyValue";
            this.lEnergyValue.Values.ExtraText = resources.GetString("lEnergyValue.Values.ExtraText");
            this.lEnergyValue.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lEnergyValue.Values.ImageTransparentColor")));
            this.lEnergyValue.Values.Text = resources.GetString("lEnergyValue.Values.Text");
            // 
            // btCancel
            // 
            resources.ApplyResources(this.btCancel, "btCancel");
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Name = "btCancel";
            this.btCancel.Values.ExtraText = resources.GetString("btCancel.Values.ExtraText");
            this.btCancel.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("btCancel.Values.ImageTransparentColor")));
            this.btCancel.Values.Text = resources.GetString("btCancel.Values.Text");
            // 
            // btOk
            // 
            resources.ApplyResources(this.btOk, "btOk");
            this.btOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btOk.Name = "btOk";
            this.btOk.Values.ExtraText = resources.GetString("btOk.Values.ExtraText");
            this.btOk.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("btOk.Values.ImageTransparentColor")));
            this.btOk.Values.Text = resources.GetString("btOk.Values.Text");
            // 
            // AddOpeningDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.kryptonPanel);
            this.MaximizeBox = false;
            this.Name = "AddOpeningDlg";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.gbInfo.Panel.ResumeLayout(false);
            this.gbInfo.Panel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gbInfo)).EndInit();
            this.gbInfo.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            this.kryptonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dnAddOpening)).EndInit();
            this.dnAddOpening.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageWithValues)).EndInit();
            this.pageWithValues.ResumeLayout(false);
            this.pageWithValues.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageWithPercent)).EndInit();
            this.pageWithPercent.ResumeLayout(false);
            this.pageWithPercent.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPreview)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
