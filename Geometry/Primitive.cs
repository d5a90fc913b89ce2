/*
 * Carries one architectural element taken from CAD data: identifiers, floor, room and layer links,
 * dimensions, areas, orientation, user parameters, and geometry from the ADE and Clipper
 * libraries. Subclasses such as Slab set PrimType in their constructors and add their own
 * serialization. Orientation in degrees is turned into a sixteen-point compass label on demand,
 * and Clone yields a shallow copy.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Windows.Media.Media3D;
using ADEWrapper;
using Clipper;

namespace Geometry
{
    // Container class for all kind of architectural objects.
    public class Primitive : ICloneable
    {
        public enum PrimitiveType
        {
            RoomBook,
            Wall,
            Slab,
            Floor,
            RoofPlane,
            Window,
            Door,
            Unknown,
            InnerWall
        }

        /// <summary>
        /// Only the user-parameter and area-item lists are created here. OpeningProfiles, Triangs3D
        /// and the other reference properties stay null until assigned, and -1 in NeighborRoomID
        /// and CadID marks them as not yet set.
        /// </summary>
        public Primitive()
        {
            mUserParameters = new ArrayList();
            mAreaItems = new ArrayList();
            this.NeighborRoomID = -1;			// Is initialized when processing CAD-Data.
            this.CadID = -1;			        // Is initialized when processing CAD-Data.
        }
        public ArrayList AreaItems
        {
            get { return mAreaItems; }
            set { mAreaItems = value; }
        }
        public ArrayList OpeningProfiles
        {
            get;
            set;
        }
        private ArrayList mUserParameters;
        private ArrayList mAreaItems;	//for roombooktypes
        public string UniqueID
        {
            get;
            set;
        }
        public int CadID
        {
            get;
            set;
        }
        public int ParentID 
        {
            get;
            set;
        }   
        public int Floor
        {
            get;
            set;
        }
        public int RoomID
        {
            get;
            set;
        }
        public int NeighborRoomID
        {
            get;
            set;
        }
        public int Layer
        {
            get;
            set;
        }
        public string Name
        {
            get;
            set;
        }
        public string Setname
        {
            get;
            set;
        }
        public PrimitiveType PrimType
        {
            get;
            set;
        }
        public double Length
        {
            get;
            set;
        }
        public double Height
        {
            get;
            set;
        }
        public double Width
        {
            get;
            set;
        }
        public double EnergyArea
        {
            get;
            set;
        }
        public double NettoArea
        {
            get;
            set;
        }
        public double Inclination
        {
            get;
            set;
        }
        public double Orientation
        {
            get;
            set;
        }
        public string OrientationString
        {
            get
            {
                return GetOrientationString(this.Orientation);
            }
        }
        /// <summary>
        /// Enumerates whatever list UserParameters currently holds. Replacing that list through the
        /// setter therefore also changes what AddUserParameter fills and what this property
        /// returns.
        /// </summary>
        public IEnumerator UserParameterEnumerator
        {
            get { return mUserParameters.GetEnumerator(); }
        }

        public void				AddUserParameter(UserParameter param)
        { 
            mUserParameters.Add(param);
        }
        public ArrayList UserParameters
        {
            get { return mUserParameters; }
            set { mUserParameters = value; }
        }

        public ADEProfile Profile { get; set; }
        public ClipperPolygon ClipperPolygon { get; set; }
        public ArrayList Triangs3D { get; set; }
        public Vector3D NormalVector { get; set; }
        public Vector3D TransformVector { get; set; }
        public Point3D ReferencePoint { get; set; }

        #region ICloneable Members

        /// <summary>
        /// MemberwiseClone copies fields only, so the clone shares its ArrayLists, Profile and
        /// ClipperPolygon with the original. A user parameter added to one therefore shows up in
        /// the other.
        /// </summary>
        public object Clone()
        {
            return this.MemberwiseClone();
        }

        #endregion
        /// <summary>
        /// Splits the circle into sixteen 22.5-degree sectors centered on the compass points; for
        /// example, 100 / 22.5 = 4.44 rounds to 4. Math.Round rounds halves to even, so 11.25
        /// degrees gives 0.5 and stays at 0, while 33.75 degrees gives 1.5 and becomes 2.
        /// </summary>
        private string GetOrientationString(double orientation)
        {
            int index = (int)Math.Round(
            orientation / 22.5);
            // Angles just under 360, such as 350 (15.56, rounded to 16), fold back to north. The
            // fold is applied only once, so 720 degrees gives 32, then 16, and falls to the empty
            // default, as do negative angles.
            if (index > 15) index-=16;
            switch (index)
            {
                case 0:
                    return "N";
                case 1:
                    return "NNO";
                case 2:
                    return "NO";
                case 3:
                    return "ONO";
                case 4:
                    return "O";
                case 5:
                    return "OSO";
                case 6:
                    return "SO";
                case 7:
                    return "SSO";
                case 8:
                    return "S";
                case 9:
                    return "SSW";
                case 10:
                    return "SW";
                case 11:
                    return "WSW";
                case 12:
                    return "W";
                case 13:
                    return "WNW";
                case 14:
                    return "NW";
                case 15:
                    return "NNW";
                default: return "";
            }
        }
    }
}
