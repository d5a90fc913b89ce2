using System;

namespace NorriRio
{
    /// <summary>
    /// Events sent between the parts of the program (main window, building assistant, Globals)
    /// </summary>
    public enum EcoDBEvent
    {
        AppSettingsChanged,
        SetRoomBook,
        DisableInternalViewUpdate,
        EnableInternalViewUpdate,
        ShowProjectSettings,
        AutoSave,
        GeoDataChanged,
        DrawingMustBeStored,
        RoomLinksModified,
        // the building assistant sends these names for the main window's SetRoomBook / ShowProjectSettings
        ShowRoom = SetRoomBook,
        EditProjectSettings = ShowProjectSettings
    }

    public class EcoDBEventArgs : EventArgs
    {
        public EcoDBEvent eventType;
        public string eventValue;

        public EcoDBEventArgs(EcoDBEvent type)
            : this(type, null)
        {
        }

        public EcoDBEventArgs(EcoDBEvent type, string value)
        {
            eventType = type;
            eventValue = value;
        }
    }

    public delegate void EcoDBEventHandler(object sender, EcoDBEventArgs e);

    public class ProgressEventArgs : EventArgs
    {
        public int pos;
        public int max;
        public string progressText;

        public ProgressEventArgs(int pos, int max, string progressText)
        {
            this.pos = pos;
            this.max = max;
            this.progressText = progressText;
        }
    }

    public delegate void ProgressEventHandler(object sender, ProgressEventArgs e);

    /// <summary>
    /// Features a licence enables
    /// </summary>
    public enum ecolineFeatures
    {
        BuildingAssistant,
        ADD_WALLS
    }

    /// <summary>
    /// Type of a dragged building part; the values are the AreaTypeIDs of the areas it fits
    /// (1 outer wall, 2 slab, 3 floor, 4 roof plane, 5 window, 6 door, 8 inner wall).
    /// The upper-case names are the pairs the main window swaps when it maps parts.
    /// </summary>
    public enum PrimitiveType
    {
        Any = -1,
        Wall_Ext = 1,
        FLOOR = 1,
        WALL = 2,
        Floor = 3,
        ROOF = 3,
        APERTURE = 3,
        Roof = 4,
        Window = 5,
        OPENING = 5,
        Door = 6,
        DOOR = 6,
        Wall_Int = 8,
        ATTIC = 8
    }
}
