/*
 * Test helper that drives the program's main window and answers the modal dialogs it opens, as a
 * user would. A static constructor first copies the Data folders into the program's startup
 * folder. Each instance then runs a UI-thread timer that finds unanswered visible modal forms,
 * records their text in Seen, and clicks the button matching what Answer returns. Static helpers
 * open a window with fresh Globals and reach its non-public fields and methods by reflection,
 * pumping messages after each call. Open forms and the timer are shared process-wide, so test
 * parallelization is disabled.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using NorriRio;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace NorriRio.Tests
{
    /// <summary>
    /// Answers the modal dialogs the main window opens (as a user would click) and reaches its members
    /// </summary>
    internal sealed class Ui : IDisposable
    {
        public readonly List<string> Seen = new List<string>();
        /// <summary>
        /// Every dialog is answered No unless a test replaces this.
        /// </summary>
        public Func<Form, DialogResult> Answer = f => DialogResult.No;
        /// <summary>
        /// A Windows Forms timer only ticks while messages are pumped, such as inside a dialog's
        /// modal loop or during DoEvents.
        /// </summary>
        private readonly Timer _timer = new Timer { Interval = 100 };

        static Ui()
        {
            // the program reads its data folders beside the program, which is the test runner here
            foreach (string folder in new string[] { "Data", "DATA" })
            {
                string target = System.IO.Path.Combine(Application.StartupPath, folder);
                foreach (string file in System.IO.Directory.GetFiles(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder)))
                {
                    // The target is created only when the source folder has files, and the
                    // overwrite flag lets repeated runs replace earlier copies.
                    System.IO.Directory.CreateDirectory(target);
                    System.IO.File.Copy(file, System.IO.Path.Combine(target, System.IO.Path.GetFileName(file)), true);
                }
            }
        }

        public Ui()
        {
            _timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                    if (f.Modal && f.Visible && !f.IsDisposed && !_answered.Contains(f))
                    {
                        // answered after this tick, so that a dialog the answer opens is answered too
                        _answered.Add(f);
                        Form dialog = f;
                        // Deferring the click lets this tick return first, so the dialog's own
                        // message loop processes it.
                        f.BeginInvoke(new Action(() => Click(dialog)));
                    }
            };
            _timer.Start();
        }

        private readonly HashSet<Form> _answered = new HashSet<Form>();

        private void Click(Form f)
        {
            // The dialog title is recorded, followed by the text of every nested control in
            // depth-first order.
            Seen.Add(f.Text + ": " + string.Join(" ", All(f).Select(c => c.Text)));
            DialogResult r = Answer(f);
            // For OK, a btOK or btOk button is preferred so that its click handler runs. Otherwise
            // the first button with the same DialogResult is clicked, and failing that, setting
            // DialogResult closes the modal form directly.
            Control ok = All(f).FirstOrDefault(c => c.Name == "btOK" || c.Name == "btOk");
            Button b = All(f).OfType<Button>().FirstOrDefault(x => x.DialogResult == r);
            if (r == DialogResult.OK && ok is Button)
                ((Button)ok).PerformClick();
            else if (b != null)
                b.PerformClick();
            else
                f.DialogResult = r;
            // If the form is still visible, for example because a handler refused to close it, it
            // leaves the set so that a later tick answers it again.
            if (f.Visible)
                _answered.Remove(f);
        }

        public static IEnumerable<Control> All(Control root)
        {
            foreach (Control c in root.Controls)
            {
                yield return c;
                foreach (Control d in All(c))
                    yield return d;
            }
        }

        public static ecoline NewWindow(Action<Globals> settings = null, bool keepAutoSave = false)
        {
            Globals globals = new Globals();
            // The auto-save file is deleted unless keepAutoSave is set, so the window does not
            // start from an earlier run's state.
            if (System.IO.File.Exists(globals.AutoSaveFileName) && !keepAutoSave)
                System.IO.File.Delete(globals.AutoSaveFileName);
            if (settings != null)
                settings(globals);
            ecoline win = new ecoline(globals);
            win.Show();
            // This lets the window's load and paint messages run before the test touches it.
            Application.DoEvents();
            return win;
        }

        public static T Get<T>(object o, string field)
        {
            return (T)o.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);
        }

        public static void Set(object o, string field, object value)
        {
            o.GetType().GetField(field, BindingFlags.NonPublic | BindingFlags.Instance).SetValue(o, value);
        }

        public static object Call(object o, string method, params object[] args)
        {
            // This picks the first non-public instance method with the given name and argument
            // count where each argument is null or fits its parameter type. For example, Command's
            // (null, EventArgs.Empty) matches a handler taking (object, EventArgs).
            MethodInfo m = o.GetType().GetMethods(BindingFlags.NonPublic | BindingFlags.Instance)
                .First(x => x.Name == method && x.GetParameters().Length == args.Length &&
                    x.GetParameters().Zip(args, (p, a) => a == null || p.ParameterType.IsInstanceOfType(a)).All(ok => ok));
            try
            {
                object result = m.Invoke(o, args);
                Application.DoEvents();
                return result;
            }
            catch (TargetInvocationException e)
            {
                // This rethrows the handler's own exception with its original stack trace, and the
                // following throw is never reached.
                System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw();
                throw;
            }
        }

        /// <summary>Runs a command as its menu item does.</summary>
        public static void Command(object o, string handler)
        {
            Call(o, handler, null, EventArgs.Empty);
        }

        public void Dispose()
        {
            _timer.Dispose();
            // The forms are copied to a list first because disposing a form removes it from
            // OpenForms.
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                f.Dispose();
        }
    }
}
