/*
 * A piece of a CAD wall with its polygon, length and start position; sorting puts pieces in order
 * of start position.
 */
using System;

namespace ARCHlineReader
{
    class WallPart : IComparable
    {
        public Geometry.Wall cadWall { get; set; }
        public Clipper.ClipperPolygon polygon { get; set; }
        public double length { get; set; }
        public double startPosition { get; set; }

        public int CompareTo(object o)
        {
            // Objects that are not wall pieces compare as equal.
            if (o is WallPart)
                return this.startPosition.CompareTo(((WallPart)o).startPosition);
            else
                return 0;
        }
    }

}
