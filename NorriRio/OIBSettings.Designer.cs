using System.ComponentModel;
using System.Windows.Forms;
using ComponentFactory.Krypton.Navigator;
using ComponentFactory.Krypton.Toolkit;

namespace NorriRio
{
    partial class OIBSettings
    {
        /// <summary>
        /// Designervariable.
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

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OIBSettings));
            this.kryptonPanel = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
            this.tbBuildingYear = new ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown();
            this.lBuildingYear = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btCancel = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.btOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.cbProvision = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.cbConstructionType = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.cbBuildingType = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.cbProvince = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.cbCountry = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.lProvision = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lConstructionType = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lBuildingType = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lProvince = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.lCountry = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).BeginInit();
            this.kryptonPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbProvision)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbConstructionType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBuildingType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProvince)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbCountry)).BeginInit();
            this.SuspendLayout();
            // 
            // kryptonPanel
            // 
            this.kryptonPanel.Controls.Add(this.tbBuildingYear);
            this.kryptonPanel.Controls.Add(this.lBuildingYear);
            this.kryptonPanel.Controls.Add(this.btCancel);
            this.kryptonPanel.Controls.Add(this.btOK);
            this.kryptonPanel.Controls.Add(this.cbProvision);
            this.kryptonPanel.Controls.Add(this.cbConstructionType);
            this.kryptonPanel.Controls.Add(this.cbBuildingType);
            this.kryptonPanel.Controls.Add(this.cbProvince);
            this.kryptonPanel.Controls.Add(this.cbCountry);
            this.kryptonPanel.Controls.Add(this.lProvision);
            this.kryptonPanel.Controls.Add(this.lConstructionType);
            this.kryptonPanel.Controls.Add(this.lBuildingType);
            this.kryptonPanel.Controls.Add(this.lProvince);
            this.kryptonPanel.Controls.Add(this.lCountry);
            resources.ApplyResources(this.kryptonPanel, "kryptonPanel");
            this.kryptonPanel.Name = "kryptonPanel";
            // 
            // tbBuildingYear
            // 
            resources.ApplyResources(this.tbBuildingYear, "tbBuildingYear");
            this.tbBuildingYear.Maximum = new decimal(new int[] {
            2050,
            0,
            0,
            0});
            this.tbBuildingYear.Minimum = new decimal(new int[] {
            1650,
            0,
            0,
            0});
            this.tbBuildingYear.Name = "tbBuildingYear";
            this.tbBuildingYear.Value = new decimal(new int[] {
            2010,
            0,
            0,
            0});
            // 
            // lBuildingYear
            // 
            resources.ApplyResources(this.lBuildingYear, "lBuildingYear");
            this.lBuildingYear.Name = "lBuildingYear";
            this.lBuildingYear.Values.Text = resources.GetString("lBuildingYear.Values.Text");
            // 
            // btCancel
            // 
            this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btCancel, "btCancel");
            this.btCancel.Name = "btCancel";
            this.btCancel.Values.Text = resources.GetString("btCancel.Values.Text");
            // 
            // btOK
            // 
            this.btOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btOK, "btOK");
            this.btOK.Name = "btOK";
            this.btOK.Values.Text = resources.GetString("btOK.Values.Text");
            this.btOK.Click += new System.EventHandler(this.btOK_Click);
            // 
            // cbProvision
            // 
            this.cbProvision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbProvision.DropDownWidth = 121;
            resources.ApplyResources(this.cbProvision, "cbProvision");
            this.cbProvision.Name = "cbProvision";
            // 
            // cbConstructionType
            // 
            this.cbConstructionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbConstructionType.DropDownWidth = 121;
            resources.ApplyResources(this.cbConstructionType, "cbConstructionType");
            this.cbConstructionType.Name = "cbConstructionType";
            // 
            // cbBuildingType
            // 
            this.cbBuildingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbBuildingType.DropDownWidth = 121;
            resources.ApplyResources(this.cbBuildingType, "cbBuildingType");
            this.cbBuildingType.Name = "cbBuildingType";
            // 
            // cbProvince
            // 
            this.cbProvince.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbProvince.DropDownWidth = 121;
            resources.ApplyResources(this.cbProvince, "cbProvince");
            this.cbProvince.Name = "cbProvince";
            // 
            // cbCountry
            // 
            this.cbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbCountry.DropDownWidth = 121;
            resources.ApplyResources(this.cbCountry, "cbCountry");
            this.cbCountry.Name = "cbCountry";
            this.cbCountry.SelectedIndexChanged += new System.EventHandler(this.cbCountry_SelectedIndexChanged);
            // 
            // lProvision
            // 
            resources.ApplyResources(this.lProvision, "lProvision");
            this.lProvision.Name = "lProvision";
            this.lProvision.Values.Text = resources.GetString("lProvision.Values.Text");
            // 
            // lConstructionType
            // 
            resources.ApplyResources(this.lConstructionType, "lConstructionType");
            this.lConstructionType.Name = "lConstructionType";
            this.lConstructionType.Values.Text = resources.GetString("lConstructionType.Values.Text");
            // 
            // lBuildingType
            // 
            resources.ApplyResources(this.lBuildingType, "lBuildingType");
            this.lBuildingType.Name = "lBuildingType";
            this.lBuildingType.Values.Text = resources.GetString("lBuildingType.Values.Text");
            // 
            // lProvince
            // 
            resources.ApplyResources(this.lProvince, "lProvince");
            this.lProvince.Name = "lProvince";
            this.lProvince.Values.Text = resources.GetString("lProvince.Values.Text");
            // 
            // lCountry
            // 
            resources.ApplyResources(this.lCountry, "lCountry");
            this.lCountry.Name = "lCountry";
            this.lCountry.Values.Text = resources.GetString("lCountry.Values.Text");
            // 
            // OIBSettings
            // 
            this.AcceptButton = this.btOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btCancel;
            this.ControlBox = false;
            this.Controls.Add(this.kryptonPanel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OIBSettings";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.ProjectSettings_Load);
            ((System.ComponentModel.ISupportInitialize)(this.kryptonPanel)).EndInit();
            this.kryptonPanel.ResumeLayout(false);
            this.kryptonPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cbProvision)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbConstructionType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbBuildingType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbProvince)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbCountry)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private ComponentFactory.Krypton.Toolkit.KryptonPanel kryptonPanel;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lProvince;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lCountry;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lBuildingType;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lProvision;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lConstructionType;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btCancel;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btOK;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lBuildingYear;
        internal KryptonComboBox cbCountry;
        internal KryptonComboBox cbProvision;
        internal KryptonComboBox cbConstructionType;
        internal KryptonComboBox cbBuildingType;
        internal KryptonComboBox cbProvince;
        internal KryptonNumericUpDown tbBuildingYear;
    }
}
