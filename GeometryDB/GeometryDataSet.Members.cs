using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using System.Windows.Media.Media3D;

namespace GeometryDB
{
    /// <summary>
    /// Look-ups, find-or-create helpers and clean-up on the geometry data
    /// </summary>
    public partial class GeometryDataSet
    {
        /// <summary>
        /// AreaTypeID and name of every area type (the values of Geometry.Primitive.PrimitiveType)
        /// </summary>
        private static readonly string[] AreaTypeNames = { "RoomBook", "Wall", "Slab", "Floor", "RoofPlane", "Window", "Door", "Unknown", "InnerWall" };

        private BindingSource _bindingSourceRooms;
        private BindingSource _bindingSourceAreas;
        private BindingSource _bindingSourceFloors;
        private BindingSource _bindingSourceZones;
        private BindingSource _bindingSourceSets;
        private BindingSource _bindingSourceOpenings;

        public BindingSource BindingSourceRooms { get { return _bindingSourceRooms ?? (_bindingSourceRooms = new BindingSource(this, RoomBooks.TableName)); } }
        public BindingSource BindingSourceAreas { get { return _bindingSourceAreas ?? (_bindingSourceAreas = new BindingSource(this, Areas.TableName)); } }
        public BindingSource BindingSourceFloors { get { return _bindingSourceFloors ?? (_bindingSourceFloors = new BindingSource(this, Floors.TableName)); } }
        public BindingSource BindingSourceZones { get { return _bindingSourceZones ?? (_bindingSourceZones = new BindingSource(this, Zones.TableName)); } }
        public BindingSource BindingSourceSets { get { return _bindingSourceSets ?? (_bindingSourceSets = new BindingSource(this, Sets.TableName)); } }
        public BindingSource BindingSourceOpenings { get { return _bindingSourceOpenings ?? (_bindingSourceOpenings = new BindingSource(this, Openings.TableName)); } }

        #region look-ups (-1 or null when there is none)
        public int GetRoomBookIDByCadID(int cadId)
        {
            foreach (RoomBooksRow row in RoomBooks)
                if (row.CadID == cadId)
                    return row.RoomBookID;
            return -1;
        }

        public int GetFloorIDByIndex(int floorIndex, int buildingId)
        {
            FloorsRow row = GetFloorRowByIndex(floorIndex, buildingId);
            return row == null ? -1 : row.FloorID;
        }

        public FloorsRow GetFloorRowByIndex(int floorIndex, int buildingId)
        {
            foreach (FloorsRow row in Floors)
                if (row.Index == floorIndex && row.BuildingID == buildingId)
                    return row;
            return null;
        }

        public int GetLayerIDByIndex(int layerIndex)
        {
            foreach (LayersRow row in Layers)
                if (row.Index == layerIndex)
                    return row.LayerID;
            return -1;
        }

        public int GetZoneIDByIndex(int zoneIndex)
        {
            foreach (ZonesRow row in Zones)
                if (row.Index == zoneIndex)
                    return row.ZoneID;
            return -1;
        }

        public ZonesRow GetZoneRowByName(string name)
        {
            foreach (ZonesRow row in Zones)
                if (row.Name == name)
                    return row;
            return null;
        }

        public int GetZoneIDByName(string name)
        {
            ZonesRow row = GetZoneRowByName(name);
            return row == null ? -1 : row.ZoneID;
        }

        public int GetSetIDByName(string name, int setType)
        {
            foreach (SetsRow row in Sets)
                if (row.Name == name && row.SetType == setType)
                    return row.SetID;
            return -1;
        }
        #endregion

        #region find or create
        /// <summary>
        /// The ZoneID of the zone with this name; a new zone of the first project when there is none
        /// </summary>
        public int AddZone(string name)
        {
            int zoneId = GetZoneIDByName(name);
            if (zoneId >= 0)
                return zoneId;
            ZonesRow zone = Zones.NewZonesRow();
            zone.Name = name;
            zone.Index = Zones.Count + 1;
            zone.ProjectID = Projects.Count > 0 ? Projects[0].ProjectID : -1;
            zone.Color = System.Drawing.Color.Red.ToArgb();
            Zones.Rows.Add(zone);
            return zone.ZoneID;
        }

        /// <summary>
        /// The SetID of the set (name, type); a new set of the first project when there is none.
        /// Adding a set that is there already throws (unique Name + SetType).
        /// </summary>
        public int AddSet(string name, int setType)
        {
            int setId = GetSetIDByName(name, setType);
            if (setId >= 0)
                return setId;
            SetsRow set = Sets.NewSetsRow();
            set.Name = name;
            set.SetType = setType;
            set.ProjectID = Projects.Count > 0 ? Projects[0].ProjectID : -1;
            Sets.Rows.Add(set);
            return set.SetID;
        }
        #endregion

        #region clean-up
        /// <summary>
        /// Deletes the row and every row below it (floor, rooms, areas, openings); rows that only name it as neighbour stay
        /// </summary>
        public void RecursiveDeleteDataRow(DataRow row)
        {
            foreach (DataRelation relation in row.Table.ChildRelations)
            {
                if (relation.RelationName == "NeighborRoomBooks_Areas")
                    continue;
                foreach (DataRow child in row.GetChildRows(relation))
                    RecursiveDeleteDataRow(child);
            }
            row.Table.Rows.Remove(row);
        }

        /// <summary>
        /// Puts the data in order after loading or deleting: all area types, defaults in empty columns
        /// that have one, no areas without room, no openings without area, no unused geometry
        /// </summary>
        public void FixDB()
        {
            for (int id = 0; id < AreaTypeNames.Length; id++)
            {
                if (AreaTypes.Rows.Find(id) != null)
                    continue;
                AreaTypesRow type = AreaTypes.NewAreaTypesRow();
                type.AreaTypeID = id;
                type.Name = AreaTypeNames[id];
                AreaTypes.Rows.Add(type);
            }
            foreach (DataTable table in new DataTable[] { Zones, RoomBooks, Areas, Openings, GeoProperties })
                foreach (DataRow row in table.Rows)
                    foreach (DataColumn column in table.Columns)
                        if (column.DefaultValue != DBNull.Value && row.IsNull(column))
                            row[column] = column.DefaultValue;
            for (int i = Areas.Count - 1; i >= 0; i--)
                if (Areas[i].RoomBooksRow == null)
                    RecursiveDeleteDataRow(Areas[i]);
            for (int i = Openings.Count - 1; i >= 0; i--)
                if (Openings[i].AreasRow == null)
                    RecursiveDeleteDataRow(Openings[i]);
            for (int i = GeoProperties.Count - 1; i >= 0; i--)
            {
                GeoPropertiesRow geo = GeoProperties[i];
                if (geo.GetAreasRows().Length == 0 && geo.GetOpeningsRows().Length == 0 && geo.GetRoomBooksRows().Length == 0)
                    GeoProperties.RemoveGeoPropertiesRow(geo);
            }
        }
        #endregion

        /// <summary>
        /// Triangles (each a Point3DCollection of 3 points) as text for GeoProperties.Triangs3D:
        /// points "x,y,z" (invariant), separated by ' ', triangles separated by ';'. null gives null.
        /// </summary>
        public string SerializeArrayList(ArrayList triangles)
        {
            if (triangles == null)
                return null;
            List<string> result = new List<string>();
            foreach (Point3DCollection triangle in triangles)
            {
                List<string> points = new List<string>();
                foreach (Point3D point in triangle)
                    points.Add(point.ToString(CultureInfo.InvariantCulture));
                result.Add(string.Join(" ", points.ToArray()));
            }
            return string.Join(";", result.ToArray());
        }
    }
}
