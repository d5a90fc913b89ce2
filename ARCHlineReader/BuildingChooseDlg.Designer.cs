namespace ARCHlineReader
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public partial class BuildingChooseDlg
    {
        private IContainer components;
        private Label lBuildings;
        public CheckedListBox clbBuildings;
        private Button btOk;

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
            this.lBuildings = new Label();
            this.clbBuildings = new CheckedListBox();
            this.btOk = new Button();
            this.SuspendLayout();
            // 
            // lBuildings
            // 
            this.lBuildings.AutoSize = true;
            this.lBuildings.Location = new Point(12, 9);
            this.lBuildings.Name = "lBuildings";
            this.lBuildings.Text = "Buildings to import:";
            // 
            // clbBuildings
            // 
            this.clbBuildings.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.clbBuildings.CheckOnClick = true;
            this.clbBuildings.Location = new Point(12, 29);
            this.clbBuildings.Name = "clbBuildings";
            this.clbBuildings.Size = new Size(260, 184);
            // 
            // btOk
            // 
            this.btOk.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btOk.DialogResult = DialogResult.OK;
            this.btOk.Location = new Point(197, 226);
            this.btOk.Name = "btOk";
            this.btOk.Size = new Size(75, 23);
            this.btOk.Text = "OK";
            // 
            // BuildingChooseDlg
            // 
            this.AcceptButton = this.btOk;
            this.ClientSize = new Size(284, 261);
            this.Controls.Add(this.lBuildings);
            this.Controls.Add(this.clbBuildings);
            this.Controls.Add(this.btOk);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BuildingChooseDlg";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Choose buildings";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
