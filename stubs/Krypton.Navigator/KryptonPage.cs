// Stand-in for KryptonPage of the Krypton navigator (ComponentFactory.Krypton.Navigator): a panel that a navigator
// or workspace cell shows as one of its pages. Visible is the page's own visibility (a hidden page has no tab);
// whether it is on screen follows from its navigator's selection.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Navigator
{
    public class KryptonPage : Panel, ISupportInitialize
    {
        private bool _visible = true;
        private string _textTitle = string.Empty;

        public KryptonPage()
        {
            UniqueName = Guid.NewGuid().ToString("N").ToUpperInvariant();
        }

        internal KryptonNavigator Navigator { get; set; }

        public string UniqueName { get; set; }

        public string TextTitle
        {
            get { return _textTitle; }
            set { _textTitle = value ?? string.Empty; Navigator?.RefreshView(); }
        }

        public Size AutoHiddenSlideSize { get; set; }

        public int Flags { get; set; }

        public bool LastVisibleSet { get; set; }

        /// <summary>Whether the page is offered by its navigator (not whether it is on screen).</summary>
        public new bool Visible
        {
            get { return _visible; }
            set
            {
                if (_visible == value)
                    return;
                _visible = value;
                LastVisibleSet = value;
                Navigator?.RefreshView();
            }
        }

        /// <summary>Shows the page, selects it in its navigator and gives it the focus.</summary>
        public new void Select()
        {
            Visible = true;
            if (Navigator != null)
                Navigator.SelectedPage = this;
            base.Select();
        }

        internal void SetOnScreen(bool onScreen)
        {
            base.Visible = onScreen;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            Navigator?.RefreshView();
        }

        void ISupportInitialize.BeginInit()
        {
        }

        void ISupportInitialize.EndInit()
        {
        }
    }
}
