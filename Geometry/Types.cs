/*
 * Enumerations for a layer's visibility or lock state and for the kinds of primitive, each member
 * given an explicit numeric value.
 */
namespace Geometry
{
    /// <summary>
    /// Layer Status
    /// </summary>
    public enum LayerStatus
    {
        visible = 1,
        hidden = 2,
        locked = 3
    }

    /// <summary>
    /// Primitive Type-Enum
    /// </summary>
    public enum PrimitiveType
    {
        RoomBook = 0,
        Wall = 1,
        Slab = 2,
        Floor = 3,
        RoofPlane = 4,
        Window = 5,
        Door = 6,
        Unknown = 7
    }
}
