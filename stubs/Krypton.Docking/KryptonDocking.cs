// Stand-in for the docking part of the Krypton toolkit (ComponentFactory.Krypton.Docking), which no registry serves.
// The docking manager manages one workspace: it lists its pages and cells and saves and loads the layout
// (which cell holds which pages, which are visible and selected) as XML bytes. Pages are not dragged or floated.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using ComponentFactory.Krypton.Navigator;
using ComponentFactory.Krypton.Workspace;

namespace ComponentFactory.Krypton.Docking
{
    public class KryptonDockableNavigator : KryptonNavigator
    {
    }

    public class KryptonDockableWorkspace : KryptonWorkspace
    {
        public bool AutoHiddenHost { get; set; }

        /// <summary>
        /// This event, and so the workspace's close requests, are raised only through OnPageClosed.
        /// </summary>
        public event EventHandler<UniqueNameEventArgs> PageCloseClicked;

        protected override void OnPageClosed(KryptonPage page)
        {
            PageCloseClicked?.Invoke(this, new UniqueNameEventArgs(page.UniqueName));
        }
    }

    public class KryptonDockingManager : Component
    {
        private KryptonDockableWorkspace _workspace;

        /// <summary>
        /// These events are kept so handlers can attach, but PageFloatingRequest, FloatspaceAdding,
        /// FloatingWindowAdding, DoDragDropEnd and DoDragDropQuit are never raised in this stub.
        /// Krypton raises them when pages are floated or dragged.
        /// </summary>
        public event EventHandler<CloseRequestEventArgs> PageCloseRequest;

        public event EventHandler<CancelUniqueNameEventArgs> PageFloatingRequest;

        public event EventHandler<FloatspaceEventArgs> FloatspaceAdding;

        public event EventHandler<FloatingWindowEventArgs> FloatingWindowAdding;

        public event EventHandler DoDragDropEnd;

        public event EventHandler DoDragDropQuit;

        public void ManageWorkspace(KryptonDockableWorkspace workspace)
        {
            _workspace = workspace;
            workspace.PageCloseClicked += (sender, e) => PageCloseRequest?.Invoke(this, new CloseRequestEventArgs(e.UniqueName));
        }

        /// <summary>Names the form that would own floating windows; pages do not float in this stand-in.</summary>
        public void ManageFloating(Form owner)
        {
        }

        public KryptonWorkspaceCell[] Cells
        {
            get { return _workspace == null ? new KryptonWorkspaceCell[0] : _workspace.Cells; }
        }

        public KryptonPage[] Pages
        {
            get { return Cells.SelectMany(cell => cell.Pages).ToArray(); }
        }

        public byte[] SaveConfigToArray()
        {
            XElement layout = new XElement("KryptonDocking",
                Cells.Select(cell => new XElement("WC",
                    new XAttribute("UN", cell.UniqueName),
                    new XAttribute("S", cell.SelectedPage == null ? string.Empty : cell.SelectedPage.UniqueName),
                    cell.Pages.Select(page => new XElement("KP",
                        new XAttribute("UN", page.UniqueName),
                        new XAttribute("V", page.Visible))))));
            return Encoding.UTF8.GetBytes(layout.ToString());
        }

        /// <summary>Puts each page named in the layout into its cell, with its visibility, and selects the cell's page.</summary>
        public void LoadConfigFromArray(byte[] buffer)
        {
            XElement layout;
            using (MemoryStream stream = new MemoryStream(buffer))
                layout = XElement.Load(stream);
            KryptonWorkspaceCell[] cells = Cells;
            Dictionary<string, KryptonPage> pages = Pages.ToDictionary(page => page.UniqueName);
            foreach (XElement cellElement in layout.Elements("WC"))
            {
                KryptonWorkspaceCell cell = cells.FirstOrDefault(c => c.UniqueName == (string)cellElement.Attribute("UN"));
                if (cell == null)
                    continue;
                foreach (XElement pageElement in cellElement.Elements("KP"))
                {
                    KryptonPage page;
                    // A name in the layout with no matching page is skipped here. Krypton instead
                    // raises RecreateLoadingPage, so the program can supply the page.
                    if (!pages.TryGetValue((string)pageElement.Attribute("UN"), out page))
                        continue;
                    if (!cell.Pages.Contains(page))
                    {
                        foreach (KryptonWorkspaceCell holder in cells)
                            holder.Pages.Remove(page);
                        cell.Pages.Add(page);
                    }
                    page.Visible = (bool)pageElement.Attribute("V");
                }
                KryptonPage selected;
                if (pages.TryGetValue((string)cellElement.Attribute("S"), out selected))
                    cell.SelectedPage = selected;
            }
        }

        public void LoadConfigFromFile(string filename)
        {
            LoadConfigFromArray(File.ReadAllBytes(filename));
        }
    }

    public class UniqueNameEventArgs : EventArgs
    {
        public UniqueNameEventArgs(string uniqueName)
        {
            UniqueName = uniqueName;
        }

        public string UniqueName { get; }
    }

    /// <summary>
    /// This stub carries only the page's name. Krypton's CloseRequestEventArgs also lets the
    /// handler choose, through CloseRequest, whether the page is removed, hidden or kept.
    /// </summary>
    public class CloseRequestEventArgs : UniqueNameEventArgs
    {
        public CloseRequestEventArgs(string uniqueName)
            : base(uniqueName)
        {
        }
    }

    public class CancelUniqueNameEventArgs : CancelEventArgs
    {
        public CancelUniqueNameEventArgs(string uniqueName, bool cancel)
            : base(cancel)
        {
            UniqueName = uniqueName;
        }

        public string UniqueName { get; }
    }

    /// <summary>Pages do not float in this stand-in; the type is only passed on by the handlers.</summary>
    public class FloatingWindowEventArgs : EventArgs
    {
    }

    public class FloatspaceEventArgs : EventArgs
    {
        public FloatspaceEventArgs(KryptonWorkspace floatspace)
        {
            FloatspaceControl = floatspace;
        }

        public KryptonWorkspace FloatspaceControl { get; }
    }
}
