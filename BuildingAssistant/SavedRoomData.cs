/*
 * Plain record pairing a primitive type with three integers, each defaulting to -1.
 */
namespace NorriRio
{
    class SavedRoomData
    {
        public Geometry.Primitive.PrimitiveType pType;
        public int openingID = -1;
        public int bPartID = -1;
        public int edgeIndex = -1;
    }
}
