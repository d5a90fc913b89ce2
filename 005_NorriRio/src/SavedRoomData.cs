namespace NorriRio
{
    class SavedRoomData
    {
        public PrimitiveType pType;
        public int openingID = -1;
        public int bPartID = -1;
        public int edgeIndex = -1;
    }
}
