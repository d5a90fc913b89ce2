/*
 * Represents a window or a door set in a wall; the constructor flag chooses which. ToXML writes a
 * Window or Door element from the inherited Primitive data and the wall references. ArchHeight and
 * ArchWidth are reduced by ExtIntDiff according to the shoulder flags. User parameters are nested
 * as a UserParams element.
 */
using System.Windows.Media.Media3D;

using System.Xml;

namespace Geometry
{
    public class Opening : Primitive
    {
        /// <summary>
        /// The kind is set only here. ToXML treats any PrimType other than Window as a door.
        /// </summary>
        public Opening(bool isWindow)
            : base()
        {
            if (isWindow)
                PrimType = PrimitiveType.Window;
            else
                PrimType = PrimitiveType.Door;
        }

        public int WallID { get; set; }
        public string UniqueWallID { get; set; }
		public bool IsRoofWindow {get; set;} 
        public int OpeningDirection { get; set; }
        public int DoorType { get; set; }
        public bool IsShoulderTop { get; set; }
        public bool IsShoulderAround { get; set; }
        /// <summary>
        /// ToXML subtracts this once or twice from Height and Length to get ArchHeight and
        /// ArchWidth.
        /// </summary>
        public double ExtIntDiff { get; set; }
        public double WallDistance { get; set; }
		public bool PositionFromEnd { get; set; } // Startposition (false) or Endposition (true)
        public double ParapetHeight { get; set; }

        public Point3D HotSpot0 { get; set; }
        public Point3D HotSpot1 { get; set; }
        public Point3D HotSpot2 { get; set; }
        public Point3D HotSpot3 { get; set; }

        public XmlNode ToXML(XmlDocument doc)
        {
			
            XmlElement xNode;
            if(this.PrimType == PrimitiveType.Window)
                xNode = doc.CreateElement("Window");
            else
                xNode = doc.CreateElement("Door");

            xNode.SetAttribute("WallID", WallID.ToString());
            xNode.SetAttribute("UniqueWallID", this.UniqueWallID);
            xNode.SetAttribute("CadID", this.CadID.ToString());
            xNode.SetAttribute("Layer", this.Layer.ToString());
            xNode.SetAttribute("Floor", this.Floor.ToString());
            xNode.SetAttribute("SetName", this.Setname);
            xNode.SetAttribute("Orientation", this.Orientation.ToString());
            xNode.SetAttribute("OrientationString", this.OrientationString);
            // EnergyArea is exported under the attribute name BruttoArea.
            xNode.SetAttribute("BruttoArea", this.EnergyArea.ToString());
            xNode.SetAttribute("Height", this.Height.ToString());
			// Top-only shoulders remove one ExtIntDiff, and an all-around shoulder removes two.
			// For example, Height 2.10 with ExtIntDiff 0.05 gives 2.05 or 2.00. The else-if means
			// IsShoulderAround decides whenever it is set, whatever IsShoulderTop holds.
			if (this.IsShoulderTop && !this.IsShoulderAround)
                xNode.SetAttribute("ArchHeight", ((this.Height - this.ExtIntDiff)).ToString());
            else if (this.IsShoulderAround)
                xNode.SetAttribute("ArchHeight", ((this.Height - 2 * this.ExtIntDiff)).ToString());

			else
                xNode.SetAttribute("ArchHeight", this.Height.ToString());
            // The exported Width is the inherited Length.
            xNode.SetAttribute("Width", this.Length.ToString());
            // Only an all-around shoulder narrows the width. Length 1.00 with ExtIntDiff 0.05
            // gives 0.90, and IsShoulderTop alone leaves it at 1.00.
            if (this.IsShoulderAround)
                xNode.SetAttribute("ArchWidth", ((this.Length - 2 * this.ExtIntDiff)).ToString());
			else
                xNode.SetAttribute("ArchWidth", this.Length.ToString());
            xNode.SetAttribute("Name", this.Name);
            xNode.SetAttribute("isRoofWindow", this.IsRoofWindow.ToString());
            // add all user params
            XmlElement uNode = doc.CreateElement("UserParams");
            // The UserParams element is appended even when there are no parameters, leaving it
            // empty.
            foreach (UserParameter up in this.UserParameters)
                uNode.AppendChild(up.ToXML(doc));
            xNode.AppendChild(uNode);

            return xNode;
        }

    }
}
