/*
 * Holds a room book, a room area item and a slab position together; the constructor assigns all
 * three, and each stays publicly settable.
 */
namespace ARCHlineReader
{
    class rSlab
    {
        public Geometry.RoomBook rb { get; set; }
        public Geometry.RoomAreaItem rItem { get; set; }
        public Geometry.Slab.SlabPosition pos { get; set; }

        public rSlab(Geometry.RoomBook _rb, Geometry.RoomAreaItem _rItem, Geometry.Slab.SlabPosition _pos)
        {
            rb = _rb;
            rItem = _rItem;
            pos = _pos;
        }
    }
}
