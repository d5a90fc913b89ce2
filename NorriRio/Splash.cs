/*
 * Shows a fixed start dialog with a title label and four command buttons laid out in two columns.
 * Each button is created disabled and carries its SplashButton kind in Tag. The buttons stay inert
 * until EnableButtons is called. After that, a click raises SplashEvent with the kind read back
 * from the clicked button.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace NorriRio
{
    /// <summary>
    /// Tells subscribers which of the four start buttons was clicked.
    /// </summary>
    public class SplashEventArgs : EventArgs
    {
        public SplashButton button;

        public SplashEventArgs(SplashButton button)
        {
            this.button = button;
        }
    }

    /// <summary>
    /// Start window: offers import, open, exit and the building assistant. The buttons stay disabled
    /// until the main window has started (EnableButtons); a click raises SplashEvent.
    /// </summary>
    public class Splash : Form
    {
        /// <summary>
        /// Stays null until someone subscribes; while it is null, clicks do nothing.
        /// </summary>
        public event SplashEventHandler SplashEvent;
        public Button btImport, btLoad, btExit, btBuildingAssistent;

        public Splash()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            // A width of 420 fits two 180-pixel button columns at x 20 and x 220, with a 20-pixel
            // margin on each side.
            ClientSize = new Size(420, 230);
            Text = Application.ProductName;
            BackColor = Color.White;

            Label lTitle = new Label();
            lTitle.Text = Application.ProductName + " " + Application.ProductVersion;
            lTitle.Font = new Font(Font.FontFamily, 16, FontStyle.Bold);
            lTitle.SetBounds(20, 20, 380, 40);
            Controls.Add(lTitle);

            btImport = AddButton(Properties.Resources.Splash_Import, SplashButton.Import, 20, 80);
            btLoad = AddButton(Properties.Resources.Splash_Load, SplashButton.Load, 220, 80);
            btBuildingAssistent = AddButton(Properties.Resources.Splash_BuildingAssistant, SplashButton.BuildingAssistant, 20, 130);
            btExit = AddButton(Properties.Resources.Splash_Exit, SplashButton.Exit, 220, 130);
        }

        /// <summary>
        /// Storing the kind in Tag lets one shared click handler serve all four buttons. Each
        /// button starts disabled.
        /// </summary>
        private Button AddButton(string text, SplashButton kind, int x, int y)
        {
            Button bt = new Button();
            bt.Text = text;
            bt.Tag = kind;
            bt.Enabled = false;
            bt.SetBounds(x, y, 180, 40);
            bt.Click += new EventHandler(bt_Click);
            Controls.Add(bt);
            return bt;
        }

        /// <summary>
        /// Enables every Button in Controls, which here means the four made by AddButton; the title
        /// label is left as it is.
        /// </summary>
        public void EnableButtons()
        {
            foreach (Control c in Controls)
                if (c is Button)
                    c.Enabled = true;
        }

        /// <summary>
        /// Casts sender to Button and its Tag to SplashButton, so this only works for buttons
        /// created by AddButton.
        /// </summary>
        private void bt_Click(object sender, EventArgs e)
        {
            if (SplashEvent != null)
                SplashEvent(this, new SplashEventArgs((SplashButton)((Button)sender).Tag));
        }
    }
}
