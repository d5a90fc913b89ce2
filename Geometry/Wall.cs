/*
 * Models a wall: two side profiles with their lengths, its widths, heights and endpoints, and four
 * lists. Laminates are stored as Laminate objects, while doors, windows and neighboring walls are
 * stored as integer IDs. ToXML writes the wall's identity, layer, floor, orientation and areas,
 * with nested Laminates and UserParams elements. The door, window and neighbor lists and the
 * geometry are not exported.
 */
using System.Collections.Generic;
using System.Windows.Media.Media3D;

using System.Xml;
using Clipper;

namespace Geometry
{
    public class Wall : Primitive
    {
        /// <summary>
        /// Wall layers in insertion order; ToXML writes them in this order.
        /// </summary>
        private System.Collections.ArrayList mLaminates;
        /// <summary>
        /// Holds boxed int IDs from AddDoor, not Opening objects. The Doors setter swaps the whole
        /// list.
        /// </summary>
        private System.Collections.ArrayList mDoors;
        private System.Collections.ArrayList mWindows;
        private System.Collections.ArrayList mNeighborWalls;

        public Wall()
        {
            PrimType = PrimitiveType.Wall;
            mLaminates = new System.Collections.ArrayList();
            mDoors = new System.Collections.ArrayList();
            mWindows = new System.Collections.ArrayList();
            mNeighborWalls = new System.Collections.ArrayList();
        }

        public bool IsWallRound { get; set; }

        public double Direction { get; set; }
        /// <summary>
        /// Turns Direction back by 90 degrees and adds 360 while the result is negative. Direction
        /// 100 gives 10, and -200 gives -290 and then 70. Only negative results are corrected, so
        /// inputs of 450 or more stay at 360 or above.
        /// </summary>
        public double NormalDirection
        {
            get
            {
                double norm = Direction - 90d;
                while (norm < 0)
                    norm += 360d;
                return norm;
            }
        }

        public ClipperPolygon Side1Profile { get; set; } //AB
        public ClipperPolygon Side2Profile { get; set; } //CD

        public double Length1 { get; set; } //AB
        public double Length2 { get; set; } //CD

        /// <summary>
        /// Total wall width
        /// </summary>
        public double TotalWidth { get; set; }

        /// <summary>
        /// Value is used for width calculations. For calcualtions with irregular height 
        /// values should be based on average height
        /// </summary>
        public double AvgWidth { get; set; }

        /// <summary>
        /// Average wall height - base wall height + average roof height
        /// </summary>
        public double AvgHeight { get; set; }
        /// <summary>
        /// Base height of the wall
        /// </summary>
        public double BaseHeight { get; set; }

        public Point3D StartPoint { get; set; }
        public Point3D EndPoint { get; set; }

        public System.Collections.IEnumerator LaminatesEnumerator
        {
            get { return mLaminates.GetEnumerator(); }
        }

        public void AddLaminate(Laminate lam)
        {
            mLaminates.Add(lam);
        }

        /// <summary>
        /// The getter returns the live list. Assigning a new list also changes what AddLaminate,
        /// LaminatesEnumerator and ToXML use from then on.
        /// </summary>
        public System.Collections.ArrayList Laminates
        {
            get { return mLaminates; }
            set { mLaminates = value; }
        }

        public System.Collections.IEnumerator DoorsEnumerator
        {
            get { return mDoors.GetEnumerator(); }
        }

        /// <summary>
        /// Appends the opening ID as given; duplicates are not checked.
        /// </summary>
        public void AddDoor(int openID)
        {
            mDoors.Add(openID);
        }

        public System.Collections.ArrayList Doors
        {
            get { return mDoors; }
            set { mDoors = value; }
        }

        public System.Collections.IEnumerator WindowsEnumerator
        {
            get { return mWindows.GetEnumerator(); }
        }

        public void AddWindow(int openID)
        {
            mWindows.Add(openID);
        }

        public System.Collections.ArrayList Windows
        {
            get { return mWindows; }
            set { mWindows = value; }
        }

        /// <summary>
        /// Neighbor IDs are appended without any check for duplicates.
        /// </summary>
        public void AddNeighborWall(int neighborID)
        {
            mNeighborWalls.Add(neighborID);
        }

        public System.Collections.IEnumerator NeighborWallsEnumerator
        {
            get { return mNeighborWalls.GetEnumerator(); }
        }

        public System.Collections.ArrayList NeighborWalls
        {
            get { return mNeighborWalls; }
            set { mNeighborWalls = value; }
        }

        /// <summary>
        /// Attributes come from inherited Primitive values. EnergyArea is exported as BruttoArea,
        /// next to NettoArea.
        /// </summary>
        public XmlNode ToXML(XmlDocument doc)
        {
            XmlElement wNode = doc.CreateElement("Wall");
            wNode.SetAttribute("RoomID", RoomID.ToString());
            wNode.SetAttribute("UniqueID", this.UniqueID);
            wNode.SetAttribute("Layer", this.Layer.ToString());
            wNode.SetAttribute("Floor", this.Floor.ToString());
            wNode.SetAttribute("Orientation", this.Orientation.ToString());
            wNode.SetAttribute("OrientationString", this.OrientationString);
            wNode.SetAttribute("BruttoArea", this.EnergyArea.ToString());
            wNode.SetAttribute("NettoArea", this.NettoArea.ToString());

            // add all laminates
            XmlElement lNode = doc.CreateElement("Laminates");
            // Each laminate element carries only its name, ID and width. The Laminates element is
            // still appended when the list is empty.
            foreach (Laminate lam in this.Laminates)
                lNode.AppendChild(lam.ToXML(doc));
            wNode.AppendChild(lNode);

            // add all user params
            XmlElement uNode = doc.CreateElement("UserParams");
            // UserParams is appended even when it is empty, as in Opening.ToXML.
            foreach (UserParameter up in this.UserParameters)
                uNode.AppendChild(up.ToXML(doc));
            wNode.AppendChild(uNode);

            return wNode;
        }

    }
}
