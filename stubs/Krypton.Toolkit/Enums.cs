// Stand-in for the enumerations of the Krypton toolkit (ComponentFactory.Krypton.Toolkit), which no registry serves.
// Only the values the forms set; "Inherit" is the value of a palette entry nobody set.
using System;

namespace ComponentFactory.Krypton.Toolkit
{
    public enum PaletteModeManager { Office2010Silver, Custom }

    public enum PaletteMode { Office2010Silver }

    public enum PaletteButtonStyle { Inherit, Standalone, LowProfile, ButtonSpec }

    public enum PaletteColorStyle { Inherit, Linear, GlassBottom }

    public enum PaletteImageStyle { Inherit, CenterMiddle, BottomRight, CenterLeft }

    public enum InheritBool { Inherit, True, False }

    [Flags]
    public enum PaletteDrawBorders { Inherit = -1, None = 0, Top = 1, Bottom = 2, Left = 4, Right = 8 }

    public enum PaletteBackStyle { PanelClient, InputControlStandalone }

    public enum PaletteBorderStyle { ControlGroupBox, GroupBoxNoHeading }

    public enum PaletteDragFeedback { Inherit, Square }

    public enum PaletteTrackBarSize { Medium, Small }

    public enum PaletteRelativeAlign { Inherit, Near, Center, Far }

    public enum LabelStyle { NormalControl, ControlRibbonText }

    public enum SeparatorStyle { LowProfile, Custom1 }

    public enum TabStyle { HighProfile, StandardProfile }

    public enum VisualOrientation { Top, Bottom, Left, Right }

    public enum ButtonStyle { Standalone, Alternate, NavigatorStack, BreadCrumb }

    public enum HeaderStyle { Primary }
}
