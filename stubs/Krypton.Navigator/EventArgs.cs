// Stand-in for the event arguments of the Krypton navigator (ComponentFactory.Krypton.Navigator).
using System;

namespace ComponentFactory.Krypton.Navigator
{
    public class KryptonPageEventArgs : EventArgs
    {
        public KryptonPageEventArgs(KryptonPage page, int index)
        {
            Item = page;
            Index = index;
        }

        public KryptonPage Item { get; }

        public int Index { get; }
    }

    /// <summary>Raised before a page is closed; the handler may change what closing does.</summary>
    public class CloseActionEventArgs : KryptonPageEventArgs
    {
        public CloseActionEventArgs(KryptonPage page, int index, CloseButtonAction action)
            : base(page, index)
        {
            Action = action;
        }

        public CloseButtonAction Action { get; set; }
    }

    /// <summary>Pages are not dragged in this stand-in; the type is only passed on by the handlers.</summary>
    public class PageDragEndEventArgs : EventArgs
    {
    }

    /// <summary>Pages are not dropped in this stand-in; the type is only passed on by the handlers.</summary>
    public class PageDropEventArgs : EventArgs
    {
    }
}
