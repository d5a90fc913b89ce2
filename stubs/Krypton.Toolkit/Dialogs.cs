// Stand-in for KryptonManager, KryptonMessageBox and KryptonInputBox of the Krypton toolkit
// (ComponentFactory.Krypton.Toolkit): plain modal dialogs. The message box buttons carry the captions set in
// KryptonManager.GlobalStrings; Show returns the button pressed.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class KryptonManager : Component
    {
        internal static readonly GlobalStrings Strings = new GlobalStrings();

        public KryptonManager()
        {
        }

        public KryptonManager(IContainer container)
        {
            container.Add(this);
        }

        /// <summary>
        /// GlobalPalette and GlobalPaletteMode are only stored here and change nothing on screen,
        /// while the toolkit's manager applies the chosen palette to every Krypton control.
        /// </summary>
        public KryptonPalette GlobalPalette { get; set; }

        public PaletteModeManager GlobalPaletteMode { get; set; }

        /// <summary>Button captions of the message box, shared by every manager.</summary>
        public GlobalStrings GlobalStrings
        {
            get { return Strings; }
        }
    }

    public class GlobalStrings
    {
        public string Abort { get; set; } = "Abort";
        public string Cancel { get; set; } = "Cancel";
        public string Close { get; set; } = "Close";
        public string Ignore { get; set; } = "Ignore";
        public string No { get; set; } = "No";
        public string OK { get; set; } = "OK";
        public string Retry { get; set; } = "Retry";
        public string Yes { get; set; } = "Yes";
    }

    public static class KryptonMessageBox
    {
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
        {
            GlobalStrings s = KryptonManager.Strings;
            DialogResult[] results;
            string[] captions;
            switch (buttons)
            {
                case MessageBoxButtons.OKCancel:
                    results = new[] { DialogResult.OK, DialogResult.Cancel };
                    captions = new[] { s.OK, s.Cancel };
                    break;
                case MessageBoxButtons.AbortRetryIgnore:
                    results = new[] { DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore };
                    captions = new[] { s.Abort, s.Retry, s.Ignore };
                    break;
                case MessageBoxButtons.YesNoCancel:
                    results = new[] { DialogResult.Yes, DialogResult.No, DialogResult.Cancel };
                    captions = new[] { s.Yes, s.No, s.Cancel };
                    break;
                case MessageBoxButtons.YesNo:
                    results = new[] { DialogResult.Yes, DialogResult.No };
                    captions = new[] { s.Yes, s.No };
                    break;
                case MessageBoxButtons.RetryCancel:
                    results = new[] { DialogResult.Retry, DialogResult.Cancel };
                    captions = new[] { s.Retry, s.Cancel };
                    break;
                default:
                    results = new[] { DialogResult.OK };
                    captions = new[] { s.OK };
                    break;
            }
            // The dialog is a plain Windows Forms form that ignores any palette, while the
            // toolkit's message box is drawn in the global Krypton palette.
            using (Form dialog = DialogBuilder.Create(text, caption, IconOf(icon), null, results, captions))
                return dialog.ShowDialog(Form.ActiveForm);
        }

        private static Icon IconOf(MessageBoxIcon icon)
        {
            switch (icon)
            {
                case MessageBoxIcon.Error: return SystemIcons.Error;
                case MessageBoxIcon.Question: return SystemIcons.Question;
                case MessageBoxIcon.Warning: return SystemIcons.Warning;
                case MessageBoxIcon.Information: return SystemIcons.Information;
                default: return null;
            }
        }
    }

    public static class KryptonInputBox
    {
        /// <summary>Asks for a text; returns it, or an empty string when cancelled.</summary>
        public static string Show(string prompt, string caption, string defaultResponse)
        {
            TextBox input = new TextBox { Text = defaultResponse ?? string.Empty };
            GlobalStrings s = KryptonManager.Strings;
            using (Form dialog = DialogBuilder.Create(prompt, caption, null, input,
                new[] { DialogResult.OK, DialogResult.Cancel }, new[] { s.OK, s.Cancel }))
                return dialog.ShowDialog(Form.ActiveForm) == DialogResult.OK ? input.Text : string.Empty;
        }
    }

    internal static class DialogBuilder
    {
        /// <summary>A fixed dialog: optional icon, the text, an optional input below it and a row of buttons.</summary>
        internal static Form Create(string text, string caption, Icon icon, Control input, DialogResult[] results, string[] captions)
        {
            const int margin = 12, buttonWidth = 80, buttonHeight = 26;
            Form dialog = new Form
            {
                Text = caption ?? string.Empty,
                FormBorderStyle = FormBorderStyle.FixedDialog,
                StartPosition = Form.ActiveForm == null ? FormStartPosition.CenterScreen : FormStartPosition.CenterParent,
                MinimizeBox = false,
                MaximizeBox = false,
                ShowInTaskbar = false
            };
            int left = margin;
            if (icon != null)
            {
                dialog.Controls.Add(new PictureBox { Image = icon.ToBitmap(), Bounds = new Rectangle(margin, margin, 32, 32) });
                left += 32 + margin;
            }
            Size textSize = TextRenderer.MeasureText(text ?? string.Empty, dialog.Font, new Size(400, 0), TextFormatFlags.WordBreak);
            dialog.Controls.Add(new Label { Text = text, Bounds = new Rectangle(left, margin, textSize.Width + 4, textSize.Height + 4) });
            int top = margin + Math.Max(textSize.Height + 4, icon != null ? 32 : 0) + margin;
            int width = Math.Max(left + textSize.Width + 4 + margin, results.Length * (buttonWidth + margin) + margin);
            if (input != null)
            {
                width = Math.Max(width, 300);
                input.Bounds = new Rectangle(margin, top, width - 2 * margin, input.Height);
                dialog.Controls.Add(input);
                top += input.Height + margin;
            }
            for (int i = 0; i < results.Length; i++)
            {
                Button button = new Button { Text = captions[i], DialogResult = results[i] };
                button.Bounds = new Rectangle(width - (results.Length - i) * (buttonWidth + margin), top, buttonWidth, buttonHeight);
                dialog.Controls.Add(button);
                if (i == 0)
                    dialog.AcceptButton = button;
                if (results[i] == DialogResult.Cancel || results.Length == 1)
                    dialog.CancelButton = button;
            }
            dialog.ClientSize = new Size(width, top + buttonHeight + margin);
            return dialog;
        }
    }
}
