using System;
using System.Configuration;
using System.Drawing;
using System.IO;
using System.Net;
using System.Reflection;
using System.Windows.Forms;

namespace NorriRio
{
    /// <summary>
    /// Asks the update server for the newest version. The server is the address named by the
    /// setting "UpdateServer" in the program's .config file (a file beside the program, a file URI or
    /// a loopback address); its answer's first line is the newest version number.
    /// </summary>
    public class UpdateCheck : Form
    {
        private readonly Globals _globals;
        private readonly Label lMessage = new Label();

        public UpdateCheck(bool startup, Globals globs)
        {
            _globals = globs;
            Text = Properties.Resources.Title_Update;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(380, 110);
            lMessage.SetBounds(12, 12, 356, 50);
            Controls.Add(lMessage);
            Button btOK = new Button();
            btOK.Text = Properties.Resources.Bt_OK;
            btOK.DialogResult = DialogResult.OK;
            btOK.SetBounds(290, 72, 78, 26);
            Controls.Add(btOK);
            AcceptButton = btOK;
        }

        /// <summary>
        /// True when the server names a newer version than this program's.
        /// </summary>
        public bool CheckForUpdates()
        {
            Version current = Assembly.GetExecutingAssembly().GetName().Version;
            try
            {
                // a relative file name is read beside the program
                string setting = ConfigurationManager.AppSettings["UpdateServer"] ?? "";
                Uri server;
                if (!Uri.TryCreate(setting, UriKind.Absolute, out server))
                    server = new Uri(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, setting));
                WebRequest request = WebRequest.Create(server);
                request.Timeout = 5000;
                string answer;
                using (WebResponse response = request.GetResponse())
                using (StreamReader reader = new StreamReader(response.GetResponseStream()))
                    answer = reader.ReadLine();
                Version newest = new Version(answer.Trim());
                if (newest > current)
                {
                    lMessage.Text = string.Format(Properties.Resources.Msg_UpdateAvailable, newest, current);
                    return true;
                }
                lMessage.Text = string.Format(Properties.Resources.Msg_NoUpdate, current);
            }
            catch (Exception ex)
            {
                _globals.SendTraceMsg("Update check: " + ex.Message);
                lMessage.Text = Properties.Resources.Msg_UpdateServerUnreachable;
            }
            return false;
        }
    }
}
