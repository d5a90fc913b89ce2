/*
 * Holds one building's floors and a single mixed list of primitives: walls, rooms, roof planes,
 * slabs, windows and doors. Each Add method appends to that one list. Each typed property, such as
 * Walls or Rooms, builds a fresh ArrayList on every read by filtering on PrimType, so changes to a
 * returned list never reach the building. Openings is the one typed property with a setter, which
 * replaces all windows and doors at once. Floors and Primitives, by contrast, return the stored
 * lists themselves.
 */
using System;
using System.Collections;

namespace Geometry
{
    public class Building
    {
        /// <summary>
        /// Floors are kept apart from mPrimitives. GetFloorByIndex matches them by Floor.Index, not
        /// by their position in this list.
        /// </summary>
        private ArrayList mFloors;
        /// <summary>
        /// Every primitive kind shares this list. The filtered properties keep insertion order
        /// within each kind they return.
        /// </summary>
        private ArrayList mPrimitives;

        public Building(string bName)
        {
            Name = bName;
            mFloors = new System.Collections.ArrayList();
            mPrimitives = new System.Collections.ArrayList();
        }

        public string Name { get; set; }
        public int Index { get; set; }
        public bool ImportIt { get; set; }
        public double LevelInc { get; set; }

        public void AddWall(Wall wall)
        {
            mPrimitives.Add(wall);
        }

        public IEnumerator WallEnumerator
        {
            // Enumerates a snapshot, because Walls builds a new list on each read. Walls added
            // after this call are not seen by the enumerator.
            get { return Walls.GetEnumerator(); }
        }

        public ArrayList Walls
        {
            get 
            {
                ArrayList walls = new ArrayList();
                foreach (Primitive item in mPrimitives)
                    if (item.PrimType == Primitive.PrimitiveType.Wall)
                        walls.Add(item);
                return walls;
            }
        }

        public void AddRoom(RoomBook room)
        {
            mPrimitives.Add(room);
        }

        public IEnumerator RoomEnumerator
        {
            get { return Rooms.GetEnumerator(); }
        }

        public ArrayList Rooms
        {
            get
            {
                ArrayList rooms = new ArrayList();
                foreach (Primitive item in mPrimitives)
                    if (item.PrimType == Primitive.PrimitiveType.RoomBook)
                        rooms.Add(item);
                return rooms;
            }
        }


        public void AddRoofPlane(RoofPlane rp)
        {
            mPrimitives.Add(rp);
        }

        public IEnumerator RoofPlaneEnumerator
        {
            get { return RoofPlanes.GetEnumerator(); }
        }
        public ArrayList RoofPlanes
        {
            get
            {
                ArrayList roofPlanes = new ArrayList();
                foreach (Primitive item in mPrimitives)
                    if (item.PrimType == Primitive.PrimitiveType.RoofPlane)
                        roofPlanes.Add(item);
                return roofPlanes;
            }
        }

        public void AddSlab(Slab slab)
        {
            mPrimitives.Add(slab);
        }

        public IEnumerator SlabEnumerator
        {
            get { return Slabs.GetEnumerator(); }
        }
        public ArrayList Slabs
        {
            get
            {
                ArrayList slabs = new ArrayList();
                foreach (Primitive item in mPrimitives)
                    if (item.PrimType == Primitive.PrimitiveType.Slab)
                        slabs.Add(item);
                return slabs;
            }
        }

        public void AddOpening(Opening open)
        {
            mPrimitives.Add(open);
        }

        public IEnumerator OpeningEnumerator
        {
            get { return Openings.GetEnumerator(); }
        }

        public ArrayList Openings
        {
            get { 
                // Windows and doors are collected together, in their relative order within
                // mPrimitives.
                ArrayList Openings = new ArrayList();
                foreach (Primitive item in mPrimitives)
                    if (item.PrimType == Primitive.PrimitiveType.Window || item.PrimType == Primitive.PrimitiveType.Door)
                        Openings.Add(item);
                return Openings;
            }
            // Removal runs from the end so that RemoveAt does not shift indices the loop still has
            // to visit. The new openings are then appended at the end, after every other
            // primitive. A null value throws in the foreach, and items in value are added without
            // checking their PrimType.
            set 
            {
                //Remove all Openings form List
                for (int i = mPrimitives.Count - 1; i >= 0; i--)
                {
                    Primitive prim = (Primitive) mPrimitives[i];
                    if (prim.PrimType == Primitive.PrimitiveType.Window || prim.PrimType == Primitive.PrimitiveType.Door)
                        mPrimitives.RemoveAt(i);
                }
                //Add the given Openings
                foreach (Primitive prim in value)               
                    mPrimitives.Add(prim);                        
                 
            }
        }

        public void AddFloor(Floor floor)
        {
            mFloors.Add(floor);
        }

        public IEnumerator FloorEnumerator
        {
            get { return mFloors.GetEnumerator(); }
        }

        public ArrayList Floors
        {
            get { return mFloors; }
            // Replaces the list wholesale, so later AddFloor calls go into the assigned list.
            set { mFloors = value; }
        }

        /// <summary>
        /// Linear search that returns the first floor whose Index matches, or null if none does.
        /// With duplicate indices, the earliest added floor wins.
        /// </summary>
        public Floor GetFloorByIndex(int Index)
        {
            foreach (Floor f in mFloors)
                if (f.Index == Index)
                    return f;
            return null;
        }

        public void AddPrimitive(Primitive prim)
        {
            mPrimitives.Add(prim);
        }

        public ArrayList Primitives
        {
            // Returns the live list. Primitives added through it directly still show up in the
            // filtered properties.
            get { return mPrimitives; }
        }

        /// <summary>
        /// Same first-match-or-null search as GetFloorByIndex, run by CadID across all primitive
        /// kinds.
        /// </summary>
        public Primitive GetPrimitiveByCadID(int cadID)
        {
            foreach (Primitive prim in mPrimitives)
                if (prim.CadID == cadID)
                    return prim;
            return null;
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
