/*
 * Entry point: turns on visual styles, then runs the ecoline main window with one new Globals
 * until it closes.
 */
using System;
using System.Windows.Forms;

namespace NorriRio
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new ecoline(new Globals()));
        }
    }
}
