// Stand-in for KryptonNavigator of the Krypton navigator (ComponentFactory.Krypton.Navigator), the base of the
// workspace cells and dockable navigators: shows the selected page, a header with its title and a close button,
// and a bar of tabs to select among the visible pages.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace ComponentFactory.Krypton.Navigator
{
    public class KryptonNavigator : Control, ISupportInitialize
    {
        private readonly Panel _content = new Panel { Dock = DockStyle.Fill };
        private readonly ToolStrip _bar = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Bottom };
        private readonly ToolStrip _header = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.Top };
        private readonly ToolStripLabel _heading = new ToolStripLabel();
        private readonly ToolStripButton _close = new ToolStripButton("\u00D7") { Alignment = ToolStripItemAlignment.Right };
        private NavigatorMode _navigatorMode;
        private KryptonPage _selectedPage;
        private bool _initializing;

        public KryptonNavigator()
        {
            Pages = new KryptonPageCollection(this);
            Bar = new NavigatorBar(this);
            Button = new NavigatorButton(this);
            Header = new NavigatorHeader(this);
            _header.Items.AddRange(new ToolStripItem[] { _heading, _close });
            _close.Click += (sender, e) => ClosePage(_selectedPage);
            Controls.Add(_content);
            Controls.Add(_bar);
            Controls.Add(_header);
        }

        public KryptonPageCollection Pages { get; }

        public NavigatorBar Bar { get; }

        public NavigatorButton Button { get; }

        public NavigatorHeader Header { get; }

        /// <summary>
        /// ToolTips, AllowPageDrag and AllowTabFocus are only stored; nothing in this stub reads
        /// them. In Krypton, these settings decide whether tool tips show, whether the user can
        /// drag pages and whether tabs can take the focus.
        /// </summary>
        public NavigatorToolTips ToolTips { get; } = new NavigatorToolTips();

        public bool AllowPageDrag { get; set; }

        public bool AllowTabFocus { get; set; }

        public NavigatorMode NavigatorMode
        {
            get { return _navigatorMode; }
            set { _navigatorMode = value; RefreshView(); }
        }

        public KryptonPage SelectedPage
        {
            get { return _selectedPage; }
            set
            {
                if (value == _selectedPage || (value != null && (!Pages.Contains(value) || !value.Visible)))
                    return;
                _selectedPage = value;
                RefreshView();
                SelectedPageChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public int SelectedIndex
        {
            get { return _selectedPage == null ? -1 : Pages.IndexOf(_selectedPage); }
            set { SelectedPage = value >= 0 && value < Pages.Count ? Pages[value] : null; }
        }

        public event EventHandler SelectedPageChanged;

        public event EventHandler<CloseActionEventArgs> CloseAction;

        internal string CloseToolTip
        {
            get { return _close.ToolTipText; }
            set { _close.ToolTipText = value; }
        }

        /// <summary>Called after a page was closed with the close button.</summary>
        internal Action<KryptonPage> PageClosed;

        /// <summary>Called after a page was added to the pages.</summary>
        internal Action<KryptonPage> PageInserted;

        internal void ClosePage(KryptonPage page)
        {
            if (page == null)
                return;
            CloseActionEventArgs e = new CloseActionEventArgs(page, Pages.IndexOf(page), Button.CloseButtonAction);
            CloseAction?.Invoke(this, e);
            if (e.Action == CloseButtonAction.None)
                return;
            page.Visible = false;
            PageClosed?.Invoke(page);
        }

        internal void OnPageAdded(KryptonPage page)
        {
            page.Navigator = this;
            page.Dock = DockStyle.Fill;
            page.SetOnScreen(false);
            _content.Controls.Add(page);
            RefreshView();
            PageInserted?.Invoke(page);
        }

        internal void OnPageRemoved(KryptonPage page)
        {
            page.Navigator = null;
            _content.Controls.Remove(page);
            RefreshView();
        }

        /// <summary>Brings header, tabs and the page on screen in line with pages, selection and settings.</summary>
        internal void RefreshView()
        {
            if (_initializing)
                return;
            KryptonPage[] visiblePages = Pages.Where(page => page.Visible).ToArray();
            if (_selectedPage == null || !visiblePages.Contains(_selectedPage))
            {
                KryptonPage previous = _selectedPage;
                _selectedPage = visiblePages.FirstOrDefault();
                if (_selectedPage != previous)
                    SelectedPageChanged?.Invoke(this, EventArgs.Empty);
            }
            foreach (KryptonPage page in Pages)
                page.SetOnScreen(page == _selectedPage);

            bool headerMode = _navigatorMode == NavigatorMode.HeaderGroup || _navigatorMode == NavigatorMode.HeaderGroupTab;
            _header.Visible = headerMode && Header.HeaderVisiblePrimary;
            _heading.Text = _selectedPage == null ? string.Empty : TextOf(_selectedPage, Header.HeaderValuesPrimary.MapHeading);
            _close.Visible = _selectedPage != null && Button.CloseButtonDisplay != ButtonDisplay.Hide
                && Button.CloseButtonAction != CloseButtonAction.None;

            ToolStripItem[] oldTabs = new ToolStripItem[_bar.Items.Count];
            _bar.Items.CopyTo(oldTabs, 0);
            _bar.Items.Clear();
            foreach (ToolStripItem oldTab in oldTabs)
                oldTab.Dispose();
            foreach (KryptonPage page in visiblePages)
            {
                // Pages have no images here, so a bar that maps no text shows the title.
                string text = TextOf(page, Bar.BarMapText);
                ToolStripButton tab = new ToolStripButton(text.Length == 0 ? TextOf(page, MapKryptonPageText.TextTitle) : text);
                tab.Checked = page == _selectedPage;
                tab.Click += (sender, e) => SelectedPage = page;
                _bar.Items.Add(tab);
            }
            _bar.Visible = _navigatorMode != NavigatorMode.Panel
                && (_navigatorMode == NavigatorMode.HeaderGroupTab || visiblePages.Length > 1);
            _bar.Dock = Bar.BarOrientation == VisualOrientation.Top ? DockStyle.Top
                : Bar.BarOrientation == VisualOrientation.Left ? DockStyle.Left
                : Bar.BarOrientation == VisualOrientation.Right ? DockStyle.Right : DockStyle.Bottom;
            _bar.LayoutStyle = _bar.Dock == DockStyle.Left || _bar.Dock == DockStyle.Right
                ? ToolStripLayoutStyle.VerticalStackWithOverflow : ToolStripLayoutStyle.HorizontalStackWithOverflow;
            // A workspace shows a cell only while it has a visible page.
            Parent?.PerformLayout();
        }

        private static string TextOf(KryptonPage page, MapKryptonPageText map)
        {
            switch (map)
            {
                case MapKryptonPageText.None:
                    return string.Empty;
                case MapKryptonPageText.Text:
                    return page.Text;
                default:
                    return string.IsNullOrEmpty(page.TextTitle) ? page.Text : page.TextTitle;
            }
        }

        void ISupportInitialize.BeginInit()
        {
            _initializing = true;
        }

        void ISupportInitialize.EndInit()
        {
            _initializing = false;
            RefreshView();
        }
    }

    public class KryptonPageCollection : Collection<KryptonPage>
    {
        private readonly KryptonNavigator _owner;

        internal KryptonPageCollection(KryptonNavigator owner)
        {
            _owner = owner;
        }

        public void AddRange(KryptonPage[] pages)
        {
            foreach (KryptonPage page in pages)
                Add(page);
        }

        protected override void InsertItem(int index, KryptonPage item)
        {
            base.InsertItem(index, item);
            _owner.OnPageAdded(item);
        }

        protected override void RemoveItem(int index)
        {
            KryptonPage page = this[index];
            base.RemoveItem(index);
            _owner.OnPageRemoved(page);
        }

        protected override void SetItem(int index, KryptonPage item)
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
}
