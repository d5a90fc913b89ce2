namespace NorriRio
{
    partial class OIBSettings
    {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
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
		this.components = new System.ComponentModel.Container();
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NorriRio.OIBSettings));
		kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
		tbBuildingYear = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
		lBuildingYear = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
		btCancel = new ComponentFactory.Krypton.Toolkit.KryptonButton();
		btOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
		cbProvision = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
		cbConstructionType = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
		cbBuildingType = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
		cbProvince = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
		lProvision = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
		lConstructionType = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
		lBuildingType = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
		lProvince = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
		((System.ComponentModel.ISupportInitialize)kryptonPanel).BeginInit();
		kryptonPanel.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)cbProvision).BeginInit();
		((System.ComponentModel.ISupportInitialize)cbConstructionType).BeginInit();
		((System.ComponentModel.ISupportInitialize)cbBuildingType).BeginInit();
		((System.ComponentModel.ISupportInitialize)cbProvince).BeginInit();
		SuspendLayout();
		// 
		// kryptonPanel
		// 
		kryptonPanel.Controls.Add(tbBuildingYear);
		kryptonPanel.Controls.Add(lBuildingYear);
		kryptonPanel.Controls.Add(btCancel);
		kryptonPanel.Controls.Add(btOK);
		kryptonPanel.Controls.Add(cbProvision);
		kryptonPanel.Controls.Add(cbConstructionType);
		kryptonPanel.Controls.Add(cbBuildingType);
		kryptonPanel.Controls.Add(cbProvince);
		kryptonPanel.Controls.Add(lProvision);
		kryptonPanel.Controls.Add(lConstructionType);
		kryptonPanel.Controls.Add(lBuildingType);
		kryptonPanel.Controls.Add(lProvince);
		resources.ApplyResources(kryptonPanel, "kryptonPanel");
		kryptonPanel.Name = "kryptonPanel";
		// 
		// tbBuildingYear
		// 
		resources.ApplyResources(tbBuildingYear, "tbBuildingYear");
		tbBuildingYear.Maximum = new decimal(new int[] { 2050, 0, 0, 0 });
		tbBuildingYear.Minimum = new decimal(new int[] { 1650, 0, 0, 0 });
		tbBuildingYear.Name = "tbBuildingYear";
		tbBuildingYear.Value = new decimal(new int[] { 2010, 0, 0, 0 });
		// 
		// lBuildingYear
		// 
		resources.ApplyResources(lBuildingYear, "lBuildingYear");
		lBuildingYear.Name = "lBuildingYear";
		lBuildingYear.Values.Text = resources.GetString("lBuildingYear.Values.Text");
		// 
		// btCancel
		// 
		btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
		resources.ApplyResources(btCancel, "btCancel");
		btCancel.Name = "btCancel";
		btCancel.Values.Text = resources.GetString("btCancel.Values.Text");
		// 
		// btOK
		// 
		btOK.DialogResult = System.Windows.Forms.DialogResult.OK;
		resources.ApplyResources(btOK, "btOK");
		btOK.Name = "btOK";
		btOK.Values.Text = resources.GetString("btOK.Values.Text");
		btOK.Click += new System.EventHandler(btOK_Click);
		// 
		// cbProvision
		// 
		cbProvision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		cbProvision.DropDownWidth = 121;
		resources.ApplyResources(cbProvision, "cbProvision");
		cbProvision.Name = "cbProvision";
		// 
		// cbConstructionType
		// 
		cbConstructionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		cbConstructionType.DropDownWidth = 121;
		resources.ApplyResources(cbConstructionType, "cbConstructionType");
		cbConstructionType.Name = "cbConstructionType";
		// 
		// cbBuildingType
		// 
		cbBuildingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		cbBuildingType.DropDownWidth = 121;
		resources.ApplyResources(cbBuildingType, "cbBuildingType");
		cbBuildingType.Name = "cbBuildingType";
		// 
		// cbProvince
		// 
		cbProvince.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
		cbProvince.DropDownWidth = 121;
		resources.ApplyResources(cbProvince, "cbProvince");
		cbProvince.Name = "cbProvince";
		// 
		// lProvision
		// 
		resources.ApplyResources(lProvision, "lProvision");
		lProvision.Name = "lProvision";
		lProvision.Values.Text = resources.GetString("lProvision.Values.Text");
		// 
		// lConstructionType
		// 
		resources.ApplyResources(lConstructionType, "lConstructionType");
		lConstructionType.Name = "lConstructionType";
		lConstructionType.Values.Text = resources.GetString("lConstructionType.Values.Text");
		// 
		// lBuildingType
		// 
		resources.ApplyResources(lBuildingType, "lBuildingType");
		lBuildingType.Name = "lBuildingType";
		lBuildingType.Values.Text = resources.GetString("lBuildingType.Values.Text");
		// 
		// lProvince
		// 
		resources.ApplyResources(lProvince, "lProvince");
		lProvince.Name = "lProvince";
		lProvince.Values.Text = resources.GetString("lProvince.Values.Text");
		// 
		// OIBSettings
		// 
		AcceptButton = btOK;
		resources.ApplyResources(this, "$this");
		AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		CancelButton = btCancel;
		ControlBox = false;
		Controls.Add(kryptonPanel);
		MaximizeBox = false;
		MinimizeBox = false;
		Name = "OIBSettings";
		ShowIcon = false;
		ShowInTaskbar = false;
		Load += new System.EventHandler(ProjectSettings_Load);
		Shown += new System.EventHandler(OIBSettings_Shown);
		((System.ComponentModel.ISupportInitialize)kryptonPanel).EndInit();
		kryptonPanel.ResumeLayout(false);
		kryptonPanel.PerformLayout();
		((System.ComponentModel.ISupportInitialize)cbProvision).EndInit();
		((System.ComponentModel.ISupportInitialize)cbConstructionType).EndInit();
		((System.ComponentModel.ISupportInitialize)cbBuildingType).EndInit();
		((System.ComponentModel.ISupportInitialize)cbProvince).EndInit();
		ResumeLayout(false);

        }

	#endregion

    private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
    private ComponentFactory.Krypton.Toolkit.KryptonLabel lProvince;
    private ComponentFactory.Krypton.Toolkit.KryptonLabel lBuildingType;
    private ComponentFactory.Krypton.Toolkit.KryptonLabel lProvision;
    private ComponentFactory.Krypton.Toolkit.KryptonLabel lConstructionType;
    private ComponentFactory.Krypton.Toolkit.KryptonButton btCancel;
    private ComponentFactory.Krypton.Toolkit.KryptonButton btOK;
    private ComponentFactory.Krypton.Toolkit.KryptonLabel lBuildingYear;
    internal ComponentFactory.Krypton.Toolkit.KryptonComboBox cbProvision;
    internal ComponentFactory.Krypton.Toolkit.KryptonComboBox cbConstructionType;
    internal ComponentFactory.Krypton.Toolkit.KryptonComboBox cbBuildingType;
    internal ComponentFactory.Krypton.Toolkit.KryptonComboBox cbProvince;
    internal ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown tbBuildingYear;
	}
}
