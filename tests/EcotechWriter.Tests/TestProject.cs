/*
 * Builds in memory the GeometryDataSet the writer tests export, row by row through the typed
 * tables, with sizes in millimetres. Create adds project, zones, building, floor and rooms before
 * the areas, because rooms look up the building, and areas look up their rooms by CadID, in rows
 * already present. Every room, area and opening gets a GeoProperties row of its own holding a
 * rectangle of its length and height.
 */
using System.Globalization;
using Clipper;
using GeometryDB;

namespace EcotechWriter.Tests
{
    // A project as import and project settings leave it: one building, one floor (FloorID 0, Index 1),
    // rooms 101 and 102 of a heated zone; an outer wall with a window, an inner wall and a roof;
    // room 103 of zone "Garage", which is not to be imported, with one wall.
    internal static class TestProject
    {
        public static GeometryDataSet Create()
        {
            GeometryDataSet geo = new GeometryDataSet();
            // FixDB runs before any row is added, so the area types it supplies exist for the
            // AreaTypeID values used below.
            geo.FixDB();
            GeometryDataSet.ProjectsRow prj = geo.Projects.NewProjectsRow();
            prj.ProjectName = "Test house";
            prj.ProjectPath = "";
            prj.UserName = "";
            prj.NorthDirection = 12.5;
            prj.ProjectType = 0;
            prj.ConstructionType = prj.BuildingType = prj.Province = prj.Provision = "";
            prj.BuildingYear = "1990";
            geo.Projects.AddProjectsRow(prj);
            AddZone(geo, 1, "Living", true);
            GeometryDataSet.BuildingsRow bld = geo.Buildings.NewBuildingsRow();
            bld.Name = "House";
            bld.Index = 1;
            bld.BaseHeight = 0;
            bld.ProjectID = prj.ProjectID;
            geo.Buildings.AddBuildingsRow(bld);
            // The floor attaches to Buildings[0], so the building must already be added.
            AddFloor(geo, 1, 0);
            AddRoom(geo, 101, "Kitchen", 0);
            AddRoom(geo, 102, "Bath", 0);

            // Brutto and netto both start at 4000 × 2500 = 10,000,000 mm².
            GeometryDataSet.AreasRow wall = AddArea(geo, 101, -1, 1, "Outer wall", 4000, 2500, 90);
            // Only netto loses the window's 1200 × 1400 = 1,680,000, leaving 8,320,000 mm², which
            // the PDF shows as 8.32 m².
            wall.NettoArea -= 1200 * 1400;
            wall.UValue = "0.3";
            GeometryDataSet.OpeningsRow window = geo.Openings.NewOpeningsRow();
            window.Name = "Window 1";
            window.CadID = 7;
            // The window names its wall by AreaID and the wall's room, so the wall must be added
            // first.
            window.AreaID = wall.AreaID;
            window.RoomBookID = wall.RoomBookID;
            window.Length = 1200;
            window.Height = 1400;
            window.BruttoArea = 1200 * 1400;
            window.Orientation = 180;
            window.OrientationString = "S";
            window.AreaTypeID = 5;
            window.UValue = "1.1";
            window.GValue = "0.6";
            window.GeoPropertyID = AddGeoProperties(geo, 1200, 1400);
            geo.Openings.AddOpeningsRow(window);
            // Inner wall of room 101 with 102 as neighbour: 3000 × 2500 = 7,500,000 mm², type 8.
            AddArea(geo, 101, 102, 8, "Inner wall", 3000, 2500, 90).UValue = "1.5";
            AddArea(geo, 102, -1, 4, "Roof", 5000, 3000, 30).UValue = "0.2";
            // The second zone is added after rooms 101 and 102, which were given zone id 0; room
            // 103 below is given id 1 and belongs to this zone, whose Import is false.
            AddZone(geo, 2, "Garage", false);
            AddRoom(geo, 103, "Garage", 1);
            AddArea(geo, 103, -1, 1, "Garage wall", 6000, 2500, 90);
            return geo;
        }

        /// <summary>
        /// The new row goes in through Rows.Add; Create ignores the returned row and refers to
        /// zones by the ids 0 and 1, in the order they are added.
        /// </summary>
        public static GeometryDataSet.ZonesRow AddZone(GeometryDataSet geo, int index, string name, bool import)
        {
            GeometryDataSet.ZonesRow zone = geo.Zones.NewZonesRow();
            zone.Name = name;
            zone.Index = index;
            zone.ProjectID = 0;
            zone.Color = 0;
            zone.Import = import;
            geo.Zones.Rows.Add(zone);
            return zone;
        }

        public static GeometryDataSet.FloorsRow AddFloor(GeometryDataSet geo, int index, double elevation)
        {
            GeometryDataSet.FloorsRow floor = geo.Floors.NewFloorsRow();
            floor.Name = "Floor " + index;
            floor.Index = index;
            floor.Elevation = elevation;
            floor.Height = 2750.5;
            floor.BuildingID = geo.Buildings[0].BuildingID;
            geo.Floors.AddFloorsRow(floor);
            return floor;
        }

        /// <summary>
        /// Each room gets the same 5000 × 4000 footprint: 20e6 mm², and with 2500 height 50e9 mm³.
        /// BuildingID and FloorID are fixed at 0, and zoneID is taken as an id, not a zone index.
        /// </summary>
        public static void AddRoom(GeometryDataSet geo, int cadID, string name, int zoneID)
        {
            GeometryDataSet.RoomBooksRow room = geo.RoomBooks.NewRoomBooksRow();
            room.CadID = cadID;
            room.Name = name;
            room.BruttoArea = 20e6;
            room.BruttoVolume = 50e9;
            room.Height = 2500;
            room.Length = 5000;
            room.Width = 4000;
            room.BuildingID = 0;
            room.FloorID = 0;
            room.ZoneID = zoneID;
            room.GeoPropertyID = AddGeoProperties(geo, 5000, 4000);
            geo.RoomBooks.AddRoomBooksRow(room);
        }

        /// <summary>
        /// Brutto and netto both become length × height; callers lower netto for openings. Room and
        /// neighbour are given by CadID and looked up, so the rooms must exist; -1 is passed when
        /// there is no neighbour room. UniqueID is the name, and the names used here all differ.
        /// </summary>
        public static GeometryDataSet.AreasRow AddArea(GeometryDataSet geo, int roomCadID, int neighborCadID, int type, string name, double length, double height, double inclination)
        {
            GeometryDataSet.AreasRow area = geo.Areas.NewAreasRow();
            area.Name = name;
            area.BruttoArea = area.NettoArea = length * height;
            area.Length = length;
            area.Height = height;
            area.Inclination = inclination;
            area.OrientationString = "S";
            area.Orientation = 180;
            area.UniqueID = name;
            area.RoomBookID = geo.GetRoomBookIDByCadID(roomCadID);
            area.NeighborRoomID = geo.GetRoomBookIDByCadID(neighborCadID);
            area.AreaTypeID = type;
            area.GeoPropertyID = AddGeoProperties(geo, length, height);
            geo.Areas.AddAreasRow(area);
            return area;
        }

        /// <summary>
        /// ClipperPolygon takes left, right, top, bottom, so (0, length, height, 0) is the
        /// rectangle x 0..length, y 0..height. Profile and Polygon XML are written with the
        /// invariant number format, so their decimal separators do not follow the machine's
        /// culture.
        /// </summary>
        private static int AddGeoProperties(GeometryDataSet geo, double length, double height)
        {
            NumberFormatInfo nfi = CultureInfo.InvariantCulture.NumberFormat;
            ClipperPolygon polygon = new ClipperPolygon(0, length, height, 0);
            GeometryDataSet.GeoPropertiesRow row = geo.GeoProperties.NewGeoPropertiesRow();
            row.Color = 0;
            row.Profile = polygon.ToADEProfile().ToXML(nfi, true);
            row.Polygon = polygon.ToXML(nfi);
            geo.GeoProperties.AddGeoPropertiesRow(row);
            return row.GeoPropertyID;
        }
    }
}
