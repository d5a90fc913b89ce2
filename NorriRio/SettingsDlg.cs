/*
 * Shows the application settings held in the shared Globals object in a three-page dialog, lets
 * the user edit them, and writes them back when OK is pressed. The constructor builds the controls
 * and then calls SetValues, which copies either the current settings or each setting's declared
 * default into the controls. Edits stay in the controls until btOK_Click copies every value back
 * into AppSettings and calls Save. Reset only refills the controls, and Cancel closes the form
 * without writing anything, so nothing is persisted unless OK follows.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    /// <summary>
    /// Modal settings form whose controls act as an editing buffer between AppSettings and the
    /// user.
    /// </summary>
    public class SettingsDlg : KryptonForm
    {
        /// <summary>
        /// Shared application state giving access to AppSettings and the NumberFormat used to parse
        /// stored numbers; assigned in the constructor before SetValues reads it.
        /// </summary>
        private Globals _globals;

        private IContainer components;
        private KryptonPanel kryptonPanel;
        private ComponentFactory.Krypton.Docking.KryptonDockableNavigator kryptonDockableNavigator1;
        private KryptonButton btCancel;
        private KryptonButton btOK;
        private KryptonPanel kryptonPanel1;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageGeneral;
        private ComponentFactory.Krypton.Navigator.KryptonPage page3D;
        private KryptonLabel lColorAreaInactive;
        /// <summary>
        /// Each of the five colour buttons stores its chosen colour in its own BackColor, which
        /// btOK_Click later reads back.
        /// </summary>
        private Button btColorAreaInactive;
        private ColorDialog dlgColor;
        private Button btColorAreaHighlight;
        private KryptonLabel lColorAreaHighlight;
        private Button btColorOpenInactive;
        private KryptonLabel lColorOpenInactive;
        private Button btColorOpenActive;
        private KryptonLabel lColorOpenActive;
        private Button btColorOpenHighlight;
        private KryptonLabel lColorOpenHighlight;
        private KryptonCheckBox cbAutoZoom;
        private KryptonLabel lLanguage;
        private KryptonComboBox cbLanguage;
        private KryptonTrackBar tbOpacityActive;
        private KryptonTrackBar tbOpacityInactive;
        private KryptonLabel lOpacityInactive;
        private KryptonLabel lOpacityActive;
        private KryptonCheckBox cbAllowMultipleInstances;
        private KryptonTextBox tbDefaultProjectPath;
        private KryptonLabel lDefaultProjectPath;
        private KryptonButton btChooseProjectPath;
        private ComponentFactory.Krypton.Navigator.KryptonPage pageData;
        private KryptonCheckBox cbFilterSetsByZones;
        private KryptonCheckBox cbShowDeletedElements;
        private KryptonLabel lMSquared;
        private KryptonNumericUpDown tbDeleteAreasSmallerThan;
        private KryptonLabel lDeleteAreasSmallerThan;
        private KryptonCheckBox cbAutoShowInARCHline;
        private KryptonCheckBox cbCheckForUpdatesAtStart;
        private KryptonCheckBox cbSlabToAirAsRoof;
        private KryptonCheckBox cbManageHorConn;
        private KryptonButton btNamingConvention;
        private KryptonCheckBox cbSplitMultiAreas;
        private KryptonCheckBox cbImportAllBuildings;
        private KryptonNumericUpDown nudAutoSaveStep;
        private KryptonLabel lAutoSaveSteps;
        private KryptonButton btReset;

        public SettingsDlg(Globals globals)
        {
            // InitializeComponent must run first, because SetValues writes into controls that do
            // not exist until it has run.
            InitializeComponent();
            _globals = globals;
            SetValues();
        }
        /// <summary>
        /// With reset false each control gets the current setting; with reset true it gets the
        /// DefaultValue recorded for that setting in PropertyValues, looked up by the setting's
        /// name as a string.
        /// </summary>
        private void SetValues(bool reset = false)
        {
            // load languages
            cbLanguage.Items.Clear();
            // Each language entry has the form "display|code": the display part is shown in the
            // combo box and the code part is what App_Language stores.
            foreach (string lang in _globals.AppSettings.App_AvailableLanguages)
            {
                // An entry without a '|' yields a single part, so parts[1] throws
                // IndexOutOfRangeException.
                string[] parts = lang.Split(new char[] { '|' });
                cbLanguage.Items.Add(parts[0]);
                if (parts[1].Equals(_globals.AppSettings.App_Language))
                {
                    // Only the entry whose code equals the current App_Language sets the text; if
                    // none matches, this loop leaves the text unset.
                    cbLanguage.Text = parts[0];
                }
            }
            // Defaults are converted with Color.FromName, so a colour default must be a colour
            // name; a name that is not a known colour gives a colour with all ARGB components
            // zero.
            btColorAreaInactive.BackColor = !reset ? 
                _globals.AppSettings.UI_ColorAreaInactive3D : 
                Color.FromName(_globals.AppSettings.PropertyValues["UI_ColorAreaInactive3D"].Property.DefaultValue.ToString());
            btColorAreaHighlight.BackColor = !reset ? 
                _globals.AppSettings.UI_ColorAreaHighlight3D : 
                Color.FromName(_globals.AppSettings.PropertyValues["UI_ColorAreaHighlight3D"].Property.DefaultValue.ToString());

            btColorOpenActive.BackColor = !reset ?
                _globals.AppSettings.UI_ColorOpenActive3D : 
                Color.FromName(_globals.AppSettings.PropertyValues["UI_ColorOpenActive3D"].Property.DefaultValue.ToString());
            btColorOpenHighlight.BackColor = !reset ?
                _globals.AppSettings.UI_ColorOpenHighlight3D : 
                Color.FromName(_globals.AppSettings.PropertyValues["UI_ColorOpenHighlight3D"].Property.DefaultValue.ToString());
            btColorOpenInactive.BackColor = !reset ?
                _globals.AppSettings.UI_ColorOpenInactive3D : 
                Color.FromName(_globals.AppSettings.PropertyValues["UI_ColorOpenInactive3D"].Property.DefaultValue.ToString());

            // Opacity is stored as a fraction and shown on a 0–100 track bar: 0.35 becomes 35.
            // NumberFormat makes a string default such as "0.5" parse the same way whatever the
            // user's culture is.
            tbOpacityActive.Value = 
                (int)Math.Round(Convert.ToDouble(!reset ? _globals.AppSettings.UI_OpacityActive3D : _globals.AppSettings.PropertyValues["UI_OpacityActive3D"].Property.DefaultValue, _globals.NumberFormat) * 100);
            tbOpacityInactive.Value = 
                (int)Math.Round(Convert.ToDouble(!reset ? _globals.AppSettings.UI_OpacityInactive3D : _globals.AppSettings.PropertyValues["UI_OpacityInactive3D"].Property.DefaultValue, _globals.NumberFormat) * 100);
            
            // Booleans are compared as text against bool.TrueString ("True"), so the typed
            // property and a default stored as a string take the same path.
            cbAutoZoom.Checked = (!reset ? _globals.AppSettings.AutoZoomRotate3D.ToString() : _globals.AppSettings.PropertyValues["AutoZoomRotate3D"].Property.DefaultValue.ToString()) == bool.TrueString;
            cbAutoShowInARCHline.Checked = (!reset ? _globals.AppSettings.AutoShowInARCHline.ToString() : _globals.AppSettings.PropertyValues["AutoShowInARCHline"].Property.DefaultValue.ToString()) == bool.TrueString;
            cbShowDeletedElements.Checked = (!reset ? _globals.AppSettings.ShowDeletedElementsInList.ToString() : _globals.AppSettings.PropertyValues["ShowDeletedElementsInList"].Property.DefaultValue.ToString()) == bool.TrueString;
            // The up-down control allows 0 to 10 with two decimal places, so a stored or default
            // value outside that range does not fit the control.
            tbDeleteAreasSmallerThan.Value = Convert.ToDecimal(!reset ? _globals.AppSettings.DeleteAreasSmallerThan : _globals.AppSettings.PropertyValues["DeleteAreasSmallerThan"].Property.DefaultValue, _globals.NumberFormat);
            cbImportAllBuildings.Checked = (!reset ? _globals.AppSettings.ALReader_ChooseBuildings.ToString() : _globals.AppSettings.PropertyValues["ALReader_ChooseBuildings"].Property.DefaultValue.ToString()) == bool.FalseString;
            cbSlabToAirAsRoof.Checked = (!reset ? _globals.AppSettings.ALReader_SlabtoAirAsRoof.ToString() : _globals.AppSettings.PropertyValues["ALReader_SlabtoAirAsRoof"].Property.DefaultValue.ToString()) == bool.TrueString;
            cbFilterSetsByZones.Checked = (!reset ? _globals.AppSettings.FilterSetsByZones.ToString() : _globals.AppSettings.PropertyValues["FilterSetsByZones"].Property.DefaultValue.ToString()) == bool.TrueString;
            cbSplitMultiAreas.Checked = (!reset ? _globals.AppSettings.ALReader_SplitMultiAreas.ToString() : _globals.AppSettings.PropertyValues["ALReader_SplitMultiAreas"].Property.DefaultValue.ToString()) == bool.TrueString;

            cbCheckForUpdatesAtStart.Checked = (!reset ? _globals.AppSettings.App_StartUpdateCheckOnStart.ToString() : _globals.AppSettings.PropertyValues["App_StartUpdateCheckOnStart"].Property.DefaultValue.ToString()) == bool.TrueString;
            cbAllowMultipleInstances.Checked = (!reset ? _globals.AppSettings.AllowMultipleInstances.ToString() : _globals.AppSettings.PropertyValues["AllowMultipleInstances"].Property.DefaultValue.ToString()) == bool.TrueString;
            // The text box is read-only, so this assignment and the folder browser are the only
            // ways its text changes.
            tbDefaultProjectPath.Text = !reset ? _globals.AppSettings.App_DefaultProjectSavePath : _globals.AppSettings.PropertyValues["App_DefaultProjectSavePath"].Property.DefaultValue.ToString();
            nudAutoSaveStep.Value = Convert.ToDecimal(!reset ? _globals.AppSettings.App_AutoSaveStep : _globals.AppSettings.PropertyValues["App_AutoSaveStep"].Property.DefaultValue, _globals.NumberFormat);
            
            // manage horizontal connections - deactivated at the moment
            cbManageHorConn.Visible = false;
        }

        /// <summary>
        /// One handler serves all five colour buttons. The dialog opens on the button's current
        /// colour, and the button keeps its colour if the user cancels.
        /// </summary>
        private void btColor_Click(object sender, EventArgs e)
        {
            dlgColor.Color = ((Button)sender).BackColor;
            if (dlgColor.ShowDialog() == DialogResult.OK)
            {
                ((Button)sender).BackColor = dlgColor.Color;
            }
        }

        /// <summary>
        /// Closing is handled by the button's DialogResult of Cancel, so pressing Cancel leaves
        /// AppSettings untouched.
        /// </summary>
        private void btCancel_Click(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// The button's DialogResult of OK closes the form after this handler has written every
        /// control back.
        /// </summary>
        private void btOK_Click(object sender, EventArgs e)
        {
            foreach (string lang in _globals.AppSettings.App_AvailableLanguages)
            {
                string[] parts = lang.Split(new char[] { '|' });
                // The shown display name is mapped back to its code. If several entries share a
                // display name the last match wins, and if none matches App_Language keeps its old
                // value.
                if (cbLanguage.Text.Equals(parts[0]))
                {
                    _globals.AppSettings.App_Language = parts[1];
                }
            }

            _globals.AppSettings.UI_ColorAreaHighlight3D = btColorAreaHighlight.BackColor;
            _globals.AppSettings.UI_ColorAreaInactive3D = btColorAreaInactive.BackColor;
            _globals.AppSettings.UI_ColorOpenActive3D = btColorOpenActive.BackColor;
            _globals.AppSettings.UI_ColorOpenHighlight3D = btColorOpenHighlight.BackColor;
            _globals.AppSettings.UI_ColorOpenInactive3D = btColorOpenInactive.BackColor;

            // The inverse of the scaling in SetValues: a track bar value of 35 becomes 0.35.
            _globals.AppSettings.UI_OpacityActive3D = (double)tbOpacityActive.Value / 100d;
            _globals.AppSettings.UI_OpacityInactive3D = (double)tbOpacityInactive.Value / 100d;

            _globals.AppSettings.AutoZoomRotate3D = cbAutoZoom.Checked;
            _globals.AppSettings.AutoShowInARCHline = cbAutoShowInARCHline.Checked;
            _globals.AppSettings.ShowDeletedElementsInList = cbShowDeletedElements.Checked;
            // Decimal to double, so a value such as 0.15 is stored in the setting's double type.
            _globals.AppSettings.DeleteAreasSmallerThan = (double)tbDeleteAreasSmallerThan.Value;
            _globals.AppSettings.ALReader_ChooseBuildings = !cbImportAllBuildings.Checked;
            _globals.AppSettings.ALReader_SlabtoAirAsRoof = cbSlabToAirAsRoof.Checked;
            _globals.AppSettings.FilterSetsByZones = cbFilterSetsByZones.Checked;
            _globals.AppSettings.ALReader_SplitMultiAreas = cbSplitMultiAreas.Checked;
            _globals.AppSettings.App_StartUpdateCheckOnStart = cbCheckForUpdatesAtStart.Checked;
            _globals.AppSettings.AllowMultipleInstances = cbAllowMultipleInstances.Checked;
            _globals.AppSettings.App_DefaultProjectSavePath = tbDefaultProjectPath.Text;
            // Convert.ToInt32 rounds a decimal to the nearest integer, sending halves to the even
            // neighbour: 2.5 becomes 2.
            _globals.AppSettings.App_AutoSaveStep = Convert.ToInt32(nudAutoSaveStep.Value);

            // manage horizontal connections
            _globals.AppSettings.ALReader_ManageHorizontalConnections = true;

            // Until this call all changes exist only in the in-memory AppSettings object.
            _globals.AppSettings.Save();
        }

        private void btChooseProjectPath_Click(object sender, EventArgs e)
        {
            // The browser opens at the current path and may create a new folder; the text box
            // changes only when the user confirms.
            FolderBrowserDialog dlg = new FolderBrowserDialog();
            
            dlg.SelectedPath = tbDefaultProjectPath.Text;
            dlg.ShowNewFolderButton = true;

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                tbDefaultProjectPath.Text = dlg.SelectedPath;
            }

        }

        private void btNamingConvention_Click(object sender, EventArgs e)
        {
            // Opens a separate modal dialog on the same Globals object. Whatever it does is
            // independent of this dialog's OK and Cancel.
            new AreaNamingDlg(_globals).ShowDialog();
        }

        private void btReset_Click(object sender, EventArgs e)
        {
            // Refills the controls with defaults only; nothing is written to AppSettings or saved
            // unless OK is pressed afterwards.
            SetValues(true);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components stays null unless the designer created container-owned components, hence
            // the check.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            // The base form disposes the child controls added to its Controls collection.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SettingsDlg));
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.btReset = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btCancel = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.kryptonPanel1 = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.kryptonDockableNavigator1 = new ComponentFactory.Krypton.Docking.KryptonDockableNavigator();
            this.pageData = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.cbImportAllBuildings = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.cbSplitMultiAreas = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.btNamingConvention = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.cbManageHorConn = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.cbSlabToAirAsRoof = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.cbFilterSetsByZones = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.cbShowDeletedElements = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.lMSquared = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.tbDeleteAreasSmallerThan = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lDeleteAreasSmallerThan = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbAutoShowInARCHline = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.page3D = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.lOpacityInactive = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lOpacityActive = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.tbOpacityInactive = new ComponentFactory.Krypton.Toolkit.KryptonTrackBar();
            this.tbOpacityActive = new ComponentFactory.Krypton.Toolkit.KryptonTrackBar();
            this.cbAutoZoom = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.btColorOpenHighlight = new System.Windows.Forms.Button();
            this.lColorOpenHighlight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btColorOpenActive = new System.Windows.Forms.Button();
            this.lColorOpenActive = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btColorOpenInactive = new System.Windows.Forms.Button();
            this.lColorOpenInactive = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btColorAreaHighlight = new System.Windows.Forms.Button();
            this.lColorAreaHighlight = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btColorAreaInactive = new System.Windows.Forms.Button();
            this.lColorAreaInactive = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.pageGeneral = new ComponentFactory.Krypton.Navigator.KryptonPage();
            this.nudAutoSaveStep = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lAutoSaveSteps = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbCheckForUpdatesAtStart = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.btChooseProjectPath = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.tbDefaultProjectPath = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            this.lDefaultProjectPath = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.cbAllowMultipleInstances = new ComponentFactory.Krypton.Toolkit.KryptonCheckBox();
            this.cbLanguage = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.lLanguage = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.dlgColor = new System.Windows.Forms.ColorDialog();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel1)).BeginInit();
            this.kryptonPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonDockableNavigator1)).BeginInit();
            this.kryptonDockableNavigator1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageData)).BeginInit();
            this.pageData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.page3D)).BeginInit();
            this.page3D.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageGeneral)).BeginInit();
            this.pageGeneral.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbLanguage)).BeginInit();
            this.SuspendLayout();
            // 
            // kryptonPanel
            // 
            this.kryptonPanel.Controls.Add(this.btReset);
            this.kryptonPanel.Controls.Add(this.btCancel);
            this.kryptonPanel.Controls.Add(this.btOK);
            this.kryptonPanel.Controls.Add(this.kryptonPanel1);
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // btReset
            // 
            resources.ApplyResources(this.btReset, "btReset");
            this.btReset.Name = "btReset";
            this.btReset.Values.Text = resources.GetString("btReset.Values.Text");
            this.btReset.Click += new System.EventHandler(this.btReset_Click);
            // 
            // btCancel
            // 
            resources.ApplyResources(this.btCancel, "btCancel");
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btCancel.Name = "btCancel";
            this.btCancel.Values.Text = resources.GetString("btCancel.Values.Text");
            this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
            // 
            // btOK
            // 
            resources.ApplyResources(this.btOK, "btOK");
            this.btOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btOK.Name = "btOK";
            this.btOK.Values.Text = resources.GetString("btOK.Values.Text");
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // kryptonPanel1
            // 
            resources.ApplyResources(this.kryptonPanel1, "kryptonPanel1");
            this.kryptonPanel1.Controls.Add(this.kryptonDockableNavigator1);
            this.kryptonPanel1.Name = "kryptonPanel1";
            // 
            // kryptonDockableNavigator1
            // 
            this.kryptonDockableNavigator1.Bar.BarOrientation = ComponentFactory.Krypton.Toolkit.VisualOrientation.Bottom;
            this.kryptonDockableNavigator1.Bar.ItemSizing = ComponentFactory.Krypton.Navigator.BarItemSizing.SameWidthAndHeight;
            this.kryptonDockableNavigator1.Button.ButtonDisplayLogic = ComponentFactory.Krypton.Navigator.ButtonDisplayLogic.None;
            this.kryptonDockableNavigator1.Button.CloseButtonDisplay = ComponentFactory.Krypton.Navigator.ButtonDisplay.Hide;
            resources.ApplyResources(this.kryptonDockableNavigator1, "kryptonDockableNavigator1");
            this.kryptonDockableNavigator1.Header.HeaderValuesPrimary.MapHeading = ComponentFactory.Krypton.Navigator.MapKryptonPageText.Text;
            this.kryptonDockableNavigator1.Header.HeaderVisibleSecondary = false;
            this.kryptonDockableNavigator1.Name = "kryptonDockableNavigator1";
            this.kryptonDockableNavigator1.NavigatorMode = ComponentFactory.Krypton.Navigator.NavigatorMode.Group;
            this.kryptonDockableNavigator1.Pages.AddRange(new ComponentFactory.Krypton.Navigator.KryptonPage[] {
            this.pageData,
            this.page3D,
            this.pageGeneral});
            this.kryptonDockableNavigator1.SelectedIndex = 0;
            // 
            // pageData
            // 
            this.pageData.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageData.Controls.Add(this.cbImportAllBuildings);
            this.pageData.Controls.Add(this.cbSplitMultiAreas);
            this.pageData.Controls.Add(this.btNamingConvention);
            this.pageData.Controls.Add(this.cbManageHorConn);
            this.pageData.Controls.Add(this.cbSlabToAirAsRoof);
            this.pageData.Controls.Add(this.cbFilterSetsByZones);
            this.pageData.Controls.Add(this.cbShowDeletedElements);
            this.pageData.Controls.Add(this.lMSquared);
            this.pageData.Controls.Add(this.tbDeleteAreasSmallerThan);
            this.pageData.Controls.Add(this.lDeleteAreasSmallerThan);
            this.pageData.Controls.Add(this.cbAutoShowInARCHline);
            this.pageData.Flags = 65534;
            this.pageData.LastVisibleSet = true;
            this.pageData.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageData.Name = "pageData";
            resources.ApplyResources(this.pageData, "pageData");
            this.pageData.UniqueName = "CE098FAE1BB545BFB2B147AC702A4E1F";
            // 
            // cbImportAllBuildings
            // 
            resources.ApplyResources(this.cbImportAllBuildings, "cbImportAllBuildings");
            this.cbImportAllBuildings.Name = "cbImportAllBuildings";
            this.cbImportAllBuildings.Values.Text = resources.GetString("cbImportAllBuildings.Values.Text");
            // 
            // cbSplitMultiAreas
            // 
            resources.ApplyResources(this.cbSplitMultiAreas, "cbSplitMultiAreas");
            this.cbSplitMultiAreas.Name = "cbSplitMultiAreas";
            this.cbSplitMultiAreas.Values.Text = resources.GetString("cbSplitMultiAreas.Values.Text");
            // 
            // btNamingConvention
            // 
            resources.ApplyResources(this.btNamingConvention, "btNamingConvention");
            this.btNamingConvention.Name = "btNamingConvention";
            this.btNamingConvention.Values.Text = resources.GetString("btNamingConvention.Values.Text");
            this.btNamingConvention.Click += new System.EventHandler(this.btNamingConvention_Click);
            // 
            // cbManageHorConn
            // 
            resources.ApplyResources(this.cbManageHorConn, "cbManageHorConn");
            this.cbManageHorConn.Name = "cbManageHorConn";
            this.cbManageHorConn.Values.Text = resources.GetString("cbManageHorConn.Values.Text");
            // 
            // cbSlabToAirAsRoof
            // 
            resources.ApplyResources(this.cbSlabToAirAsRoof, "cbSlabToAirAsRoof");
            this.cbSlabToAirAsRoof.Name = "cbSlabToAirAsRoof";
            this.cbSlabToAirAsRoof.Values.Text = resources.GetString("cbSlabToAirAsRoof.Values.Text");
            // 
            // cbFilterSetsByZones
            // 
            resources.ApplyResources(this.cbFilterSetsByZones, "cbFilterSetsByZones");
            this.cbFilterSetsByZones.Name = "cbFilterSetsByZones";
            this.cbFilterSetsByZones.Values.Text = resources.GetString("cbFilterSetsByZones.Values.Text");
            // 
            // cbShowDeletedElements
            // 
            resources.ApplyResources(this.cbShowDeletedElements, "cbShowDeletedElements");
            this.cbShowDeletedElements.Name = "cbShowDeletedElements";
            this.cbShowDeletedElements.Values.Text = resources.GetString("cbShowDeletedElements.Values.Text");
            // 
            // lMSquared
            // 
            resources.ApplyResources(this.lMSquared, "lMSquared");
            this.lMSquared.Name = "lMSquared";
            this.lMSquared.Values.Text = resources.GetString("lMSquared.Values.Text");
            // 
            // tbDeleteAreasSmallerThan
            // 
            this.tbDeleteAreasSmallerThan.DecimalPlaces = 2;
            this.tbDeleteAreasSmallerThan.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.tbDeleteAreasSmallerThan, "tbDeleteAreasSmallerThan");
            this.tbDeleteAreasSmallerThan.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.tbDeleteAreasSmallerThan.Name = "tbDeleteAreasSmallerThan";
            this.tbDeleteAreasSmallerThan.Value = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            // 
            // lDeleteAreasSmallerThan
            // 
            resources.ApplyResources(this.lDeleteAreasSmallerThan, "lDeleteAreasSmallerThan");
            this.lDeleteAreasSmallerThan.Name = "lDeleteAreasSmallerThan";
            this.lDeleteAreasSmallerThan.Values.Text = resources.GetString("lDeleteAreasSmallerThan.Values.Text");
            // 
            // cbAutoShowInARCHline
            // 
            resources.ApplyResources(this.cbAutoShowInARCHline, "cbAutoShowInARCHline");
            this.cbAutoShowInARCHline.Name = "cbAutoShowInARCHline";
            this.cbAutoShowInARCHline.Values.Text = resources.GetString("cbAutoShowInARCHline.Values.Text");
            // 
            // page3D
            // 
            this.page3D.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.page3D.Controls.Add(this.lOpacityInactive);
            this.page3D.Controls.Add(this.lOpacityActive);
            this.page3D.Controls.Add(this.tbOpacityInactive);
            this.page3D.Controls.Add(this.tbOpacityActive);
            this.page3D.Controls.Add(this.cbAutoZoom);
            this.page3D.Controls.Add(this.btColorOpenHighlight);
            this.page3D.Controls.Add(this.lColorOpenHighlight);
            this.page3D.Controls.Add(this.btColorOpenActive);
            this.page3D.Controls.Add(this.lColorOpenActive);
            this.page3D.Controls.Add(this.btColorOpenInactive);
            this.page3D.Controls.Add(this.lColorOpenInactive);
            this.page3D.Controls.Add(this.btColorAreaHighlight);
            this.page3D.Controls.Add(this.lColorAreaHighlight);
            this.page3D.Controls.Add(this.btColorAreaInactive);
            this.page3D.Controls.Add(this.lColorAreaInactive);
            this.page3D.Flags = 65534;
            this.page3D.LastVisibleSet = true;
            this.page3D.MinimumSize = new System.Drawing.Size(50, 50);
            this.page3D.Name = "page3D";
            resources.ApplyResources(this.page3D, "page3D");
            this.page3D.UniqueName = "CF13328A5CD84F1B2BA2E2CF1520993C";
            // 
            // lOpacityInactive
            // 
            resources.ApplyResources(this.lOpacityInactive, "lOpacityInactive");
            this.lOpacityInactive.Name = "lOpacityInactive";
            this.lOpacityInactive.Values.Text = resources.GetString("lOpacityInactive.Values.Text");
            // 
            // lOpacityActive
            // 
            resources.ApplyResources(this.lOpacityActive, "lOpacityActive");
            this.lOpacityActive.Name = "lOpacityActive";
            this.lOpacityActive.Values.Text = resources.GetString("lOpacityActive.Values.Text");
            // 
            // tbOpacityInactive
            // 
            this.tbOpacityInactive.BackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.InputControlStandalone;
            this.tbOpacityInactive.DrawBackground = true;
            this.tbOpacityInactive.LargeChange = 10;
            resources.ApplyResources(this.tbOpacityInactive, "tbOpacityInactive");
            this.tbOpacityInactive.Maximum = 100;
            this.tbOpacityInactive.Name = "tbOpacityInactive";
            this.tbOpacityInactive.SmallChange = 5;
            this.tbOpacityInactive.TickFrequency = 10;
            this.tbOpacityInactive.TickStyle = System.Windows.Forms.TickStyle.None;
            this.tbOpacityInactive.TrackBarSize = ComponentFactory.Krypton.Toolkit.PaletteTrackBarSize.Small;
            this.tbOpacityInactive.Value = 50;
            // 
            // tbOpacityActive
            // 
            this.tbOpacityActive.BackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.InputControlStandalone;
            this.tbOpacityActive.DrawBackground = true;
            this.tbOpacityActive.LargeChange = 10;
            resources.ApplyResources(this.tbOpacityActive, "tbOpacityActive");
            this.tbOpacityActive.Maximum = 100;
            this.tbOpacityActive.Name = "tbOpacityActive";
            this.tbOpacityActive.SmallChange = 5;
            this.tbOpacityActive.TickFrequency = 10;
            this.tbOpacityActive.TickStyle = System.Windows.Forms.TickStyle.None;
            this.tbOpacityActive.TrackBarSize = ComponentFactory.Krypton.Toolkit.PaletteTrackBarSize.Small;
            this.tbOpacityActive.Value = 50;
            // 
            // cbAutoZoom
            // 
            resources.ApplyResources(this.cbAutoZoom, "cbAutoZoom");
            this.cbAutoZoom.Name = "cbAutoZoom";
            this.cbAutoZoom.Values.Text = resources.GetString("cbAutoZoom.Values.Text");
            // 
            // btColorOpenHighlight
            // 
            resources.ApplyResources(this.btColorOpenHighlight, "btColorOpenHighlight");
            this.btColorOpenHighlight.Name = "btColorOpenHighlight";
            this.btColorOpenHighlight.UseVisualStyleBackColor = true;
            this.btColorOpenHighlight.Click += new System.EventHandler(this.btColor_Click);
            // 
            // lColorOpenHighlight
            // 
            resources.ApplyResources(this.lColorOpenHighlight, "lColorOpenHighlight");
            this.lColorOpenHighlight.Name = "lColorOpenHighlight";
            this.lColorOpenHighlight.Values.Text = resources.GetString("lColorOpenHighlight.Values.Text");
            // 
            // btColorOpenActive
            // 
            resources.ApplyResources(this.btColorOpenActive, "btColorOpenActive");
            this.btColorOpenActive.Name = "btColorOpenActive";
            this.btColorOpenActive.UseVisualStyleBackColor = true;
            this.btColorOpenActive.Click += new System.EventHandler(this.btColor_Click);
            // 
            // lColorOpenActive
            // 
            resources.ApplyResources(this.lColorOpenActive, "lColorOpenActive");
            this.lColorOpenActive.Name = "lColorOpenActive";
            this.lColorOpenActive.Values.Text = resources.GetString("lColorOpenActive.Values.Text");
            // 
            // btColorOpenInactive
            // 
            resources.ApplyResources(this.btColorOpenInactive, "btColorOpenInactive");
            this.btColorOpenInactive.Name = "btColorOpenInactive";
            this.btColorOpenInactive.UseVisualStyleBackColor = true;
            this.btColorOpenInactive.Click += new System.EventHandler(this.btColor_Click);
            // 
            // lColorOpenInactive
            // 
            resources.ApplyResources(this.lColorOpenInactive, "lColorOpenInactive");
            this.lColorOpenInactive.Name = "lColorOpenInactive";
            this.lColorOpenInactive.Values.Text = resources.GetString("lColorOpenInactive.Values.Text");
            // 
            // btColorAreaHighlight
            // 
            resources.ApplyResources(this.btColorAreaHighlight, "btColorAreaHighlight");
            this.btColorAreaHighlight.Name = "btColorAreaHighlight";
            this.btColorAreaHighlight.UseVisualStyleBackColor = true;
            this.btColorAreaHighlight.Click += new System.EventHandler(this.btColor_Click);
            // 
            // lColorAreaHighlight
            // 
            resources.ApplyResources(this.lColorAreaHighlight, "lColorAreaHighlight");
            this.lColorAreaHighlight.Name = "lColorAreaHighlight";
            this.lColorAreaHighlight.Values.Text = resources.GetString("lColorAreaHighlight.Values.Text");
            // 
            // btColorAreaInactive
            // 
            resources.ApplyResources(this.btColorAreaInactive, "btColorAreaInactive");
            this.btColorAreaInactive.Name = "btColorAreaInactive";
            this.btColorAreaInactive.UseVisualStyleBackColor = true;
            this.btColorAreaInactive.Click += new System.EventHandler(this.btColor_Click);
            // 
            // lColorAreaInactive
            // 
            resources.ApplyResources(this.lColorAreaInactive, "lColorAreaInactive");
            this.lColorAreaInactive.Name = "lColorAreaInactive";
            this.lColorAreaInactive.Values.Text = resources.GetString("lColorAreaInactive.Values.Text");
            // 
            // pageGeneral
            // 
            this.pageGeneral.AutoHiddenSlideSize = new System.Drawing.Size(200, 200);
            this.pageGeneral.Controls.Add(this.nudAutoSaveStep);
            this.pageGeneral.Controls.Add(this.lAutoSaveSteps);
            this.pageGeneral.Controls.Add(this.cbCheckForUpdatesAtStart);
            this.pageGeneral.Controls.Add(this.btChooseProjectPath);
            this.pageGeneral.Controls.Add(this.tbDefaultProjectPath);
            this.pageGeneral.Controls.Add(this.lDefaultProjectPath);
            this.pageGeneral.Controls.Add(this.cbAllowMultipleInstances);
            this.pageGeneral.Controls.Add(this.cbLanguage);
            this.pageGeneral.Controls.Add(this.lLanguage);
            this.pageGeneral.Flags = 65534;
            this.pageGeneral.LastVisibleSet = true;
            this.pageGeneral.MinimumSize = new System.Drawing.Size(50, 50);
            this.pageGeneral.Name = "pageGeneral";
            resources.ApplyResources(this.pageGeneral, "pageGeneral");
            this.pageGeneral.UniqueName = "E949D1508BFE46C6EA89F8E38148393B";
            // 
            // nudAutoSaveStep
            // 
            resources.ApplyResources(this.nudAutoSaveStep, "nudAutoSaveStep");
            this.nudAutoSaveStep.Name = "nudAutoSaveStep";
            // 
            // lAutoSaveSteps
            // 
            resources.ApplyResources(this.lAutoSaveSteps, "lAutoSaveSteps");
            this.lAutoSaveSteps.Name = "lAutoSaveSteps";
            this.lAutoSaveSteps.Values.Text = resources.GetString("lAutoSaveSteps.Values.Text");
            // 
            // cbCheckForUpdatesAtStart
            // 
            resources.ApplyResources(this.cbCheckForUpdatesAtStart, "cbCheckForUpdatesAtStart");
            this.cbCheckForUpdatesAtStart.Name = "cbCheckForUpdatesAtStart";
            this.cbCheckForUpdatesAtStart.Values.Text = resources.GetString("cbCheckForUpdatesAtStart.Values.Text");
            // 
            // btChooseProjectPath
            // 
            this.btChooseProjectPath.ButtonStyle = ComponentFactory.Krypton.Toolkit.ButtonStyle.BreadCrumb;
            resources.ApplyResources(this.btChooseProjectPath, "btChooseProjectPath");
            this.btChooseProjectPath.Name = "btChooseProjectPath";
            this.btChooseProjectPath.Values.Text = resources.GetString("btChooseProjectPath.Values.Text");
            this.btChooseProjectPath.Click += new System.EventHandler(this.btChooseProjectPath_Click);
            // 
            // tbDefaultProjectPath
            // 
            resources.ApplyResources(this.tbDefaultProjectPath, "tbDefaultProjectPath");
            this.tbDefaultProjectPath.Name = "tbDefaultProjectPath";
            this.tbDefaultProjectPath.ReadOnly = true;
            // 
            // lDefaultProjectPath
            // 
            resources.ApplyResources(this.lDefaultProjectPath, "lDefaultProjectPath");
            this.lDefaultProjectPath.Name = "lDefaultProjectPath";
            this.lDefaultProjectPath.Values.Text = resources.GetString("lDefaultProjectPath.Values.Text");
            // 
            // cbAllowMultipleInstances
            // 
            resources.ApplyResources(this.cbAllowMultipleInstances, "cbAllowMultipleInstances");
            this.cbAllowMultipleInstances.Name = "cbAllowMultipleInstances";
            this.cbAllowMultipleInstances.Values.Text = resources.GetString("cbAllowMultipleInstances.Values.Text");
            // 
            // cbLanguage
            // 
            this.cbLanguage.DropDownWidth = 121;
            resources.ApplyResources(this.cbLanguage, "cbLanguage");
            this.cbLanguage.Name = "cbLanguage";
            // 
            // lLanguage
            // 
            resources.ApplyResources(this.lLanguage, "lLanguage");
            this.lLanguage.Name = "lLanguage";
            this.lLanguage.Values.Text = resources.GetString("lLanguage.Values.Text");
            // 
            // dlgColor
            // 
            this.dlgColor.AnyColor = true;
            this.dlgColor.FullOpen = true;
            // 
            // SettingsDlg
            // 
            this.AcceptButton = this.btOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btCancel;
            this.ControlBox = false;
            this.Controls.Add(this.kryptonPanel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SettingsDlg";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel1)).EndInit();
            this.kryptonPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonDockableNavigator1)).EndInit();
            this.kryptonDockableNavigator1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pageData)).EndInit();
            this.pageData.ResumeLayout(false);
            this.pageData.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.page3D)).EndInit();
            this.page3D.ResumeLayout(false);
            this.page3D.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pageGeneral)).EndInit();
            this.pageGeneral.ResumeLayout(false);
            this.pageGeneral.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbLanguage)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
