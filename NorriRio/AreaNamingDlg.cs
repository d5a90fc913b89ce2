/*
 * A dialog that lets the user build an area-naming pattern by dragging item buttons between an
 * available panel and a naming panel. The order of buttons in flowNaming is the pattern.
 * GetNameTag encodes that order as a string with one AreaSplit digit per button, and UpdatePreview
 * turns the string into a sample name joined by the divider. ApplySettings fills the controls from
 * _globals.AppSettings, or from their defaults on reset, and rebuilds both panels. btOK_Click
 * writes the tag and the other field values back into those settings.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    public class AreaNamingDlg : KryptonForm
    {
        private System.ComponentModel.IContainer components;
        private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btCancel;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btOK;
        private FlowLayoutPanel flowNaming;
        private FlowLayoutPanel flowAvailable;
        private Button btFloor;
        private Button btZone;
        private Button btRoom;
        private Button btNeighbour;
        private Button btSet;
        private Button btType;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lExample;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lSelectedItems;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lAvailableItems;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lDivider;
        private ComponentFactory.Krypton.Toolkit.KryptonComboBox cbDivider;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lExampleString;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lRoof;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lSlab;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lIW;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lOW;
        private Button btNeighbourZone;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox tbRoof;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox tbSlab;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox tbIW;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox tbOW;
        private Button btNeighbourFloor;
        private ComponentFactory.Krypton.Toolkit.KryptonCheckBox cbNeighbourAlsoOnOuter;
        /// <summary>
        /// Settings holder shared with the rest of the program; read by ApplySettings and written
        /// only by btOK_Click.
        /// </summary>
        private Globals _globals;
        private KryptonLabel lHint;
        private Button btOrientation;
        private Button btEnergy;
        private KryptonButton btReset;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Both flow panels share flow_DragEnter/flow_DragDrop, and every item button shares the
        /// three itemButton handlers. btOK and btCancel carry DialogResult values, so the form
        /// closes after btOK_Click returns.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(AreaNamingDlg));
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.btReset = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.lHint = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbNeighbourAlsoOnOuter = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.tbRoof = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.tbSlab = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.tbIW = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.tbOW = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lRoof = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lSlab = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lIW = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lOW = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lExampleString = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lDivider = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbDivider = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.lExample = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lSelectedItems = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lAvailableItems = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.flowAvailable = new System.Windows.Forms.FlowLayoutPanel();
            this.btType = new System.Windows.Forms.Button();
            this.btSet = new System.Windows.Forms.Button();
            this.btFloor = new System.Windows.Forms.Button();
            this.btNeighbourFloor = new System.Windows.Forms.Button();
            this.btZone = new System.Windows.Forms.Button();
            this.btNeighbourZone = new System.Windows.Forms.Button();
            this.btRoom = new System.Windows.Forms.Button();
            this.btNeighbour = new System.Windows.Forms.Button();
            this.btOrientation = new System.Windows.Forms.Button();
            this.btEnergy = new System.Windows.Forms.Button();
            this.flowNaming = new System.Windows.Forms.FlowLayoutPanel();
            this.btCancel = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbDivider)).BeginInit();
            this.flowAvailable.SuspendLayout();
            this.SuspendLayout();
            // 
            // kryptonPanel
            // 
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Controls.Add(this.btReset);
            this.kryptonPanel.Controls.Add(this.lHint);
            this.kryptonPanel.Controls.Add(this.cbNeighbourAlsoOnOuter);
            this.kryptonPanel.Controls.Add(this.tbRoof);
            this.kryptonPanel.Controls.Add(this.tbSlab);
            this.kryptonPanel.Controls.Add(this.tbIW);
            this.kryptonPanel.Controls.Add(this.tbOW);
            this.kryptonPanel.Controls.Add(this.lRoof);
            this.kryptonPanel.Controls.Add(this.lSlab);
            this.kryptonPanel.Controls.Add(this.lIW);
            this.kryptonPanel.Controls.Add(this.lOW);
            this.kryptonPanel.Controls.Add(this.lExampleString);
            this.kryptonPanel.Controls.Add(this.lDivider);
            this.kryptonPanel.Controls.Add(this.cbDivider);
            this.kryptonPanel.Controls.Add(this.lExample);
            this.kryptonPanel.Controls.Add(this.lSelectedItems);
            this.kryptonPanel.Controls.Add(this.lAvailableItems);
            this.kryptonPanel.Controls.Add(this.flowAvailable);
            this.kryptonPanel.Controls.Add(this.flowNaming);
            this.kryptonPanel.Controls.Add(this.btCancel);
            this.kryptonPanel.Controls.Add(this.btOK);
            this.kryptonPanel.Cursor = System.Windows.Forms.Cursors.Default;
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // btReset
            // 
            resources.ApplyResources(this.btReset, "btReset");
            this.btReset.Name = "btReset";
            this.btReset.Values.ExtraText = resources.GetString("btReset.Values.ExtraText");
            this.btReset.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("btReset.Values.ImageTransparentColor")));
            this.btReset.Values.Text = resources.GetString("btReset.Values.Text");
            this.btReset.Click += new System.EventHandler(this.btReset_Click);
            // 
            // lHint
            // 
            resources.ApplyResources(this.lHint, "lHint");
            this.lHint.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ControlRibbonText;
            this.lHint.Name = "lHint";
            this.lHint.StateCommon.LongText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.lHint.StateCommon.ShortText.MultiLine = ComponentFactory.Krypton.Toolkit.InheritBool.True;
            this.lHint.Values.ExtraText = resources.GetString("lHint.Values.ExtraText");
            this.lHint.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lHint.Values.ImageTransparentColor")));
            this.lHint.Values.Text = resources.GetString("lHint.Values.Text");
            // 
            // cbNeighbourAlsoOnOuter
            // 
            resources.ApplyResources(this.cbNeighbourAlsoOnOuter, "cbNeighbourAlsoOnOuter");
            this.cbNeighbourAlsoOnOuter.Name = "cbNeighbourAlsoOnOuter";
            this.cbNeighbourAlsoOnOuter.Values.ExtraText = resources.GetString("cbNeighbourAlsoOnOuter.Values.ExtraText");
            this.cbNeighbourAlsoOnOuter.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("cbNeighbourAlsoOnOuter.Values.ImageTransparentColor")));
            this.cbNeighbourAlsoOnOuter.Values.Text = resources.GetString("cbNeighbourAlsoOnOuter.Values.Text");
            // 
            // tbRoof
            // 
            resources.ApplyResources(this.tbRoof, "tbRoof");
            this.tbRoof.Name = "tbRoof";
            // 
            // tbSlab
            // 
            resources.ApplyResources(this.tbSlab, "tbSlab");
            this.tbSlab.Name = "tbSlab";
            // 
            // tbIW
            // 
            resources.ApplyResources(this.tbIW, "tbIW");
            this.tbIW.Name = "tbIW";
            this.tbIW.TextChanged += new System.EventHandler(this.tbIW_TextChanged);
            // 
            // tbOW
            // 
            resources.ApplyResources(this.tbOW, "tbOW");
            this.tbOW.Name = "tbOW";
            // 
            // lRoof
            // 
            resources.ApplyResources(this.lRoof, "lRoof");
            this.lRoof.Name = "lRoof";
            this.lRoof.Values.ExtraText = resources.GetString("lRoof.Values.ExtraText");
            this.lRoof.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lRoof.Values.ImageTransparentColor")));
            this.lRoof.Values.Text = resources.GetString("lRoof.Values.Text");
            // 
            // lSlab
            // 
            resources.ApplyResources(this.lSlab, "lSlab");
            this.lSlab.Name = "lSlab";
            this.lSlab.Values.ExtraText = resources.GetString("lSlab.Values.ExtraText");
            this.lSlab.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lSlab.Values.ImageTransparentColor")));
            this.lSlab.Values.Text = resources.GetString("lSlab.Values.Text");
            // 
            // lIW
            // 
            resources.ApplyResources(this.lIW, "lIW");
            this.lIW.Name = "lIW";
            this.lIW.Values.ExtraText = resources.GetString("lIW.Values.ExtraText");
            this.lIW.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lIW.Values.ImageTransparentColor")));
            this.lIW.Values.Text = resources.GetString("lIW.Values.Text");
            // 
            // lOW
            // 
            resources.ApplyResources(this.lOW, "lOW");
            this.lOW.Name = "lOW";
            this.lOW.Values.ExtraText = resources.GetString("lOW.Values.ExtraText");
            this.lOW.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lOW.Values.ImageTransparentColor")));
            this.lOW.Values.Text = resources.GetString("lOW.Values.Text");
            // 
            // lExampleString
            // 
            resources.ApplyResources(this.lExampleString, "lExampleString");
            this.lExampleString.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.ControlRibbonText;
            this.lExampleString.Name = "lExampleString";
            this.lExampleString.Values.ExtraText = resources.GetString("lExampleString.Values.ExtraText");
            this.lExampleString.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lExampleString.Values.ImageTransparentColor")));
            this.lExampleString.Values.Text = resources.GetString("lExampleString.Values.Text");
            // 
            // lDivider
            // 
            resources.ApplyResources(this.lDivider, "lDivider");
            this.lDivider.Name = "lDivider";
            this.lDivider.Values.ExtraText = resources.GetString("lDivider.Values.ExtraText");
            this.lDivider.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lDivider.Values.ImageTransparentColor")));
            this.lDivider.Values.Text = resources.GetString("lDivider.Values.Text");
            // 
            // cbDivider
            // 
            resources.ApplyResources(this.cbDivider, "cbDivider");
            this.cbDivider.DropDownWidth = 89;
            this.cbDivider.Items.AddRange(new object[] {
            resources.GetString("cbDivider.Items"),
            resources.GetString("cbDivider.Items1"),
            resources.GetString("cbDivider.Items2"),
            resources.GetString("cbDivider.Items3")});
            this.cbDivider.Name = "cbDivider";
            this.cbDivider.TextChanged += new System.EventHandler(this.cbDivider_TextChanged);
            // 
            // lExample
            // 
            resources.ApplyResources(this.lExample, "lExample");
            this.lExample.Name = "lExample";
            this.lExample.Values.ExtraText = resources.GetString("lExample.Values.ExtraText");
            this.lExample.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lExample.Values.ImageTransparentColor")));
            this.lExample.Values.Text = resources.GetString("lExample.Values.Text");
            // 
            // lSelectedItems
            // 
            resources.ApplyResources(this.lSelectedItems, "lSelectedItems");
            this.lSelectedItems.Name = "lSelectedItems";
            this.lSelectedItems.Values.ExtraText = resources.GetString("lSelectedItems.Values.ExtraText");
            this.lSelectedItems.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lSelectedItems.Values.ImageTransparentColor")));
            this.lSelectedItems.Values.Text = resources.GetString("lSelectedItems.Values.Text");
            // 
            // lAvailableItems
            // 
            resources.ApplyResources(this.lAvailableItems, "lAvailableItems");
            this.lAvailableItems.Name = "lAvailableItems";
            this.lAvailableItems.Values.ExtraText = resources.GetString("lAvailableItems.Values.ExtraText");
            this.lAvailableItems.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("lAvailableItems.Values.ImageTransparentColor")));
            this.lAvailableItems.Values.Text = resources.GetString("lAvailableItems.Values.Text");
            // 
            // flowAvailable
            // 
            resources.ApplyResources(this.flowAvailable, "flowAvailable");
            this.flowAvailable.AllowDrop = true;
            this.flowAvailable.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(136)))), ((int)(((byte)(193)))), ((int)(((byte)(63)))));
            this.flowAvailable.Controls.Add(this.btType);
            this.flowAvailable.Controls.Add(this.btSet);
            this.flowAvailable.Controls.Add(this.btFloor);
            this.flowAvailable.Controls.Add(this.btNeighbourFloor);
            this.flowAvailable.Controls.Add(this.btZone);
            this.flowAvailable.Controls.Add(this.btNeighbourZone);
            this.flowAvailable.Controls.Add(this.btRoom);
            this.flowAvailable.Controls.Add(this.btNeighbour);
            this.flowAvailable.Controls.Add(this.btOrientation);
            this.flowAvailable.Controls.Add(this.btEnergy);
            this.flowAvailable.Name = "flowAvailable";
            this.flowAvailable.DragDrop += new System.Windows.Forms.DragEventHandler(this.flow_DragDrop);
            this.flowAvailable.DragEnter += new System.Windows.Forms.DragEventHandler(this.flow_DragEnter);
            // 
            // btType
            // 
            resources.ApplyResources(this.btType, "btType");
            this.btType.AllowDrop = true;
            this.btType.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btType.Name = "btType";
            this.btType.UseVisualStyleBackColor = true;
            this.btType.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btType.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btType.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btSet
            // 
            resources.ApplyResources(this.btSet, "btSet");
            this.btSet.AllowDrop = true;
            this.btSet.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btSet.Name = "btSet";
            this.btSet.UseVisualStyleBackColor = true;
            this.btSet.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btSet.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btSet.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btFloor
            // 
            resources.ApplyResources(this.btFloor, "btFloor");
            this.btFloor.AllowDrop = true;
            this.btFloor.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btFloor.Name = "btFloor";
            this.btFloor.UseVisualStyleBackColor = true;
            this.btFloor.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btFloor.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btFloor.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btNeighbourFloor
            // 
            resources.ApplyResources(this.btNeighbourFloor, "btNeighbourFloor");
            this.btNeighbourFloor.AllowDrop = true;
            this.btNeighbourFloor.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btNeighbourFloor.Name = "btNeighbourFloor";
            this.btNeighbourFloor.UseVisualStyleBackColor = true;
            this.btNeighbourFloor.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btNeighbourFloor.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btNeighbourFloor.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btZone
            // 
            resources.ApplyResources(this.btZone, "btZone");
            this.btZone.AllowDrop = true;
            this.btZone.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btZone.Name = "btZone";
            this.btZone.UseVisualStyleBackColor = true;
            this.btZone.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btZone.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btZone.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btNeighbourZone
            // 
            resources.ApplyResources(this.btNeighbourZone, "btNeighbourZone");
            this.btNeighbourZone.AllowDrop = true;
            this.btNeighbourZone.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btNeighbourZone.Name = "btNeighbourZone";
            this.btNeighbourZone.UseVisualStyleBackColor = true;
            this.btNeighbourZone.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btNeighbourZone.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btNeighbourZone.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btRoom
            // 
            resources.ApplyResources(this.btRoom, "btRoom");
            this.btRoom.AllowDrop = true;
            this.btRoom.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btRoom.Name = "btRoom";
            this.btRoom.UseVisualStyleBackColor = true;
            this.btRoom.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btRoom.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btRoom.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btNeighbour
            // 
            resources.ApplyResources(this.btNeighbour, "btNeighbour");
            this.btNeighbour.AllowDrop = true;
            this.btNeighbour.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btNeighbour.Name = "btNeighbour";
            this.btNeighbour.UseVisualStyleBackColor = true;
            this.btNeighbour.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btNeighbour.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btNeighbour.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btOrientation
            // 
            resources.ApplyResources(this.btOrientation, "btOrientation");
            this.btOrientation.AllowDrop = true;
            this.btOrientation.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btOrientation.Name = "btOrientation";
            this.btOrientation.UseVisualStyleBackColor = true;
            this.btOrientation.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btOrientation.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btOrientation.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // btEnergy
            // 
            resources.ApplyResources(this.btEnergy, "btEnergy");
            this.btEnergy.AllowDrop = true;
            this.btEnergy.Cursor = System.Windows.Forms.Cursors.SizeAll;
            this.btEnergy.Name = "btEnergy";
            this.btEnergy.UseVisualStyleBackColor = true;
            this.btEnergy.DragDrop += new System.Windows.Forms.DragEventHandler(this.itemButton_DragDrop);
            this.btEnergy.DragEnter += new System.Windows.Forms.DragEventHandler(this.itemButton_DragEnter);
            this.btEnergy.MouseDown += new System.Windows.Forms.MouseEventHandler(this.itemButton_MouseDown);
            // 
            // flowNaming
            // 
            resources.ApplyResources(this.flowNaming, "flowNaming");
            this.flowNaming.AllowDrop = true;
            this.flowNaming.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(136)))), ((int)(((byte)(193)))), ((int)(((byte)(63)))));
            this.flowNaming.Name = "flowNaming";
            this.flowNaming.DragDrop += new System.Windows.Forms.DragEventHandler(this.flow_DragDrop);
            this.flowNaming.DragEnter += new System.Windows.Forms.DragEventHandler(this.flow_DragEnter);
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
            // btOK
            // 
            resources.ApplyResources(this.btOK, "btOK");
            this.btOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btOK.Name = "btOK";
            this.btOK.Values.ExtraText = resources.GetString("btOK.Values.ExtraText");
            this.btOK.Values.ImageTransparentColor = ((System.Drawing.Color)(resources.GetObject("btOK.Values.ImageTransparentColor")));
            this.btOK.Values.Text = resources.GetString("btOK.Values.Text");
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // AreaNamingDlg
            // 
            this.AcceptButton = this.btOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btCancel;
            this.ControlBox = false;
            this.Controls.Add(this.kryptonPanel);
            this.Name = "AreaNamingDlg";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            this.kryptonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbDivider)).EndInit();
            this.flowAvailable.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        /// <summary>
        /// InitializeComponent must run first, because ApplySettings reads and moves the controls
        /// it creates.
        /// </summary>
        public AreaNamingDlg(Globals glob)
        {
            InitializeComponent();
            _globals = glob;
            ApplySettings(false);
        }

        /// <summary>
        /// With reset true each value comes from the setting's DefaultValue; otherwise it comes
        /// from the current setting. The resulting values land only in the controls and are not
        /// stored until OK.
        /// </summary>
        private void ApplySettings(bool reset)
        {
            cbDivider.Text = reset ? _globals.AppSettings.PropertyValues["App_AreaNameDivider"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameDivider;
            tbIW.Text = reset ? _globals.AppSettings.PropertyValues["App_AreaNameIW"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameIW;
            tbOW.Text = reset ? _globals.AppSettings.PropertyValues["App_AreaNameOW"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameOW;
            tbRoof.Text = reset ? _globals.AppSettings.PropertyValues["App_AreaNameRoof"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameRoof;
            tbSlab.Text = reset ? _globals.AppSettings.PropertyValues["App_AreaNameSlab"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameSlab;
            string sNeighbourOnOuter = reset ? _globals.AppSettings.PropertyValues["App_AreaNameShowNeighbourOnOuter"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameShowNeighbourOnOuter.ToString();
            // Ordinal string comparison: only the exact text "True" checks the box, which is what
            // bool.ToString produces.
            cbNeighbourAlsoOnOuter.Checked = (sNeighbourOnOuter == bool.TrueString);
            string tag = reset ? _globals.AppSettings.PropertyValues["App_AreaNameTag"].Property.DefaultValue.ToString() : _globals.AppSettings.App_AreaNameTag;
            // A control has one parent, so adding every button here pulls any button out of
            // flowNaming. The naming panel is therefore empty before the tag is replayed.
            flowAvailable.Controls.Add(btFloor);
            flowAvailable.Controls.Add(btNeighbour);
            flowAvailable.Controls.Add(btRoom);
            flowAvailable.Controls.Add(btSet);
            flowAvailable.Controls.Add(btType);
            flowAvailable.Controls.Add(btZone);
            flowAvailable.Controls.Add(btNeighbourZone);
            flowAvailable.Controls.Add(btNeighbourFloor);
            flowAvailable.Controls.Add(btOrientation);
            flowAvailable.Controls.Add(btEnergy);

            // Each character is parsed as a single digit and moves the matching button into
            // flowNaming in tag order. A non-digit makes int.Parse throw, and a digit with no case
            // is skipped. A repeated digit cannot duplicate a button, since it can only sit in one
            // panel.
            foreach (char c in tag)
            {
                switch (int.Parse(c.ToString()))
                {
                    case (int)AreaSplit.Level: flowNaming.Controls.Add(btFloor); break;
                    case (int)AreaSplit.Neighbour: flowNaming.Controls.Add(btNeighbour); break;
                    case (int)AreaSplit.Room: flowNaming.Controls.Add(btRoom); break;
                    case (int)AreaSplit.Set: flowNaming.Controls.Add(btSet); break;
                    case (int)AreaSplit.ConstructionType: flowNaming.Controls.Add(btType); break;
                    case (int)AreaSplit.Zone: flowNaming.Controls.Add(btZone); break;
                    case (int)AreaSplit.NeighbourZone: flowNaming.Controls.Add(btNeighbourZone); break;
                    case (int)AreaSplit.NeighbourLevel: flowNaming.Controls.Add(btNeighbourFloor); break;
                    case (int)AreaSplit.OrientationShort: flowNaming.Controls.Add(btOrientation); break;
                    case (int)AreaSplit.EnergyLine: flowNaming.Controls.Add(btEnergy); break;
                }
            }
            UpdatePreview();
        }

        private void itemButton_MouseDown(object sender, MouseEventArgs e)
        {
            // Starts a move drag whose data is the pressed Button itself; the drop handlers read
            // it back with GetData(typeof(Button)).
            DoDragDrop(sender, DragDropEffects.Move);
        }

        private void flow_DragEnter(object sender, DragEventArgs e)
        {
            // Every drag entering a panel is accepted as a move, without inspecting the data.
            e.Effect = DragDropEffects.Move;
        }

        private void flow_DragDrop(object sender, DragEventArgs e)
        {
            // A drop on empty panel space appends the button at the end of this panel, removing it
            // from whichever panel held it before.
            FlowLayoutPanel flow = (sender as FlowLayoutPanel);
            flow.Controls.Add(e.Data.GetData(typeof(Button)) as Button);

            UpdatePreview();
        }

        private void itemButton_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Move;
        }

        /// <summary>
        /// A drop onto a button inserts the dragged button at the target's position. Example:
        /// naming panel [Floor, Room, Set], and Set is dropped on Floor. The index of Floor is 0,
        /// Set is added, then it is moved to 0, giving [Set, Floor, Room]. A button from the other
        /// panel is first appended, then shifted the same way.
        /// </summary>
        private void itemButton_DragDrop(object sender, DragEventArgs e)
        {
            Button button = sender as Button;
            FlowLayoutPanel flow = button.Parent as FlowLayoutPanel;
            int index = flow.Controls.GetChildIndex(sender as Button);
            flow.Controls.Add(e.Data.GetData(typeof(Button)) as Button);
            flow.Controls.SetChildIndex(e.Data.GetData(typeof(Button)) as Button, index);

            UpdatePreview();
        }

        /// <summary>
        /// Walks flowNaming children in display order and maps each control Name to its AreaSplit
        /// number. Unknown names are ignored, and an empty panel yields "". Loading reads one
        /// character per entry, so this round trip relies on each used AreaSplit value being a
        /// single digit.
        /// </summary>
        private string GetNameTag()
        {
            string tag = "";

            foreach (Button b in flowNaming.Controls)
            {
                switch (b.Name)
                {
                    case "btFloor": tag += ((int)AreaSplit.Level).ToString(); break;
                    case "btNeighbour": tag += ((int)AreaSplit.Neighbour).ToString(); break;
                    case "btRoom": tag += ((int)AreaSplit.Room).ToString(); break;
                    case "btSet": tag += ((int)AreaSplit.Set).ToString(); break;
                    case "btType": tag += ((int)AreaSplit.ConstructionType).ToString(); break;
                    case "btZone": tag += ((int)AreaSplit.Zone).ToString(); break;
                    case "btNeighbourZone": tag += ((int)AreaSplit.NeighbourZone).ToString(); break;
                    case "btNeighbourFloor": tag += ((int)AreaSplit.NeighbourLevel).ToString(); break;
                    case "btEnergy": tag += ((int)AreaSplit.EnergyLine).ToString(); break;
                    case "btOrientation": tag += ((int)AreaSplit.OrientationShort).ToString(); break;
                }
            }
            return tag;
        }

        /// <summary>
        /// Builds a sample name from fixed example texts in tag order. Only the construction-type
        /// part uses live input (tbIW), which is why tbIW_TextChanged refreshes the preview.
        /// </summary>
        private void UpdatePreview()
        {
            string sName = "";
            string sTag = GetNameTag();

            for (int i = 0; i < sTag.Length; i++)
            {
                char c = sTag[i];

                switch (int.Parse(c.ToString()))
                {
                    case (int)AreaSplit.Level: sName += "01"; break;
                    case (int)AreaSplit.Room: sName += "Office"; break;
                    case (int)AreaSplit.Neighbour: sName += "Garage"; break;
                    case (int)AreaSplit.Zone: sName += "heated"; break;
                    case (int)AreaSplit.Set: sName += "STB 30"; break;
                    case (int)AreaSplit.ConstructionType: sName += tbIW.Text; break;
                    case (int)AreaSplit.NeighbourZone: sName += "unheated"; break;
                    case (int)AreaSplit.NeighbourLevel: sName += "02"; break;
                    case (int)AreaSplit.OrientationShort: sName += "WSW"; break;
                    case (int)AreaSplit.EnergyLine: sName += "AW 0.3/0.65"; break;
                }

                // The divider goes only between parts. Example: Floor, Room, Type with divider "_"
                // and IW text "IW" give "01_Office_IW", with no trailing divider.
                if (i < sTag.Length - 1)
                {
                    sName += cbDivider.Text;
                }
            }
            lExampleString.Text = sName;
        }

        private void btOK_Click(object sender, EventArgs e)
		{
			// An empty pattern is not saved: after the warning, btSet is placed in the naming
			// panel, so the stored tag holds that one entry.
			if (flowNaming.Controls.Count < 1)
			{
				KryptonMessageBox.Show(Properties.Resources.Msg_NoAreaNameTagSelected,
				Properties.Resources.Title_Hint, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				flowNaming.Controls.Add(btSet);
			}
			_globals.AppSettings.App_AreaNameTag = GetNameTag();
            _globals.AppSettings.App_AreaNameDivider = cbDivider.Text;
            _globals.AppSettings.App_AreaNameIW = tbIW.Text;
            _globals.AppSettings.App_AreaNameOW = tbOW.Text;
            _globals.AppSettings.App_AreaNameRoof = tbRoof.Text;
            _globals.AppSettings.App_AreaNameSlab = tbSlab.Text;
            _globals.AppSettings.App_AreaNameShowNeighbourOnOuter = cbNeighbourAlsoOnOuter.Checked;
        }

        private void tbIW_TextChanged(object sender, EventArgs e)
        {
            UpdatePreview();
        }

        private void cbDivider_TextChanged(object sender, EventArgs e)
        {
            UpdatePreview();
        }

        /// <summary>
        /// Restores the default values into the controls only; the settings keep their values until
        /// OK is pressed.
        /// </summary>
        private void btReset_Click(object sender, EventArgs e)
        {
            ApplySettings(true);
        }
    }
}
