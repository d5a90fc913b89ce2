namespace Geometry
{
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Xml;

    /// <summary>
    /// Nutzflächenbuch
    /// </summary>
    public class RoomBook : Primitive
    {
        private ArrayList mRoomAreaItems;
        private ArrayList mWalls;
        public enum RoomBookTypes { BruttoRoom, NettoRoom };

        /// <summary>
        /// Initializes a new instance of the <see cref="RoomBook"/> class.
        /// </summary>
        public RoomBook()
        {
            this.PrimType = PrimitiveType.RoomBook;
            this.mRoomAreaItems = new ArrayList();
            this.mWalls = new ArrayList();
        }
        /// <summary>
        /// Gibt die Hatch-Farbe an
        /// </summary>
        public Color HatchColor { get; set; }
        /// <summary>
        /// Gibt die SolidColor - Farbe an
        /// </summary>
        public Color SolidColor { get; set; }
        /// <summary>
        /// Gibt die zugehörigen Wände an
        /// </summary>
        public ArrayList CorrespondingWalls
        {
            get { return mWalls; }
            set { mWalls = value; }
        }
        public IEnumerator AreaItemEnumerator
        {
            get { return this.mRoomAreaItems.GetEnumerator(); }
        }


        public ArrayList AreaItems
        {
            get { return this.mRoomAreaItems; }            
        }

        public void AddAreaItem(RoomAreaItem areaItem)
        {
            this.mRoomAreaItems.Add(areaItem);
        }
        public IEnumerator WallsEnumerator
        {
            get { return this.mWalls.GetEnumerator(); }
        }
        public void AddWall(int wallID)
        {
            this.mWalls.Add(wallID);
        }
        public bool HasRoundSegments { get; set; }
        /// <summary>
        /// Gibt das Brutto-RaumVolumen an
        /// </summary>
        public double BruttoVolume { get; set; }
        /// <summary>
        /// Gibt oder setzt den RoomBookTyp (BruttoRoom/NettoRoom) an
        /// </summary>
        public RoomBookTypes RoomBookType { get; set; }
        /// <summary>
        /// Gibt oder setzt die Zone an
        /// </summary>
        public int Zone { get; set; }
        /// <summary>
        /// Gibt den RoomBook im ECO-XML Format zurück
        /// </summary>
        /// <param name="doc">Das XML-Document</param>
        /// <returns>XmlNode</returns>
        public XmlNode ToXML(XmlDocument doc)
        {
            XmlElement mRoom = doc.CreateElement("Room");

            mRoom.SetAttribute("CadID", CadID.ToString());
            mRoom.SetAttribute("Layer", Layer.ToString());
            mRoom.SetAttribute("Floor", this.Floor.ToString());
            mRoom.SetAttribute("Zone", Zone.ToString());
            mRoom.SetAttribute("BruttoArea", EnergyArea.ToString());
            mRoom.SetAttribute("BruttoVolume", this.BruttoVolume.ToString());
            XmlElement uParams = doc.CreateElement("UserParams");
            foreach (UserParameter param in UserParameters)
            {
                uParams.AppendChild(param.ToXML(doc));
            }
            mRoom.AppendChild(uParams);
            return mRoom;
        }
    }
}
