/*
 * Builds a small two-room project with typed rows and checks how GeometryDataSet round-trips
 * through a file, repairs itself in FixDB, deletes recursively and finds or creates sets and
 * zones. TwoRooms, AddArea and AddGeo are also used by GeometryDBTests, so changes to them shift
 * counts and ids there. The round trip uses gzip over XML written with its schema, the form the
 * main window's save test reads back.
 */
using System.Data;
using System.IO;
using System.IO.Compression;
using GeometryDB;
using Xunit;

namespace GeometryDB.Tests
{
    public class GeometryDataSetTests
    {
        /// <summary>
        /// A project with two rooms side by side on one floor, their walls (the shared one as inner wall) and a window
        /// </summary>
        internal static GeometryDataSet TwoRooms()
        {
            // Areas in order: R0 outer wall, R0 inner wall towards R1, R1 outer wall carrying
            // window F1 of 2e6 mm²; each area is 10e6 mm². Floor, zone and rooms are created first
            // because the areas and rooms refer to them by id.
            GeometryDataSet data = new GeometryDataSet();
            data.FixDB();
            GeometryDataSet.ProjectsRow project = data.Projects.NewProjectsRow();
            project.ProjectName = "Test";
            project.NorthDirection = 90;
            project.ProjectType = 10;
            data.Projects.AddProjectsRow(project);
            GeometryDataSet.BuildingsRow building = data.Buildings.NewBuildingsRow();
            building.Name = "B";
            building.ProjectID = project.ProjectID;
            data.Buildings.AddBuildingsRow(building);
            GeometryDataSet.FloorsRow floor = data.Floors.NewFloorsRow();
            floor.Name = "EG";
            floor.Index = 1;
            floor.BuildingID = building.BuildingID;
            data.Floors.AddFloorsRow(floor);
            // AddZone returns the zone's id; both rooms go into this one zone.
            int zone = data.AddZone("Wohnen");
            for (int r = 0; r < 2; r++)
            {
                GeometryDataSet.RoomBooksRow room = data.RoomBooks.NewRoomBooksRow();
                room.Name = "R" + r;
                room.CadID = 100 + r;
                room.BuildingID = building.BuildingID;
                room.FloorID = floor.FloorID;
                room.ZoneID = zone;
                room.GeoPropertyID = AddGeo(data).GeoPropertyID;
                data.RoomBooks.AddRoomBooksRow(room);
            }
            AddArea(data, data.RoomBooks[0].RoomBookID, -1, 1, "AW");
            AddArea(data, data.RoomBooks[0].RoomBookID, data.RoomBooks[1].RoomBookID, 8, "IW");
            GeometryDataSet.AreasRow outer = AddArea(data, data.RoomBooks[1].RoomBookID, -1, 1, "AW");
            GeometryDataSet.OpeningsRow window = data.Openings.NewOpeningsRow();
            window.Name = "F1";
            window.AreaID = outer.AreaID;
            window.RoomBookID = outer.RoomBookID;
            window.AreaTypeID = 5;
            window.BruttoArea = 2e6;
            // The window's set "F" of type 5 is separate from the sets of the areas.
            window.SetID = data.AddSet("F", 5);
            window.GeoPropertyID = AddGeo(data).GeoPropertyID;
            data.Openings.AddOpeningsRow(window);
            return data;
        }

        /// <summary>
        /// The polygon is an empty CPolygons list; callers that need a shape overwrite Polygon, as
        /// AddFace and AddOpening do.
        /// </summary>
        internal static GeometryDataSet.GeoPropertiesRow AddGeo(GeometryDataSet data)
        {
            GeometryDataSet.GeoPropertiesRow geo = data.GeoProperties.NewGeoPropertiesRow();
            geo.Polygon = "<CPolygons/>";
            data.GeoProperties.AddGeoPropertiesRow(geo);
            return geo;
        }

        /// <summary>
        /// AddSet returns the existing set when the name and type pair is already there, so both
        /// "AW" walls of TwoRooms share one set while "IW" of type 8 gets its own.
        /// </summary>
        internal static GeometryDataSet.AreasRow AddArea(GeometryDataSet data, int room, int neighbor, int type, string name)
        {
            GeometryDataSet.AreasRow area = data.Areas.NewAreasRow();
            area.Name = name;
            area.RoomBookID = room;
            area.NeighborRoomID = neighbor;
            area.AreaTypeID = type;
            area.BruttoArea = 10e6;
            area.NettoArea = 10e6;
            area.SetID = data.AddSet(name, type);
            area.GeoPropertyID = AddGeo(data).GeoPropertyID;
            data.Areas.AddAreasRow(area);
            return area;
        }

        [Fact]
        public void ProjectFileRoundTripKeepsTablesRelationsAndTypedRows()
        {
            GeometryDataSet data = TwoRooms();
            // An untyped extra table with one row of Type "5" must survive the round trip too.
            DataTable mappings = new DataTable("Mappings");
            mappings.Columns.Add("Type");
            mappings.Rows.Add("5");
            data.Tables.Add(mappings);
            MemoryStream file = new MemoryStream();
            // leaveOpen true keeps the MemoryStream usable after the GZipStream is disposed;
            // disposing it writes the last compressed block, so the using block must end before
            // reading.
            using (GZipStream zip = new GZipStream(file, CompressionMode.Compress, true))
                data.WriteXml(zip, XmlWriteMode.WriteSchema);

            // Writing left the position at the end, so the stream is rewound before reading.
            file.Position = 0;
            GeometryDataSet read = new GeometryDataSet();
            read.ReadXml(new GZipStream(file, CompressionMode.Decompress), XmlReadMode.ReadSchema);
            read.FixDB();

            Assert.Equal(13, read.Tables.Count);
            // The typed Areas property and the table found by name must be the same object, not
            // two tables of one name.
            Assert.Same(read.Areas, read.Tables["Areas"]);
            Assert.Equal(data.Relations.Count, read.Relations.Count);
            Assert.Equal(1, read.Tables["Mappings"].Rows.Count);
            Assert.Equal(2, read.RoomBooks.Count);
            Assert.Equal(3, read.Areas.Count);
            // Nine area types are present after FixDB.
            Assert.Equal(9, read.AreaTypes.Count);
            Assert.Equal(10, read.Projects[0].ProjectType);
            // TwoRooms never sets BuildingYear, so it is still DBNull after the file.
            Assert.True(read.Projects[0].IsBuildingYearNull());
            GeometryDataSet.AreasRow inner = read.Areas[1];
            Assert.Equal("R0", inner.RoomBooksRow.Name);
            // Areas[1] is the inner wall; its NeighborRoomID leads through the neighbour relation
            // to R1, while Areas[0], an outer wall with -1, has no neighbour row.
            Assert.Equal("R1", inner.RoomBooksRowByNeighborRoomBooks_Areas.Name);
            Assert.Equal("InnerWall", inner.AreaTypesRow.Name);
            Assert.Null(read.Areas[0].RoomBooksRowByNeighborRoomBooks_Areas);
            GeometryDataSet.OpeningsRow window = read.Openings[0];
            Assert.Equal(read.Areas[2].AreaID, window.AreasRow.AreaID);
            Assert.Equal("Window", window.AreaTypesRow.Name);
            Assert.False(window.GeoPropertiesRow.Deleted);
            // UValue is never set on the window, yet it reads back as "".
            Assert.Equal("", window.UValue);
            Assert.Equal("Wohnen", read.RoomBooks[0].ZonesRow.Name);
            Assert.Equal(1, read.RoomBooks[1].FloorsRow.Index);
            // new rows go on after the ids read from the file
            Assert.Equal(2, read.RoomBooks.NewRoomBooksRow().RoomBookID);
        }

        [Fact]
        public void FixDBAddsAreaTypesFillsDefaultsAndDropsOrphans()
        {
            GeometryDataSet data = TwoRooms();
            // Area type 4 is removed so that FixDB has to put it back.
            data.AreaTypes.Rows.Remove(data.AreaTypes.Rows.Find(4));
            data.Zones.Rows[0]["Heated"] = System.DBNull.Value;
            data.Openings[0].GeoPropertiesRow["Deleted"] = System.DBNull.Value;
            // Room 99 does not exist, so this area is an orphan, and its own geometry row is left
            // unused once the area goes.
            GeometryDataSet.AreasRow lost = AddArea(data, 99, -1, 1, "AW");
            GeometryDataSet.GeoPropertiesRow unused = AddGeo(data);
            int geoCount = data.GeoProperties.Count;

            data.FixDB();

            Assert.Equal("RoofPlane", data.AreaTypes.Rows.Find(4)["Name"]);
            Assert.True((bool)data.Zones.Rows[0]["Heated"]);
            Assert.False(data.Openings[0].GeoPropertiesRow.Deleted);
            Assert.Equal(3, data.Areas.Count);
            Assert.Equal(DataRowState.Detached, lost.RowState);
            Assert.Equal(DataRowState.Detached, unused.RowState);
            // Two geometry rows leave: the orphan area's and the one never used.
            Assert.Equal(geoCount - 2, data.GeoProperties.Count);
        }

        [Fact]
        public void RecursiveDeleteRemovesTheRoomWithItsAreasAndOpenings()
        {
            GeometryDataSet data = TwoRooms();

            // Deleting R1 takes its outer wall and that wall's window with it.
            data.RecursiveDeleteDataRow(data.RoomBooks[1]);

            Assert.Equal(1, data.RoomBooks.Count);
            Assert.Equal("R0", data.RoomBooks[0].Name);
            // the wall of the other room that only names the deleted room as neighbour stays
            Assert.Equal(2, data.Areas.Count);
            Assert.Equal(0, data.Openings.Count);

            // Deleting the floor removes R0 and its two areas, including the inner wall that still
            // names the removed R1.
            data.RecursiveDeleteDataRow(data.Floors[0]);

            Assert.Equal(0, data.RoomBooks.Count);
            Assert.Equal(0, data.Areas.Count);
            Assert.Equal(0, data.Floors.Count);
        }

        [Fact]
        public void SetsAreFoundOrCreatedAndADuplicateIsRefused()
        {
            GeometryDataSet data = TwoRooms();
            int sets = data.Sets.Count;

            // "AW" with type 1 already exists from TwoRooms, so its id comes back and no row is
            // added.
            int id = data.AddSet("AW", 1);

            Assert.Equal(data.Areas[0].SetID, id);
            Assert.Equal(sets, data.Sets.Count);
            // The same name with type 8 is a different pair, so a new set is made.
            Assert.NotEqual(id, data.AddSet("AW", 8));
            Assert.Equal(id, data.GetSetIDByName("AW", 1));
            // There is no set "AW" of type 4, so the lookup returns -1.
            Assert.Equal(-1, data.GetSetIDByName("AW", 4));
            GeometryDataSet.SetsRow duplicate = data.Sets.NewSetsRow();
            duplicate.Name = "AW";
            duplicate.SetType = 1;
            // The Sets table refuses a second row with an existing name and type pair.
            Assert.Throws<ConstraintException>(() => data.Sets.Rows.Add(duplicate));
            // AddZone for a name that exists returns that zone's id without adding a row, so the
            // count stays 1.
            Assert.Equal(data.AddZone("Wohnen"), data.GetZoneIDByName("Wohnen"));
            Assert.Equal(1, data.Zones.Count);
        }
    }
}
