/*
 * Keeps a building model in a GeometryDataSet: floors stacked by elevation, rooms on each floor
 * described by a 2D shape profile, and generated areas for each room (a floor at the base, a slab
 * or roof planes at the top, and one wall per polygon edge). The constructor replaces the data set
 * with a default project when it holds no project or one whose type IsBAProject rejects, then
 * deletes inner walls. Callers address rooms by a 1-based room index within a 1-based floor index,
 * which GetRoomBookByIndex turns into a row. Whenever geometry or heights change, BuildRoomAreas
 * deletes and regenerates a room's areas, carrying building parts and openings across through
 * SavedRoomData entries matched by edge index and area type.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GeometryDB;
using System.Drawing;
using Clipper;
using Geometry;
using System.Windows.Media.Media3D;
using System.Collections;
using System.Data;

namespace NorriRio
{
    public class BuildingAssistant
    {
        /// <summary>
        /// Values are angles in degrees; they are cast to int and passed as the orientation
        /// argument of AddArea.
        /// </summary>
        private enum Orientation
        {
         right = 0,
         up = 90,
         left = 180,
         down = 270
        }

        /// <summary>
        /// Shared helpers and state: _geo supplies line lengths, directions, degree conversion and
        /// triangulation; _geoDB clones openings and creates area unique IDs; _roof is one instance
        /// reused by AddRoof for every room, so each call overwrites its base shape.
        /// </summary>
        Globals _globals;
        GeometryDataSet _geoData;
        SimpleGeometry _geo;
        GeometryDB.GeometryDB _geoDB;
        Roof _roof;

        /// <summary>
        /// Order matters: the data set is reset if needed, inner walls are removed, and only then
        /// is _geoDB built on the final data set. InitGeoData does not need _geoDB because it uses
        /// the private AddRoom overload, which creates no areas.
        /// </summary>
        public BuildingAssistant(Globals glob, GeometryDataSet geoData)
        {
            _globals = glob;
            _geo = new SimpleGeometry(_globals);
            _geoData = geoData;
            _roof = new Roof(null);

            // An empty Projects table means there is nothing to keep, so a default project is
            // built.
            if (_geoData.Projects.Count < 1)
                InitGeoData();
            else
            {
                // An existing project whose type IsBAProject rejects is discarded, because
                // InitGeoData clears the whole data set.
                if (!_globals.IsBAProject(_geoData.Projects[0].ProjectType))
                    InitGeoData();
            }
            // Runs for both freshly built and loaded data.
            DeleteAllInnerWalls();   
            _geoDB = new GeometryDB.GeometryDB(_geoData, _globals);           
        }

        /// <summary>
        /// _geoData public getter
        /// </summary>
        public GeometryDataSet GeoData
        {
            get
            {
                return _geoData;
            }
        }

        /// <summary>
        /// Inits the geometrydata set
        /// </summary>
        private void InitGeoData()
        {
            // DataSet.Clear removes the rows of every table, so all previous projects, floors,
            // rooms and areas are lost.
            _geoData.Clear();

            GeometryDataSet.ProjectsRow projRow = _geoData.Projects.NewProjectsRow();
            projRow.ProjectName = "norririo";
            projRow.ProjectPath = "norririo";
            projRow.UserName = "norririo";

            projRow.NorthDirection = 0.0;
            // The project type depends on the activation state; the constructor passes this value
            // to IsBAProject on a later load.
            if (_globals.isActivated)
                projRow.ProjectType = 1;
            else
                projRow.ProjectType = 11;
            _geoData.Projects.AddProjectsRow(projRow);

            GeometryDataSet.BuildingsRow buildRow = _geoData.Buildings.NewBuildingsRow();
            buildRow.BaseHeight = 0d;
            buildRow.Index = 0;
            buildRow.Name = "Building Assistant";
            buildRow.ProjectID = projRow.ProjectID;
            _geoData.Buildings.AddBuildingsRow(buildRow);

            // Area type rows are registered before any area can reference them by AreaTypeID.
            AddAreaTypes();

            // The ID of the first zone becomes the default room's zone; the second zone is created
            // but not assigned.
            int zoneIndex = _geoData.AddZone(Properties.Resources.Str_ZoneHeated);
            _geoData.AddZone(Properties.Resources.Str_ZoneUnheated);
            // Creates floor 1 at elevation 0 with height 3000, which the next line looks up by
            // index 1.
            AddFloor(3000d);            
            // The default room is a 10000 by 7500 rectangle, height 3000 and base 0; the private
            // overload stores only the room and its profile, so its walls, floor and slab appear
            // once the room's areas are rebuilt.
            AddRoom(new Rectangle(10000, 7500), _geoData.GetFloorRowByIndex(1, 0), zoneIndex, Properties.Resources.Str_Room + " 1/1", 3000d, 0d, null);
        }

        /// <summary>
        /// Builds preview images of the selectable room shapes at 240 by 144; an ImageList keeps
        /// insertion order, so position 0 is the rectangle, followed by the L, T, O and U forms.
        /// </summary>
        internal ImageList FloorShapes()
        {
            ImageList iList = new ImageList();
            iList.ImageSize = new Size(240, 144);
            iList.Images.Add("100100", Properties.Resources.RoomShapeRect);
            iList.Images.Add("110110", Properties.Resources.RoomShapeLForm);
            iList.Images.Add("111111", Properties.Resources.RoomShapeTForm);
            iList.Images.Add("111111", Properties.Resources.RoomShapeOForm);
            iList.Images.Add("111111", Properties.Resources.RoomShapeUForm);
            return iList;
        }

        /// <summary>
        /// Returns the zone names in table row order.
        /// </summary>
        internal System.Collections.ArrayList GetZoneNames()
        {
            ArrayList zNames = new ArrayList();

            foreach (GeometryDataSet.ZonesRow zRow in _geoData.Zones)
            {
                zNames.Add(zRow.Name);
            }
            return zNames;
        }

        /// <summary>
        /// Reads the first project; the constructor guarantees that at least one project exists.
        /// </summary>
        internal double GetProjectNorthDirection()
        {
            return _geoData.Projects[0].NorthDirection;
        }

        /// <summary>
        /// A floor height change moves every floor above it, so elevations are recomputed and the
        /// areas of all rooms on all floors are rebuilt. Example: heights 3000, 2800, 2500 with
        /// floor 1 changed to 3200 give elevations 0, 3200, 6000.
        /// </summary>
        internal void UpdateFloor(int floorIndex, double fHeight)
        {
            GeometryDataSet.FloorsRow flrRow = _geoData.GetFloorRowByIndex(floorIndex, 0);
            flrRow.Height = fHeight;
            RecalcFloorHeights();
            UpdateAllRooms();
        }

        /// <summary>
        /// Stacks floors by their 1-based Index, giving each the running sum of the heights below
        /// it; this relies on Index running from 1 to the floor count, which DeleteFloor restores
        /// after a deletion.
        /// </summary>
        internal void RecalcFloorHeights()
        {
            double floorElevation = 0;
            for (int i = 1; i < GetFloorCount() + 1; i++)
            {
                GeometryDataSet.FloorsRow flrRow = _geoData.GetFloorRowByIndex(i, 0);
                flrRow.Elevation = floorElevation;
                floorElevation += flrRow.Height;
            }
        }

        internal void SetFloorName(int floorIndex, string fName)
        {
            GeometryDataSet.FloorsRow flrRow = _geoData.GetFloorRowByIndex(floorIndex, 0);
            flrRow.Name = fName;
        }

        internal double GetFloorHeight(int floorIndex)
        {
            GeometryDataSet.FloorsRow flrRow = _geoData.GetFloorRowByIndex(floorIndex, 0);
            return flrRow.Height;
        }

        internal string GetFloorName(int floorIndex)
        {
            GeometryDataSet.FloorsRow flrRow = _geoData.GetFloorRowByIndex(floorIndex, 0);
            return flrRow.Name;
        }


        /// <summary>
        /// The new floor sits on top of all existing floors: its bottom is the sum of their heights
        /// and its index is their count plus one. Example: two floors of 3000 give bottom 6000,
        /// index 3 and a name ending in " 3".
        /// </summary>
        internal void AddFloor(double fHeight)
        {
            double floorBottom = 0;
            int floorLevelIndex = 1;
            if (_geoData.Floors != null)
            {
                for (int i = 0; i < _geoData.Floors.Rows.Count; i++)
                {
                    GeometryDataSet.FloorsRow fRow = (GeometryDataSet.FloorsRow)_geoData.Floors.Rows[i];
                    floorBottom += fRow.Height;
                    floorLevelIndex++;
                }
            }
            AddSingleFloor(floorBottom, fHeight, Properties.Resources.Str_Floor + " " + floorLevelIndex.ToString(), floorLevelIndex);
        }

        /// <summary>
        /// After the row is deleted, the remaining floors are renumbered 1..n in table order. For
        /// example, deleting floor 2 of 3 turns the old floor 3 into index 2.
        /// </summary>
        internal void DeleteFloor(int floorIndex)
        {
            GeometryDataSet.FloorsRow fRow = _geoData.GetFloorRowByIndex(floorIndex, 0);
            _geoData.RecursiveDeleteDataRow(fRow);
            for (int i = 0; i < _geoData.Floors.Count; i++)
            {
                _geoData.Floors[i].Index = (i + 1);
            }
            _geoData.FixDB();
        }

        /// <summary>
        /// Rebuilds the room's polygon from its stored profile and intersects it with the polygons
        /// of every other room on the same floor. Only an intersection larger than 50 square units
        /// counts as overlap, so shared edges and tiny slivers are ignored.
        /// </summary>
        internal bool OverlappingRoomsOnFloor(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow refRRow = GetRoomBookByIndex(roomIndex, floorIndex);
            Shape refShape = new Shape(ShapeKind.Rectangle);
            refShape.FromXML(refRRow.GeoPropertiesRow.Profile);
            ClipperPolygon refPoly = refShape.Polygon;

            List<ClipperPolygon> additionPolygons = new List<ClipperPolygon>();
            Shape neighborShape;
            foreach (GeometryDataSet.RoomBooksRow room in _geoData.RoomBooks)
            {
                // Floors are compared by their 1-based Index, and the reference room is excluded
                // by its ID.
                if (room.FloorsRow.Index == floorIndex && room.RoomBookID != refRRow.RoomBookID)
                {
                    neighborShape = new Shape(ShapeKind.Rectangle);
                    neighborShape.FromXML(room.GeoPropertiesRow.Profile);
                    additionPolygons.Add(neighborShape.Polygon);
                }
            }
            ClipperPolygon rest = refPoly.BooleanOperation(additionPolygons, ClipType.ctIntersection);
            return rest.Area > 50;
        }

        internal void DeleteRoomBook(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            _geoData.RecursiveDeleteDataRow(rRow);
            _geoData.FixDB();
        }

        /// <summary>
        /// Walks backwards so that deleting a row does not shift rows that have not yet been
        /// visited.
        /// </summary>
        private void DeleteAllInnerWalls()
        { 
            for (int i = _geoData.Areas.Count - 1; i >= 0; i--)
            {
                if (_geoData.Areas[i].AreaTypeID == (int)Primitive.PrimitiveType.InnerWall)
                {
                    _geoData.RecursiveDeleteDataRow(_geoData.Areas[i]);
                }
            }
        }

        internal int AddZone(string zoneName)
        {
            return _geoData.AddZone(zoneName);
        }

        /// <summary>
        /// Any exception while setting the name, including the one thrown when the lookup yields no
        /// row, is reported as false.
        /// </summary>
        internal bool RenameZone(string orgZoneName, string newZoneName)
        {
            GeometryDataSet.ZonesRow zRow = _geoData.GetZoneRowByName(orgZoneName);
            try
            {
                zRow.Name = newZoneName;
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Public entry for a new room: room base is floor elevation plus baseHeight, and the top
        /// is base plus height. Example: floor elevation 3000, baseHeight 0, height 2800 span 3000
        /// to 5800. With copyDataToo, the reference room's building parts and openings are
        /// collected and later attached to the new room's areas with matching edge indexes. This
        /// requires valid reference indexes.
        /// </summary>
        internal int AddRoom(Shape shape, int floorIndex, string zoneName, string roomName,  double baseHeight, double height, int refRoomIndex = -1, int refFloorIndex = -1, bool copyDataToo = false)
        {
            GeometryDataSet.FloorsRow fRow = _geoData.GetFloorRowByIndex(floorIndex, 0);
            double floorBase = fRow.Elevation;
            double roomBase = floorBase + baseHeight;
            double roomTop = roomBase + height;

            List<SavedRoomData> savedData = null;
            if (copyDataToo)
            {
                GeometryDataSet.RoomBooksRow refRRow = GetRoomBookByIndex(refRoomIndex, refFloorIndex);
                savedData = GetAllRoomData(refRRow.RoomBookID);
                GeometryDataSet.OpeningsRow oNewRow;
                foreach (SavedRoomData s in savedData)
                {
                    if (s.openingID > -1)
                    {
                        // Each opening is cloned so the new room gets its own copy, and the saved
                        // entry is redirected to the clone; BuildRoomAreas later moves the clone
                        // onto the matching new area.
                        oNewRow = _geoDB.CloneOpenRow(_geoData.Openings.FindByOpeningID(s.openingID));
                        oNewRow.CadID = oNewRow.OpeningID;
                        s.openingID = oNewRow.OpeningID;
                    }
                }
            }

            GeometryDataSet.RoomBooksRow rRow;
            if (refRoomIndex >= 0 && refFloorIndex >= 0)
            {                
                // With a reference room, the private overload takes height, base height, zone and
                // color from the reference row instead of the given values.
                rRow = AddRoom(shape, fRow, AddZone(zoneName), roomName, height, baseHeight, GetRoomBookByIndex(refRoomIndex, refFloorIndex));
            }
            else
            {                
                rRow = AddRoom(shape, fRow, AddZone(zoneName), roomName, height, baseHeight);
            }
            // The room follows later floor height changes only when its height equals the floor
            // height exactly. Example: floor 3000 and room 3000 track the floor, but a room of
            // 2500 keeps its own height.
            rRow.HeightFromFloor = height == fRow.Height;
            // Rooms whose shape has no roof get a slab on top; roofed rooms get roof planes from
            // BuildRoomAreas instead.
            BuildRoomAreas(shape, rRow, roomBase, roomTop, !shape.HasRoof, savedData);
            return rRow.RoomBookID;
        }

        /// <summary>
        /// Rebuilds a room's areas from its stored profile. Volume is reset to area times height
        /// before BuildRoomAreas adds any roof volume, so repeated updates do not accumulate roof
        /// volume.
        /// </summary>
        private void UpdateSingleRoomAreas(GeometryDataSet.RoomBooksRow rRow)
        {
            Shape shape = new Shape(ShapeKind.Rectangle);
            shape.FromXML(rRow.GeoPropertiesRow.Profile);
            if (rRow.HeightFromFloor)
                rRow.Height = rRow.FloorsRow.Height;
            rRow.BruttoVolume = shape.Area * rRow.Height;
            BuildRoomAreas(shape, rRow, rRow.FloorsRow.Elevation + rRow.BaseHeight, rRow.FloorsRow.Elevation + rRow.BaseHeight + rRow.Height, !shape.HasRoof);
        }

        /// <summary>
        /// Rebuilding changes rows in Areas and GeoProperties and fields of each room row; no room
        /// rows are added or removed.
        /// </summary>
        internal void UpdateAllRooms() 
        {
            foreach (GeometryDataSet.RoomBooksRow r in _geoData.RoomBooks)
            {
                UpdateSingleRoomAreas(r);
            }
        }

        /// <summary>
        /// Regenerates all areas of one room. Saved building parts and openings are read before any
        /// deletion, because deleting an area also removes the GeoProperties row that holds its
        /// building part. Edge indexes link old and new areas: floor and slab use -1, roof planes
        /// -10, -11 and so on, and walls are numbered from 1 across all polygon rings.
        /// </summary>
        private void BuildRoomAreas(Shape shape, GeometryDataSet.RoomBooksRow rRow, double roomBase, double roomTop, bool addTop, List<SavedRoomData> savedData = null)
        {
            int i, j, ringStart = 0, roomID = rRow.RoomBookID;
            ClipperPolygon polygon = shape.Polygon;

            if (savedData == null)
                savedData = GetAllRoomData(roomID);             

            DeleteRoomAreas(roomID, Primitive.PrimitiveType.Slab);
            DeleteRoomAreas(roomID, Primitive.PrimitiveType.Floor);
            DeleteRoomAreas(roomID, Primitive.PrimitiveType.RoofPlane);

            // Floor area at the room base, orientation down and inclination 180, which AddArea
            // types as Floor.
            AddArea(roomID, shape, new Point3D(0, 0, roomBase), (int)Orientation.down, 180, -1, savedData);
            if (addTop)
            {
                // The slab uses a copy of the polygon shifted by minus the shape offset, with the
                // offset moved into its reference point instead; the room's own shape is left
                // unchanged. Length1 is copied so AddArea computes the same length.
                Shape cShape = new Shape(ShapeKind.Rectangle);
                cShape.Polygon = shape.Polygon.Clone();
                cShape.Length1 = shape.Length1;
                cShape.Polygon.Translate(-shape.OffsetX, -shape.OffsetY);
                AddArea(roomID, cShape, new Point3D(shape.OffsetX, shape.OffsetY, roomTop), (int)Orientation.down, 0, -1, savedData);
            }
            DeleteRoomAreas(roomID, Primitive.PrimitiveType.Wall);
            DeleteRoomAreas(roomID, Primitive.PrimitiveType.InnerWall);
            // Each ring of the polygon produces one wall per edge. The wall from point j-1 to
            // point j gets edge index ringStart + j, and the closing edge gets ringStart + point
            // count. Example: two rings of 4 points give walls 1 to 4 and 5 to 8.
            for (i = 0; i < polygon.PolyCount; i++)
            {
                Point3D p3 = polygon.GetPoint3D(i, 0, roomBase);
                Point3D o3 = p3;
                for (j = 1; j < polygon.PolyPoly[i].Count; j++)
                {
                    Point3D pn3 = polygon.GetPoint3D(i, j, roomBase);
                    Rectangle r = new Rectangle(_geo.LengthOfLine(p3, pn3), roomTop - roomBase);
                    // The wall orientation is the edge direction turned back by 90 degrees and
                    // wrapped into 0..360. Example: direction 0 gives -90, which becomes 270;
                    // direction 45 gives 315.
                    double orientation = _geo.DirectionOfLine(p3, pn3) - 90;
                    if (orientation < 0)
                        orientation += 360;
                    AddArea(roomID, r, p3, orientation, 90, ringStart + j, savedData);
                    p3 = pn3;
                }
                // Closing edge from the last point back to the first point of the ring.
                Rectangle r2 = new Rectangle(_geo.LengthOfLine(p3, o3), roomTop - roomBase);
                double orientation2 = _geo.DirectionOfLine(p3, o3) - 90;
                if (orientation2 < 0)
                    orientation2 += 360;
                AddArea(roomID, r2, p3, orientation2, 90, ringStart + polygon.PolyPoly[i].Count, savedData);
                ringStart += polygon.PolyPoly[i].Count;
            }

            // Roof volume is added on top of the prism volume already stored in the room row.
            if (!addTop)              
                rRow.BruttoVolume += AddRoof(shape, rRow.RoomBookID, rRow.FloorsRow.Elevation + rRow.BaseHeight + rRow.Height, savedData);
        }

        internal List<SavedRoomData> GetAllRoomData(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            return GetAllRoomData(rRow.RoomBookID);
        }

        /// <summary>
        /// Collects, for every area of the room, one entry for its building part (when set) and one
        /// entry per opening on that area, each tagged with the area's edge index and type. AddArea
        /// tests each field against -1 to tell which kind an entry is.
        /// </summary>
        private List<SavedRoomData> GetAllRoomData(int roomID)
        {
            List<SavedRoomData> allData = new List<SavedRoomData>();
            foreach (GeometryDataSet.AreasRow aRow in _geoData.Areas)
            {
                if (aRow.RoomBookID == roomID)
                {
                    // An exception while reading an area skips the rest of that area and
                    // collection continues with the next area.
                    try
                    {
                        if (!aRow.GeoPropertiesRow.IsBuildingPartIDNull())
                        {
                            SavedRoomData sData = new SavedRoomData();
                            sData.bPartID = aRow.GeoPropertiesRow.BuildingPartID;
                            sData.edgeIndex = aRow.ShapeEdgeIndex;
                            sData.pType = (Geometry.Primitive.PrimitiveType)aRow.AreaTypeID;
                            allData.Add(sData);
                        }
                        foreach (GeometryDataSet.OpeningsRow oRow in _geoData.Openings)
                        {
                            if (oRow.AreaID == aRow.AreaID)
                            {
                                SavedRoomData sData = new SavedRoomData();
                                sData.openingID = oRow.OpeningID;
                                sData.edgeIndex = aRow.ShapeEdgeIndex;
                                sData.pType = (Geometry.Primitive.PrimitiveType)aRow.AreaTypeID;
                                allData.Add(sData);
                            }
                        }
                    }
                    catch { }
                }
            }
            return allData;
        }

        /// <summary>
        /// Returns true at the first opening found on any area of the room.
        /// </summary>
        internal bool HasOpenings(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            foreach (GeometryDataSet.AreasRow aRow in _geoData.Areas)
            {
                if (aRow.RoomBookID == rRow.RoomBookID)
                {
                    foreach (GeometryDataSet.OpeningsRow oRow in _geoData.Openings)
                    {
                        if (oRow.AreaID == aRow.AreaID)
                            return true;
                    }
                }
            }
            return false;
        }

        internal void DeleteOpenings(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            foreach (GeometryDataSet.AreasRow aRow in _geoData.Areas)
            {
                if (aRow.RoomBookID == rRow.RoomBookID)
                {
                    // Walks the Openings table backwards because matching rows are deleted during
                    // the loop.
                    for (int i = _geoData.Openings.Count - 1; i >= 0; i--)
                    {
                        GeometryDataSet.OpeningsRow oRow = _geoData.Openings[i];
                        if (oRow.AreaID == aRow.AreaID)
                        {
                            _geoData.RecursiveDeleteDataRow(oRow);
                        }
                    }
                }
            }
        }

        internal int GetFloorCount()
        {
            return _geoData.Floors.Count;
        }

        /// <summary>
        /// Counts the rooms whose FloorID matches the floor found by its 1-based index.
        /// </summary>
        internal int GetRoomCount(int floorIndex)
        {
            BindingSource BS = new BindingSource(_geoData, _geoData.RoomBooks.TableName);
            BS.Filter = "FloorID=" + _geoData.GetFloorRowByIndex(floorIndex, 0).FloorID.ToString();
            return BS.Count;
        }

        /// <summary>
        /// Converts the 1-based roomIndex into a position in the binding source filtered to the
        /// floor. No Sort is set, so positions follow the default view order. Example: 3 rooms and
        /// roomIndex 3 give BS[2]; a roomIndex above the count returns null.
        /// </summary>
        internal GeometryDataSet.RoomBooksRow GetRoomBookByIndex(int roomIndex, int floorIndex)
        {
            BindingSource BS = new BindingSource(_geoData, _geoData.RoomBooks.TableName);
            BS.Filter = "FloorID=" + _geoData.GetFloorRowByIndex(floorIndex, 0).FloorID.ToString();
            if (BS.Count < roomIndex) 
                return null;
            return ((DataRowView)BS[(roomIndex - 1)]).Row as GeometryDataSet.RoomBooksRow;            
        }
        
        /// <summary>
        /// Writes all user-edited values and then rebuilds the room's areas. Width is derived as
        /// area divided by Length1; for example 75,000,000 / 10000 = 7500. If HeightFromFloor is
        /// set, UpdateSingleRoomAreas replaces the given height with the floor height.
        /// </summary>
        internal void UpdateRoom(int roomIndex, int floorIndex, Shape shape, string name, string zoneName, Color color, double baseHeight, double height)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            rRow.BaseHeight = baseHeight;
            rRow.Height = height;
            rRow.Name = name;
            rRow.BruttoVolume = shape.Area * height;
            rRow.BruttoArea = shape.Area;
            rRow.Length = shape.Length1;
            rRow.Width = shape.Area / shape.Length1;
            rRow.GeoPropertiesRow.Profile = shape.ToXML(_globals.NumberFormat);
            rRow.GeoPropertiesRow.Color = color.ToArgb();
            rRow.ZoneID = _geoData.GetZoneIDByName(zoneName);
            UpdateSingleRoomAreas(rRow);
        }

        /// <summary>
        /// Only the row values change here; the areas reflect the new height once
        /// UpdateSingleRoomAreas runs through UpdateRoom, UpdateFloor or UpdateAllRooms.
        /// </summary>
        internal void SetRoomHeight(int roomIndex, int floorIndex, bool heightFromFloor, double height)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            rRow.HeightFromFloor = heightFromFloor;
            rRow.Height = height;
        }

        /// <summary>
        /// As with SetRoomHeight, the areas are not rebuilt here.
        /// </summary>
        internal void SetRoomBaseHeight(int roomIndex, int floorIndex, double baseHeight)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            rRow.BaseHeight = baseHeight;
        }

        internal double GetRoomBaseHeight(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            return rRow.BaseHeight;
        }

        internal double GetRoomHeight(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            return rRow.Height;
        }

        internal bool GetRoomHeightFromFloor(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            return rRow.HeightFromFloor;
        }

        /// <summary>
        /// Recalculates the shared roof from the room shape and adds one free-form area per roof
        /// plane, raised by roofBaseHeight. Edge indexes count down from -10 so they never collide
        /// with walls (positive) or floor and slab (-1). Returns the roof volume; with no planes it
        /// adds nothing and returns 0.
        /// </summary>
        private double AddRoof(Shape shape, int roomID, double roofBaseHeight, List<SavedRoomData> savedData)
        {
            _roof.SetBaseShape(shape);
            _roof.RecalculateRoofPlanes();
            List<RoofPlane> roofPlanes = _roof.GetRoofPlanes(false);
            if (roofPlanes == null)
                return 0d;
            int count = 10;
            foreach (RoofPlane r in roofPlanes)
            {
                Shape plane = new FreeForm(r.Polygon2D);
                Point3D refP3 = r.ReferencePoint;
                refP3.Z += roofBaseHeight;
                AddArea(roomID, plane, refP3, r.Orientation, r.Angle, -count, savedData);
                count++;
            }
            return _roof.GetVolume(false);
        }

        internal string GetRoomName(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            return rRow.Name;
        }

        internal void SetRoomName(int roomIndex, int floorIndex, string roomName)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            rRow.Name = roomName;
        }

        internal Color GetRoomColor(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            return Color.FromArgb(rRow.GeoPropertiesRow.Color);
        }

        internal int GetRoomID(int roomIndex, int floorIndex)
        {
            return GetRoomBookByIndex(roomIndex, floorIndex).RoomBookID;
        }

        /// <summary>
        /// Any exception, such as a missing room or zone relation, yields an empty name.
        /// </summary>
        internal string GetRoomZoneName(int roomIndex, int floorIndex)
        {
            try
            {
                GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
                return rRow.ZonesRow.Name;
            }
            catch
            {
                return "";
            }
        }
        /// <summary>
        /// Each call builds a new Shape from the stored profile, so changing the result affects
        /// nothing until it is passed to UpdateRoom.
        /// </summary>
        internal Shape GetRoomShape(int roomIndex, int floorIndex)
        {
            GeometryDataSet.RoomBooksRow rRow = GetRoomBookByIndex(roomIndex, floorIndex);
            Shape shape = new Shape(ShapeKind.Rectangle);
            shape.FromXML(rRow.GeoPropertiesRow.Profile);
            return shape;
        }

        /// <summary>
        /// The index advances only when no row is removed, because removal shifts the following
        /// rows down. Openings that reference a removed area are left in place for AddArea to
        /// re-point.
        /// </summary>
        private void DeleteRoomAreas(int roomID, Primitive.PrimitiveType pType)
        {
            int i = 0;
            while (i < _geoData.Areas.Count)
            {
                GeometryDataSet.AreasRow aRow = _geoData.Areas[i];

                if (aRow.RoomBookID == roomID && aRow.AreaTypeID == (int)pType)
                {
                    _geoData.GeoProperties.RemoveGeoPropertiesRow(aRow.GeoPropertiesRow);
                    _geoData.Areas.RemoveAreasRow(aRow);
                }
                else
                {
                    i++;
                }
            }
        }

        /// <summary>
        /// The GeoProperties row is added first so its ID can be stored in the room row before the
        /// room is added.
        /// </summary>
        private GeometryDataSet.FloorsRow AddSingleFloor(double floorBottom, double floorHeight, string floorName, int index)
        {
            GeometryDataSet.FloorsRow floorRow = _geoData.Floors.NewFloorsRow();
            floorRow.BuildingID = 0;
            floorRow.Elevation = floorBottom;
            floorRow.Height = floorHeight;
            floorRow.Name = floorName;
            floorRow.Index = index;
            _geoData.Floors.AddFloorsRow(floorRow);
            return floorRow;
        }

        /// <summary>
        /// HeightFromFloor starts as true; the public AddRoom overwrites it afterwards. Without a
        /// reference row the room color is red.
        /// </summary>
        private GeometryDataSet.RoomBooksRow AddRoom(Shape shape, GeometryDataSet.FloorsRow fRow, int zoneID, string name, double height, double baseHeight, GeometryDataSet.RoomBooksRow referenceRow = null)
        {
            GeometryDataSet.RoomBooksRow rRow = _geoData.RoomBooks.NewRoomBooksRow();
            rRow.BruttoArea = shape.Area;
            rRow.BruttoVolume = shape.Area * height;
            rRow.BuildingID = 0;
            rRow.CadID = rRow.RoomBookID;
            rRow.FloorID = fRow.FloorID;
            rRow.HeightFromFloor = true;
            rRow.Height = referenceRow == null ? height : referenceRow.Height;
            rRow.BaseHeight = referenceRow == null ? baseHeight : referenceRow.BaseHeight;
            rRow.Length = shape.Length1;
            rRow.Name = name;
            rRow.SetID = -1;
            rRow.Width = shape.Area / shape.Length1;
            rRow.ZoneID = referenceRow == null ? zoneID : referenceRow.ZoneID;
            rRow.LayerID = -1;

            int clr = referenceRow == null ? Color.Red.ToArgb() : referenceRow.GeoPropertiesRow.Color;
            GeometryDataSet.GeoPropertiesRow geoRow = _geoData.GeoProperties.NewGeoPropertiesRow();
            geoRow.Color = clr;
            geoRow.Profile = shape.ToXML(_globals.NumberFormat);
            geoRow.Polygon = shape.Polygon.ToXML(_globals.NumberFormat);

            _geoData.GeoProperties.AddGeoPropertiesRow(geoRow);
            rRow.GeoPropertyID = geoRow.GeoPropertyID;
            _geoData.RoomBooks.AddRoomBooksRow(rRow);
            return rRow;
        }

        /// <summary>
        /// Creates one area row and its GeoProperties row. The inclination selects the type: 180
        /// gives Floor, 0 gives Slab, 90 gives Wall, and any other angle gives RoofPlane.
        /// Afterwards, saved data with the same edge index is attached.
        /// </summary>
        private GeometryDataSet.AreasRow AddArea(int roomID, Shape shape, Point3D refPoint, double orientation, double inclination, int shapeEdgeIndex, List<SavedRoomData> sData, double width = 300d)
        {
            GeometryDataSet.AreasRow aRow = _geoData.Areas.NewAreasRow();
            aRow.RoomBookID = roomID;
            aRow.NeighborRoomID = -1;
            aRow.CadID = aRow.AreaID;
            if (inclination == 180)
                aRow.AreaTypeID = (int)Primitive.PrimitiveType.Floor;
            else
                if (inclination == 0)
                    aRow.AreaTypeID = (int)Primitive.PrimitiveType.Slab;
                else
                    if (inclination == 90)
                        aRow.AreaTypeID = (int)Primitive.PrimitiveType.Wall;
                    else
                        aRow.AreaTypeID = (int)Primitive.PrimitiveType.RoofPlane;

            // Free-form shapes such as roof planes have no Length1, so the longest polygon part is
            // used. Height is then area divided by length. Example: a 5000 long wall with area
            // 15,000,000 gets height 3000.
            if (shape.Length1 > 0)
                aRow.Length = shape.Length1;
            else
                aRow.Length = shape.Polygon.GetLongestPart();

            aRow.BruttoArea = shape.Area;
            aRow.NettoArea = shape.Area;
            aRow.Height = shape.Area / aRow.Length;
            aRow.Width = width;

            // The stored orientation is relative to project north. Floor and slab get fixed down
            // and up labels, and other areas get a compass label.
            aRow.Orientation = CalculateOrientation(Math.Round(orientation));
            if (inclination == 180)
                aRow.OrientationString = Properties.Resources.Str_OrientationDown;
            else
                if (inclination == 0)
                    aRow.OrientationString = Properties.Resources.Str_OrientationUp;
                else
                    aRow.OrientationString = GetOrientationString(aRow.Orientation);
            aRow.Inclination = inclination;
            aRow.SetID = _geoData.AddSet(Properties.Resources.Str_NoSet, aRow.AreaTypeID);

            GeometryDataSet.GeoPropertiesRow gRow = _geoData.GeoProperties.NewGeoPropertiesRow();
            gRow.Polygon = shape.Polygon.ToXML();
            // From here, a floor's vectors are computed as for inclination 0, so its normal is
            // (0,0,1) like the slab's; the Floor type and the inclination 180 were already stored
            // above.
            if (inclination == 180)
                inclination = 0;
            Vector3D tVector = GetTransformVector(orientation,inclination);
            Vector3D nVector = GetNormalVector(orientation, inclination);
            gRow.NormalVector = nVector.ToString(_globals.NumberFormat);
            gRow.TransfromVector = tVector.ToString(_globals.NumberFormat);
            gRow.ReferencePoint = refPoint.ToString(_globals.NumberFormat);
            gRow.StartPoint = gRow.ReferencePoint;
            gRow.Polygon = shape.Polygon.ToXML();
            // The polygon is triangulated into 3D with the normal, the transform vector and the
            // reference point, then serialized into the GeoProperties row.
            ArrayList triangs = _geo.Triangulate(shape.Polygon, nVector, tVector, refPoint);
            gRow.Triangs3D = _geoData.SerializeArrayList(triangs);
            _geoData.GeoProperties.AddGeoPropertiesRow(gRow);
            aRow.GeoPropertyID = gRow.GeoPropertyID;
            aRow.UniqueID = _geoDB.CreateUniqueID(aRow); 
            aRow.ShapeEdgeIndex = shapeEdgeIndex;
            _geoData.Areas.AddAreasRow(aRow);
            foreach (SavedRoomData sAdd in sData)
            {  
                if (sAdd.edgeIndex == shapeEdgeIndex)
                {
                    // Accepting RoofPlane data on a Slab lets data saved from a roof plane
                    // reattach to the area at the same edge index when the inclination rule now
                    // types that area as Slab, as happens for a roof plane of angle 0.
                    if ((sAdd.pType == (Primitive.PrimitiveType)aRow.AreaTypeID) || (aRow.AreaTypeID == (int)Primitive.PrimitiveType.Slab && sAdd.pType == Primitive.PrimitiveType.RoofPlane))
                    {
                        if (sAdd.bPartID > -1)
                        {
                            // Attaching a building part also copies its U-value, read from the
                            // part's XML, and its name onto the area.
                            aRow.GeoPropertiesRow.BuildingPartID = sAdd.bPartID;
                            aRow.UValue = _globals.GetUValueFromEnergyParam(aRow.GeoPropertiesRow.BuildingPartsRow.XML);
                            aRow.EnergyParam1 = aRow.GeoPropertiesRow.BuildingPartsRow.Name;
                        }
                        if (sAdd.openingID > -1)
                        {
                            // The opening is moved onto the new area and re-triangulated from its
                            // own polygon. Its triangles are placed one unit along the area's unit
                            // normal, off the area plane.
                            GeometryDataSet.OpeningsRow oRow = _geoData.Openings.FindByOpeningID(sAdd.openingID);
                            oRow.AreaID = aRow.AreaID;
                            Point3D refP3d = refPoint;
                            ClipperPolygon newPolygon = new ClipperPolygon(oRow.GeoPropertiesRow.Polygon);
                            oRow.GeoPropertiesRow.ReferencePoint = refP3d.ToString(_globals.NumberFormat);
                            
                            ArrayList triango = new ArrayList();
                            triango = newPolygon.Triangulate(nVector, tVector, new Point3D(refP3d.X + nVector.X, refP3d.Y + nVector.Y, refP3d.Z + nVector.Z));
                            oRow.GeoPropertiesRow.Triangs3D = _geoData.SerializeArrayList(triango);                        
                        }
                    }
                }
            }
            return aRow;
        }

        /// <summary>
        /// Registers one area type row for each of the nine primitive types used here, with the
        /// enum name as the name and the enum value as the ID.
        /// </summary>
        private void AddAreaTypes()
        {
            GeometryDataSet.AreaTypesRow aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.RoomBook.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.RoomBook;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.Wall.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.Wall;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.InnerWall.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.InnerWall;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.Slab.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.Slab;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.Floor.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.Floor;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.RoofPlane.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.RoofPlane;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.Window.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.Window;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.Door.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.Door;
            _geoData.AreaTypes.Rows.Add(aRow);
            aRow = _geoData.AreaTypes.NewAreaTypesRow();
            aRow.Name = Primitive.PrimitiveType.Unknown.ToString();
            aRow.AreaTypeID = (int)Primitive.PrimitiveType.Unknown;
            _geoData.AreaTypes.Rows.Add(aRow);            
        }

        /// <summary>
        /// Draws every room of the floor as background and the selected room also as foreground.
        /// The north arrow is rotated by the project north direction, then scaled to the plan width
        /// divided by 5000, then moved to the centre of the plan bounds. Example: a plan 10000 wide
        /// scales the arrow by 2.
        /// </summary>
        internal Bitmap GetPreviewBitmap(int roomIndex, int floorIndex, int width, int height)
        {           
            System.Drawing.Drawing2D.GraphicsPath background = new System.Drawing.Drawing2D.GraphicsPath();
            System.Drawing.Drawing2D.GraphicsPath foreground = new System.Drawing.Drawing2D.GraphicsPath();
            for (int i = 1; i < GetRoomCount(floorIndex) + 1; i++)
            {
                Shape shape = new Shape(ShapeKind.Rectangle);
                shape.FromXML(GetRoomBookByIndex(i, floorIndex).GeoPropertiesRow.Profile);
                if (i == roomIndex)
                    foreground.AddPath(shape.Polygon.ToGraphicsPath(), false);
                background.AddPath(shape.Polygon.ToGraphicsPath(), false);
            }

            System.Drawing.Drawing2D.GraphicsPath northArrow = _globals.GetNorthArrow();
            RectangleF arrowBoundingRect = northArrow.GetBounds();
            RectangleF bg = background.GetBounds();
            System.Drawing.Drawing2D.Matrix northArrowMatrix = new System.Drawing.Drawing2D.Matrix();
            northArrowMatrix.RotateAt((float)GetProjectNorthDirection(), new PointF(-arrowBoundingRect.Width/2, 0));
            northArrow.Transform(northArrowMatrix);

            northArrowMatrix = new System.Drawing.Drawing2D.Matrix();
            float scaleFactor = bg.Width / 1000 / 5;
            northArrowMatrix.Scale(scaleFactor, scaleFactor);
            northArrow.Transform(northArrowMatrix);

            northArrowMatrix = new System.Drawing.Drawing2D.Matrix();
            northArrowMatrix.Translate(bg.Left + bg.Width / 2, bg.Top + bg.Height / 2);
            northArrow.Transform(northArrowMatrix);

            foreground.AddPath(northArrow, false);

            return _globals.Get2DGraphicsBitmap(width, height, background, foreground, northArrow);
        }

        /// <summary>
        /// Maps an angle to a 16-point compass label, with east written as O. Each sector spans
        /// 22.5 degrees centred on its direction. Example: 100 / 22.5 = 4.44, which rounds to 4 and
        /// gives "O". Index 16, reached from about 348.75 degrees upward, wraps to "N".
        /// </summary>
        private string GetOrientationString(double orientation)
        {
            int index = (int)Math.Round(orientation / 22.5);
            if(index > 15)
                 index -= 16;
            switch(index)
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
            }
            return "";
        }

        /// <summary>
        /// Subtracts the given angle from the project north direction and wraps the result into [0,
        /// 360). Example: north 0 and angle 315 give -315, which becomes 45.
        /// </summary>
        private double CalculateOrientation(double normalDir)
        {
            double tmpOrientation = _geoData.Projects[0].NorthDirection - normalDir;
            while (tmpOrientation < 0)
                tmpOrientation += 360;
            while (tmpOrientation >= 360)
                tmpOrientation -= 360;
            return tmpOrientation;
        }

        /// <summary>
        /// Builds a unit normal: z is the cosine of the inclination, and the horizontal part, of
        /// length sqrt(1 - z²), points along the orientation angle. Example: inclination 90 and
        /// orientation 0 give about (1, 0, 0). Inclinations 0 and 180 give a pure vertical vector.
        /// </summary>
        private Vector3D GetNormalVector(double orientation, double inclination)
        {
            Vector3D nVector;
            double rOri = _geo.DegToRad(orientation);
            double rInc = _geo.DegToRad(inclination);
            double z = Math.Cos(rInc);
            double rDiff = Math.Sqrt(1 - Math.Pow(z, 2));
            if (inclination == 0 || inclination == 180)
                nVector = new Vector3D(0, 0, z);
            else
                nVector = new Vector3D(Math.Cos(rOri) * rDiff, Math.Sin(rOri) * rDiff, z);
            return nVector;
        }

        /// <summary>
        /// Returns the horizontal unit vector at the orientation angle plus 90 degrees. Example:
        /// orientation 0 gives (0, 1, 0).
        /// </summary>
        private Vector3D GetTransformVector(double orientation, double inclination)
        {
            double rOri = _geo.DegToRad(orientation);
            return new Vector3D(-Math.Sin(rOri), Math.Cos(rOri), 0);
        }
    }
}
