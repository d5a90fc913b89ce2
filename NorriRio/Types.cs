namespace NorriRio
{
    /// <summary>
    /// The grids of the main window whose selection decides what the others show
    /// </summary>
    public enum DataGrids
    {
        Zones, Floors, Rooms, Sets, Mappings
    }

    public static class Area
    {
        /// <summary>
        /// Area types, equal to the IDs of the AreaTypes table
        /// </summary>
        public enum Types
        {
            OuterWall = 1, Slab = 2, Floor = 3, Roofplane = 4, Window = 5, Door = 6, InnerWall = 8
        }
    }

    /// <summary>
    /// Parts of an area name; each value is one digit of the naming convention setting App_AreaNameTag
    /// </summary>
    public enum AreaSplit
    {
        Level = 0, Room = 1, Neighbour = 2, Zone = 3, Set = 4, ConstructionType = 5,
        NeighbourZone = 6, NeighbourLevel = 7, OrientationShort = 8, EnergyLine = 9
    }
}
