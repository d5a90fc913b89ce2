// Stand-in for the workspace of the Krypton toolkit (ComponentFactory.Krypton.Workspace), which no registry serves.
// A workspace lays out a tree of sequences and cells: each sequence divides its space among its children in a row
// or a column by their StarSize ("33*,67*": proportional parts; a plain number: pixels); a cell shows its pages.
// A cell without a visible page takes no space.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using ComponentFactory.Krypton.Navigator;
using ComponentFactory.Krypton.Toolkit;

namespace ComponentFactory.Krypton.Workspace
{
    [Flags]
    public enum CompactFlags
    {
        /// <summary>
        /// Only None exists here, and CompactFlags is stored but never read. In Krypton, flags such
        /// as removing empty cells or sequences make the workspace compact its tree.
        /// </summary>
        None = 0
    }

    public class KryptonWorkspaceCell : KryptonNavigator
    {
        public KryptonWorkspaceCell()
        {
            UniqueName = Guid.NewGuid().ToString("N").ToUpperInvariant();
        }

        public string UniqueName { get; set; }

        public string StarSize { get; set; } = "50*,50*";
    }

    public class KryptonWorkspaceSequence : Component
    {
        private KryptonWorkspace _workspaceControl;

        public KryptonWorkspaceSequence()
        {
            UniqueName = Guid.NewGuid().ToString("N").ToUpperInvariant();
            Children = new KryptonWorkspaceCollection(this);
        }

        internal KryptonWorkspaceSequence ParentSequence { get; set; }

        public KryptonWorkspaceCollection Children { get; }

        public Orientation Orientation { get; set; }

        public string StarSize { get; set; } = "50*,50*";

        public string UniqueName { get; set; }

        public KryptonWorkspace WorkspaceControl
        {
            get { return _workspaceControl; }
            set { _workspaceControl = value; ChildrenChanged(); }
        }

        internal void ChildrenChanged()
        {
            KryptonWorkspaceSequence root = this;
            while (root.ParentSequence != null)
                root = root.ParentSequence;
            root.WorkspaceControl?.Rebuild();
        }
    }

    /// <summary>The children of a sequence: sequences and cells.</summary>
    public class KryptonWorkspaceCollection : Collection<Component>
    {
        private readonly KryptonWorkspaceSequence _owner;

        internal KryptonWorkspaceCollection(KryptonWorkspaceSequence owner)
        {
            _owner = owner;
        }

        public void AddRange(Component[] children)
        {
            foreach (Component child in children)
                Add(child);
        }

        protected override void InsertItem(int index, Component item)
        {
            base.InsertItem(index, item);
            if (item is KryptonWorkspaceSequence)
                ((KryptonWorkspaceSequence)item).ParentSequence = _owner;
            _owner.ChildrenChanged();
        }

        protected override void RemoveItem(int index)
        {
            if (this[index] is KryptonWorkspaceSequence)
                ((KryptonWorkspaceSequence)this[index]).ParentSequence = null;
            base.RemoveItem(index);
            _owner.ChildrenChanged();
        }

        protected override void SetItem(int index, Component item)
        {
            RemoveItem(index);
            InsertItem(index, item);
        }

        protected override void ClearItems()
        {
            while (Count > 0)
                RemoveItem(Count - 1);
        }
    }

    public class KryptonWorkspace : Control, ISupportInitialize
    {
        /// <summary>
        /// Children here are spaced by this many pixels, but the gaps are not separators the user
        /// can drag. In Krypton, dragging a separator resizes the cells and sequences on either
        /// side.
        /// </summary>
        private const int SeparatorWidth = 4;
        private List<KryptonWorkspaceCell> _cells = new List<KryptonWorkspaceCell>();
        private KryptonPage _activePage;
        private bool _initializing;
        private bool _arranging;

        public KryptonWorkspace()
        {
            Root = new KryptonWorkspaceSequence();
            Root.WorkspaceControl = this;
        }

        public KryptonWorkspaceSequence Root { get; }

        public CompactFlags CompactFlags { get; set; }

        public SeparatorStyle SeparatorStyle { get; set; }

        /// <summary>
        /// The value is only stored: this stub shows no maximize button on its cells, unlike
        /// Krypton, which adds one to each cell when this is true.
        /// </summary>
        public bool ShowMaximizeButton { get; set; }

        public PaletteNode StateCommon { get; } = new PaletteNode();

        public event EventHandler<WorkspaceCellEventArgs> WorkspaceCellAdding;

        public event EventHandler CellCountChanged;

        public event EventHandler<ActivePageChangedEventArgs> ActivePageChanged;

        public event EventHandler<KryptonPageEventArgs> CellPageInserting;

        /// <summary>
        /// AfterPageDrag and PageDrop are never raised here, because this stub lets no page be
        /// dragged; Krypton raises them when a page is dragged and dropped.
        /// </summary>
        public event EventHandler<PageDragEndEventArgs> AfterPageDrag;

        public event EventHandler<PageDropEventArgs> PageDrop;

        /// <summary>The cells of the layout tree, in order.</summary>
        internal KryptonWorkspaceCell[] Cells
        {
            get { return _cells.ToArray(); }
        }

        /// <summary>Called after the close button of a cell closed one of its pages.</summary>
        protected virtual void OnPageClosed(KryptonPage page)
        {
        }

        /// <summary>Takes the cells of the layout tree into the workspace and lays them out again.</summary>
        internal void Rebuild()
        {
            if (_initializing)
                return;
            List<KryptonWorkspaceCell> cells = new List<KryptonWorkspaceCell>();
            CollectCells(Root, cells);
            foreach (KryptonWorkspaceCell cell in cells.Where(cell => !_cells.Contains(cell)))
            {
                WorkspaceCellAdding?.Invoke(this, new WorkspaceCellEventArgs(cell));
                cell.SelectedPageChanged += Cell_SelectedPageChanged;
                cell.Enter += Cell_SelectedPageChanged;
                cell.PageClosed = OnPageClosed;
                cell.PageInserted = page => CellPageInserting?.Invoke(this, new KryptonPageEventArgs(page, cell.Pages.IndexOf(page)));
                Controls.Add(cell);
            }
            foreach (KryptonWorkspaceCell cell in _cells.Where(cell => !cells.Contains(cell)))
            {
                cell.SelectedPageChanged -= Cell_SelectedPageChanged;
                cell.Enter -= Cell_SelectedPageChanged;
                cell.PageClosed = null;
                cell.PageInserted = null;
                Controls.Remove(cell);
            }
            bool countChanged = cells.Count != _cells.Count;
            _cells = cells;
            if (countChanged)
                CellCountChanged?.Invoke(this, EventArgs.Empty);
            PerformLayout();
        }

        private static void CollectCells(KryptonWorkspaceSequence sequence, List<KryptonWorkspaceCell> cells)
        {
            foreach (Component child in sequence.Children)
            {
                if (child is KryptonWorkspaceCell)
                    cells.Add((KryptonWorkspaceCell)child);
                else
                    CollectCells((KryptonWorkspaceSequence)child, cells);
            }
        }

        private void Cell_SelectedPageChanged(object sender, EventArgs e)
        {
            KryptonPage page = ((KryptonWorkspaceCell)sender).SelectedPage;
            if (page == _activePage)
                return;
            _activePage = page;
            ActivePageChanged?.Invoke(this, new ActivePageChangedEventArgs(page));
        }

        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            if (_initializing || _arranging)
                return;
            _arranging = true;
            try
            {
                Arrange(Root, DisplayRectangle);
            }
            finally
            {
                _arranging = false;
            }
        }

        private static bool HasVisiblePage(Component child)
        {
            KryptonWorkspaceCell cell = child as KryptonWorkspaceCell;
            if (cell != null)
                return cell.Pages.Any(page => page.Visible);
            return ((KryptonWorkspaceSequence)child).Children.Cast<Component>().Any(HasVisiblePage);
        }

        private static string StarSizeOf(Component child)
        {
            KryptonWorkspaceCell cell = child as KryptonWorkspaceCell;
            return cell != null ? cell.StarSize : ((KryptonWorkspaceSequence)child).StarSize;
        }

        /// <summary>Gives each shown child of the sequence its part of the rectangle, hides the others.</summary>
        private static void Arrange(KryptonWorkspaceSequence sequence, Rectangle bounds)
        {
            bool horizontal = sequence.Orientation == Orientation.Horizontal;
            List<Component> shown = new List<Component>();
            foreach (Component child in sequence.Children)
            {
                if (HasVisiblePage(child))
                    shown.Add(child);
                else
                    Hide(child);
            }
            if (shown.Count == 0)
                return;
            // Each child's size along the sequence: "n*" is a proportional part, "n" a number of pixels.
            double[] stars = new double[shown.Count];
            int[] pixels = new int[shown.Count];
            for (int i = 0; i < shown.Count; i++)
            {
                string[] parts = StarSizeOf(shown[i]).Split(',');
                string part = (horizontal ? parts[0] : parts[parts.Length - 1]).Trim();
                double value;
                if (part.EndsWith("*"))
                    stars[i] = double.TryParse(part.TrimEnd('*'), NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? value : 1;
                else
                    pixels[i] = double.TryParse(part, NumberStyles.Float, CultureInfo.InvariantCulture, out value) ? (int)value : 0;
            }
            int length = horizontal ? bounds.Width : bounds.Height;
            int free = Math.Max(0, length - SeparatorWidth * (shown.Count - 1) - pixels.Sum());
            double starTotal = stars.Sum();
            double starsSoFar = 0;
            int position = horizontal ? bounds.Left : bounds.Top;
            int freeUsed = 0;
            for (int i = 0; i < shown.Count; i++)
            {
                int size = pixels[i];
                if (stars[i] > 0)
                {
                    starsSoFar += stars[i];
                    int freeEnd = (int)Math.Round(free * starsSoFar / starTotal);
                    size = freeEnd - freeUsed;
                    freeUsed = freeEnd;
                }
                Rectangle part = horizontal
                    ? new Rectangle(position, bounds.Top, size, bounds.Height)
                    : new Rectangle(bounds.Left, position, bounds.Width, size);
                KryptonWorkspaceCell cell = shown[i] as KryptonWorkspaceCell;
                if (cell != null)
                {
                    cell.Bounds = part;
                    cell.Visible = true;
                }
                else
                    Arrange((KryptonWorkspaceSequence)shown[i], part);
                position += size + SeparatorWidth;
            }
        }

        private static void Hide(Component child)
        {
            KryptonWorkspaceCell cell = child as KryptonWorkspaceCell;
            if (cell != null)
                cell.Visible = false;
            else
                foreach (Component grandChild in ((KryptonWorkspaceSequence)child).Children)
                    Hide(grandChild);
        }

        void ISupportInitialize.BeginInit()
        {
            _initializing = true;
        }

        void ISupportInitialize.EndInit()
        {
            _initializing = false;
            Rebuild();
        }
    }

    public class WorkspaceCellEventArgs : EventArgs
    {
        public WorkspaceCellEventArgs(KryptonWorkspaceCell cell)
        {
            Cell = cell;
        }

        public KryptonWorkspaceCell Cell { get; }
    }

    /// <summary>
    /// Only the new page is carried here, unlike Krypton's arguments, which also give the page that
    /// was active before.
    /// </summary>
    public class ActivePageChangedEventArgs : EventArgs
    {
        public ActivePageChangedEventArgs(KryptonPage newPage)
        {
            NewPage = newPage;
        }

        public KryptonPage NewPage { get; }
    }
}
