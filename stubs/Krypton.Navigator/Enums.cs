// Stand-in for the enumerations of the Krypton navigator (ComponentFactory.Krypton.Navigator), which no registry serves.
namespace ComponentFactory.Krypton.Navigator
{
    /// <summary>Which text of a page a header or tab shows.</summary>
    public enum MapKryptonPageText { TextTitle, Text, None }

    public enum MapKryptonPageImage { Small, SmallMedium, None }

    /// <summary>HeaderGroup: a header over the page; HeaderGroupTab: header and tabs; Group: tabs; Panel: the page alone.</summary>
    public enum NavigatorMode { HeaderGroup, HeaderGroupTab, Group, Panel }

    public enum ButtonDisplay { Logic, Hide }

    public enum ButtonDisplayLogic { Context, None }

    public enum CloseButtonAction { HidePage, None }

    public enum BarItemSizing { Individual, SameWidthAndHeight }
}
