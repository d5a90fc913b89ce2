// Stand-in for the palette classes of the Krypton toolkit (ComponentFactory.Krypton.Toolkit): KryptonPalette,
// KryptonManager and the palette entries of the controls. A palette keeps every value set on it, so the code can read
// colours back (the grids read GridStyles.GridCommon...Color1). All entries share one node class: a node returns
// its sub-nodes by name and keeps its values; no two entries use one name both as node and as value.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public class PaletteNode
    {
        private readonly Dictionary<string, PaletteNode> _nodes = new Dictionary<string, PaletteNode>();

        /// <summary>
        /// Each name gets its sub-node on first access, and later reads return the same node.
        /// Values set through a chain such as GridStyles.GridCommon.StateCommon are therefore kept
        /// and can be read back through the same chain.
        /// </summary>
        private PaletteNode Node(string name)
        {
            PaletteNode node;
            if (!_nodes.TryGetValue(name, out node))
            {
                node = new PaletteNode();
                _nodes.Add(name, node);
            }
            return node;
        }

        public PaletteNode Back => Node("Back");
        public PaletteNode Background => Node("Background");
        public PaletteNode Border => Node("Border");
        public PaletteNode Button => Node("Button");
        public PaletteNode ButtonButtonSpec => Node("ButtonButtonSpec");
        public PaletteNode ButtonLowProfile => Node("ButtonLowProfile");
        public PaletteNode ButtonSpecs => Node("ButtonSpecs");
        public PaletteNode ButtonStandalone => Node("ButtonStandalone");
        public PaletteNode ButtonStyles => Node("ButtonStyles");
        public PaletteNode CheckBox => Node("CheckBox");
        public PaletteNode Close => Node("Close");
        public PaletteNode Common => Node("Common");
        public PaletteNode Content => Node("Content");
        public PaletteNode ContextMenu => Node("ContextMenu");
        public PaletteNode ControlCommon => Node("ControlCommon");
        public PaletteNode ControlOuter => Node("ControlOuter");
        public PaletteNode ControlStyles => Node("ControlStyles");
        public PaletteNode DataCell => Node("DataCell");
        public PaletteNode DragDrop => Node("DragDrop");
        public PaletteNode FormClose => Node("FormClose");
        public PaletteNode FormCommon => Node("FormCommon");
        public PaletteNode FormMax => Node("FormMax");
        public PaletteNode FormMin => Node("FormMin");
        public PaletteNode FormRestore => Node("FormRestore");
        public PaletteNode FormStyles => Node("FormStyles");
        public PaletteNode GridCommon => Node("GridCommon");
        public PaletteNode GridStyles => Node("GridStyles");
        public PaletteNode Grip => Node("Grip");
        public PaletteNode HeaderColumn => Node("HeaderColumn");
        public PaletteNode HeaderForm => Node("HeaderForm");
        public PaletteNode HeaderGroup => Node("HeaderGroup");
        public PaletteNode HeaderPrimary => Node("HeaderPrimary");
        public PaletteNode HeaderRow => Node("HeaderRow");
        public PaletteNode HeaderSecondary => Node("HeaderSecondary");
        public PaletteNode HeaderStyles => Node("HeaderStyles");
        public PaletteNode Images => Node("Images");
        public PaletteNode InputControlStandalone => Node("InputControlStandalone");
        public PaletteNode InputControlStyles => Node("InputControlStyles");
        public PaletteNode LongText => Node("LongText");
        public PaletteNode Menu => Node("Menu");
        public PaletteNode MenuStrip => Node("MenuStrip");
        public PaletteNode OverrideDefault => Node("OverrideDefault");
        public PaletteNode OverrideFocus => Node("OverrideFocus");
        public PaletteNode PanelClient => Node("PanelClient");
        public PaletteNode PanelCustom1 => Node("PanelCustom1");
        public PaletteNode PanelStyles => Node("PanelStyles");
        public PaletteNode Position => Node("Position");
        public PaletteNode RadioButton => Node("RadioButton");
        public PaletteNode Separator => Node("Separator");
        public PaletteNode SeparatorCustom1 => Node("SeparatorCustom1");
        public PaletteNode SeparatorStyles => Node("SeparatorStyles");
        public PaletteNode ShortText => Node("ShortText");
        public PaletteNode StateActive => Node("StateActive");
        public PaletteNode StateCheckedNormal => Node("StateCheckedNormal");
        public PaletteNode StateCheckedPressed => Node("StateCheckedPressed");
        public PaletteNode StateCheckedTracking => Node("StateCheckedTracking");
        public PaletteNode StateCommon => Node("StateCommon");
        public PaletteNode StateDisabled => Node("StateDisabled");
        public PaletteNode StateNormal => Node("StateNormal");
        public PaletteNode StatePressed => Node("StatePressed");
        public PaletteNode StateSelected => Node("StateSelected");
        public PaletteNode StateTracking => Node("StateTracking");
        public PaletteNode StatusStrip => Node("StatusStrip");
        public PaletteNode TabHighProfile => Node("TabHighProfile");
        public PaletteNode TabLowProfile => Node("TabLowProfile");
        public PaletteNode TabStandardProfile => Node("TabStandardProfile");
        public PaletteNode TabStyles => Node("TabStyles");
        public PaletteNode ToolMenuStatus => Node("ToolMenuStatus");
        public PaletteNode ToolStrip => Node("ToolStrip");
        public PaletteNode TrackBar => Node("TrackBar");

        public Color Color1 { get; set; }
        public Color Color2 { get; set; }
        public Color Color3 { get; set; }
        public Color Color4 { get; set; }
        public Color Color5 { get; set; }
        public Color DropDockActive { get; set; }
        public Color ButtonCheckedGradientBegin { get; set; }
        public Color ButtonCheckedGradientEnd { get; set; }
        public Color ButtonCheckedGradientMiddle { get; set; }
        public Color ButtonCheckedHighlightBorder { get; set; }
        public Color ButtonPressedBorder { get; set; }
        public Color ButtonPressedGradientBegin { get; set; }
        public Color ButtonPressedGradientEnd { get; set; }
        public Color ButtonPressedGradientMiddle { get; set; }
        public Color ButtonPressedHighlightBorder { get; set; }
        public Color ButtonSelectedBorder { get; set; }
        public Color ButtonSelectedGradientBegin { get; set; }
        public Color ButtonSelectedGradientEnd { get; set; }
        public Color ButtonSelectedGradientMiddle { get; set; }
        public Color ButtonSelectedHighlightBorder { get; set; }
        public Color CheckBackground { get; set; }
        public Color CheckPressedBackground { get; set; }
        public Color CheckSelectedBackground { get; set; }
        public Color GripDark { get; set; }
        public Color GripLight { get; set; }
        public Color MenuBorder { get; set; }
        public Color MenuItemBorder { get; set; }
        public Color MenuItemPressedGradientBegin { get; set; }
        public Color MenuItemPressedGradientEnd { get; set; }
        public Color MenuItemPressedGradientMiddle { get; set; }
        public Color MenuItemSelected { get; set; }
        public Color MenuItemSelectedGradientBegin { get; set; }
        public Color MenuItemSelectedGradientEnd { get; set; }
        public Color MenuStripGradientBegin { get; set; }
        public Color MenuStripGradientEnd { get; set; }
        public Color SeparatorDark { get; set; }
        public Color SeparatorLight { get; set; }
        public Color StatusStripGradientBegin { get; set; }
        public Color StatusStripGradientEnd { get; set; }
        public Color ToolStripBorder { get; set; }
        public Color ToolStripContentPanelGradientBegin { get; set; }
        public Color ToolStripContentPanelGradientEnd { get; set; }
        public Color ToolStripDropDownBackground { get; set; }
        public Color ToolStripGradientBegin { get; set; }
        public Color ToolStripGradientEnd { get; set; }
        public Color ToolStripGradientMiddle { get; set; }
        public Color ToolStripPanelGradientBegin { get; set; }
        public Color ToolStripPanelGradientEnd { get; set; }
        public Image Image { get; set; }
        public Image CheckedDisabled { get; set; }
        public Image CheckedNormal { get; set; }
        public Image CheckedPressed { get; set; }
        public Image CheckedTracking { get; set; }
        public Image IndeterminateDisabled { get; set; }
        public Image IndeterminateNormal { get; set; }
        public Image IndeterminatePressed { get; set; }
        public Image IndeterminateTracking { get; set; }
        public Image UncheckedDisabled { get; set; }
        public Image UncheckedNormal { get; set; }
        public Image UncheckedPressed { get; set; }
        public Image UncheckedTracking { get; set; }
        public PaletteColorStyle ColorStyle { get; set; }
        public InheritBool Draw { get; set; }
        public InheritBool MultiLine { get; set; }
        public PaletteDrawBorders DrawBorders { get; set; } = PaletteDrawBorders.Inherit;
        public int Rounding { get; set; }
        public int Width { get; set; }
        public PaletteImageStyle ImageStyle { get; set; }
        public Padding Padding { get; set; }
        public Padding PrimaryHeaderPadding { get; set; }
        public PaletteBackStyle BackStyle { get; set; }
        public PaletteButtonStyle Style { get; set; }
        public PaletteDragFeedback Feedback { get; set; }
        public PaletteRelativeAlign TextH { get; set; }
    }

    /// <summary>
    /// A palette here only stores what is set on it: no control draws with it, and it takes effect
    /// only where stub code reads a value back, such as KryptonLabel using
    /// StateCommon.ShortText.Color1 as its text colour. In the toolkit, a palette restyles the
    /// controls it is assigned to.
    /// </summary>
    public class KryptonPalette : Component
    {
        private readonly PaletteNode _root = new PaletteNode();

        public KryptonPalette()
        {
        }

        public KryptonPalette(IContainer container)
        {
            container.Add(this);
        }

        /// <summary>
        /// Stored only: this stub inherits nothing from a base palette, so a value never set reads
        /// as its default (Color.Empty, null, zero or the enum's first member). The toolkit's
        /// palette, by contrast, takes unset values from the palette that this mode names.
        /// </summary>
        public PaletteMode BasePaletteMode { get; set; }

        public PaletteNode ButtonSpecs => _root.ButtonSpecs;
        public PaletteNode ButtonStyles => _root.ButtonStyles;
        public PaletteNode ContextMenu => _root.ContextMenu;
        public PaletteNode ControlStyles => _root.ControlStyles;
        public PaletteNode DragDrop => _root.DragDrop;
        public PaletteNode FormStyles => _root.FormStyles;
        public PaletteNode GridStyles => _root.GridStyles;
        public PaletteNode HeaderGroup => _root.HeaderGroup;
        public PaletteNode HeaderStyles => _root.HeaderStyles;
        public PaletteNode Images => _root.Images;
        public PaletteNode InputControlStyles => _root.InputControlStyles;
        public PaletteNode PanelStyles => _root.PanelStyles;
        public PaletteNode SeparatorStyles => _root.SeparatorStyles;
        public PaletteNode TabStyles => _root.TabStyles;
        public PaletteNode ToolMenuStatus => _root.ToolMenuStatus;
        public PaletteNode TrackBar => _root.TrackBar;
    }
}
