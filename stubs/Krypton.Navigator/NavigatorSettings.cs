// Stand-in for the settings objects of the Krypton navigator (ComponentFactory.Krypton.Navigator): Bar, Button,
// Header and ToolTips of a navigator. Settings that change what is shown refresh the navigator.
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace ComponentFactory.Krypton.Navigator
{
    public class NavigatorBar
    {
        private readonly KryptonNavigator _owner;
        private VisualOrientation _barOrientation = VisualOrientation.Top;
        private MapKryptonPageText _barMapText;

        internal NavigatorBar(KryptonNavigator owner)
        {
            _owner = owner;
        }

        public VisualOrientation BarOrientation
        {
            get { return _barOrientation; }
            set { _barOrientation = value; _owner.RefreshView(); }
        }

        public MapKryptonPageText BarMapText
        {
            get { return _barMapText; }
            set { _barMapText = value; _owner.RefreshView(); }
        }

        /// <summary>
        /// These bar settings are only stored and do not change the tabs here. The tabs are always
        /// plain tool strip buttons without images. In Krypton, they set the bar's images,
        /// animation, height, button and tab styles and item sizing.
        /// </summary>
        public MapKryptonPageImage BarMapImage { get; set; }

        public bool BarAnimation { get; set; }

        public int BarMinimumHeight { get; set; }

        public ButtonStyle CheckButtonStyle { get; set; }

        public TabStyle TabStyle { get; set; }

        public BarItemSizing ItemSizing { get; set; }
    }

    public class NavigatorButton
    {
        private readonly KryptonNavigator _owner;
        private CloseButtonAction _closeButtonAction;
        private ButtonDisplay _closeButtonDisplay;

        internal NavigatorButton(KryptonNavigator owner)
        {
            _owner = owner;
            CloseButton = new ButtonSpecNavClose(owner);
        }

        public CloseButtonAction CloseButtonAction
        {
            get { return _closeButtonAction; }
            set { _closeButtonAction = value; _owner.RefreshView(); }
        }

        public ButtonDisplay CloseButtonDisplay
        {
            get { return _closeButtonDisplay; }
            set { _closeButtonDisplay = value; _owner.RefreshView(); }
        }

        public ButtonSpecNavClose CloseButton { get; }

        public ButtonDisplay ContextButtonDisplay { get; set; }

        public ButtonDisplayLogic ButtonDisplayLogic { get; set; }

        /// <summary>
        /// Nothing in this stub reads these keys. In Krypton, pressing them works the close,
        /// context, next and previous buttons.
        /// </summary>
        public Keys CloseButtonShortcut { get; set; }

        public Keys ContextButtonShortcut { get; set; }

        public Keys NextButtonShortcut { get; set; }

        public Keys PreviousButtonShortcut { get; set; }
    }

    /// <summary>The close button in a navigator's header.</summary>
    public class ButtonSpecNavClose
    {
        private readonly KryptonNavigator _owner;

        internal ButtonSpecNavClose(KryptonNavigator owner)
        {
            _owner = owner;
        }

        public string ToolTipBody
        {
            get { return _owner.CloseToolTip; }
            set { _owner.CloseToolTip = value; }
        }

        public string UniqueName { get; set; }
    }

    public class NavigatorHeader
    {
        private readonly KryptonNavigator _owner;
        private bool _headerVisiblePrimary = true;

        internal NavigatorHeader(KryptonNavigator owner)
        {
            _owner = owner;
            HeaderValuesPrimary = new HeaderValuesMap(owner);
            HeaderValuesSecondary = new HeaderValuesMap(owner);
        }

        public bool HeaderVisiblePrimary
        {
            get { return _headerVisiblePrimary; }
            set { _headerVisiblePrimary = value; _owner.RefreshView(); }
        }

        /// <summary>
        /// Only HeaderVisiblePrimary and the primary MapHeading affect the view here. The secondary
        /// header, the bar position and the header style are stored but never shown, unlike in
        /// Krypton.
        /// </summary>
        public bool HeaderVisibleSecondary { get; set; }

        public VisualOrientation HeaderPositionBar { get; set; }

        public HeaderStyle HeaderStylePrimary { get; set; }

        public HeaderValuesMap HeaderValuesPrimary { get; }

        public HeaderValuesMap HeaderValuesSecondary { get; }
    }

    /// <summary>Which text and image of the selected page a header shows.</summary>
    public class HeaderValuesMap
    {
        private readonly KryptonNavigator _owner;
        private MapKryptonPageText _mapHeading;

        internal HeaderValuesMap(KryptonNavigator owner)
        {
            _owner = owner;
        }

        public MapKryptonPageText MapHeading
        {
            get { return _mapHeading; }
            set { _mapHeading = value; _owner.RefreshView(); }
        }

        public MapKryptonPageImage MapImage { get; set; }
    }

    public class NavigatorToolTips
    {
        public bool AllowButtonSpecToolTips { get; set; }

        public bool AllowPageToolTips { get; set; }
    }
}
