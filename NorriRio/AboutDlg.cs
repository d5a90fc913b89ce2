/*
 * Builds a fixed-size About dialog in code, showing the product name and version with an OK
 * button.
 */
using System.Drawing;
using System.Windows.Forms;

namespace NorriRio
{
    /// <summary>
    /// Shows the program's name and version
    /// </summary>
    public class AboutDlg : Form
    {
        public AboutDlg()
        {
            Text = Properties.Resources.Title_About;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            // shown without an owner, Mono would not centre it on the main window
            foreach (Form form in Application.OpenForms)
                if (form is ecoline)
                    Owner = form;
            // With both boxes hidden and a fixed border the dialog can't be resized.
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(320, 110);
            Label lVersion = new Label();
            // ProductName and ProductVersion come from the assembly's attributes.
            lVersion.Text = Application.ProductName + "\n" + Application.ProductVersion;
            lVersion.SetBounds(12, 12, 296, 50);
            Controls.Add(lVersion);
            Button btOK = new Button();
            btOK.Text = Properties.Resources.Bt_OK;
            // Pressing the button closes a modal dialog with OK; as AcceptButton, Enter does the
            // same.
            btOK.DialogResult = DialogResult.OK;
            btOK.SetBounds(230, 72, 78, 26);
            Controls.Add(btOK);
            AcceptButton = btOK;
        }
    }
}
