/*
 * Checks the geometry steps of GeometryDB on rooms placed by hand. TwoEmptyRooms takes the
 * two-room project of GeometryDataSetTests and strips its areas; AddFace and AddOpening then place
 * rectangular areas and openings in 3D. Each test runs one step (ManageConnections,
 * SplitMultipleAreas or ChangeSlabsToRoofs) and checks types, neighbours, sets, areas and polygons
 * afterwards.
 */
using System.Globalization;
using Clipper;
using Xunit;

namespace GeometryDB.Tests
{
    public class GeometryDBTests
    {
        private static readonly NumberFormatInfo Invariant = CultureInfo.InvariantCulture.NumberFormat;

        /// <summary>
        /// An area of the room whose plane is reference + x * transform + y * (normal x transform), outline l..r, b..t
        /// </summary>
        private static GeometryDataSet.AreasRow AddFace(GeometryDataSet data, int room, int type, string normal, string transform, string reference,
            double l, double r, double t, double b)
        {
            // Example: normal 1,0,0 × transform 0,1,0 = 0,0,1, so eastA's local x runs along world
            // y from 4000,0,0 and local y is height; outline 0..3000 by 0..2500 is the wall at x =
            // 4000 from y 0 to 3000. The name "N" + type puts all faces of one type into one set
            // via AddSet.
            GeometryDataSet.AreasRow area = GeometryDataSetTests.AddArea(data, room, -1, type, "N" + type);
            // A UniqueID built from the id differs per face; the ManageConnections test compares
            // the new inner part's UniqueID with eastA's.
            area.UniqueID = "U" + area.AreaID;
            GeometryDataSet.GeoPropertiesRow geo = area.GeoPropertiesRow;
            geo.NormalVector = normal;
            geo.TransfromVector = transform;
            geo.ReferencePoint = reference;
            geo.StartPoint = reference;
            ClipperPolygon polygon = new ClipperPolygon(l, r, t, b);
            geo.Polygon = polygon.ToXML();
            area.BruttoArea = polygon.Area;
            area.NettoArea = polygon.Area;
            return area;
        }

        /// <summary>
        /// Type 5 is Window. The opening gets its own geometry row with the rectangle in the wall's
        /// local plane; the wall's netto area is left as it is, so callers subtract the opening
        /// themselves.
        /// </summary>
        private static GeometryDataSet.OpeningsRow AddOpening(GeometryDataSet data, GeometryDataSet.AreasRow area, double l, double r, double t, double b)
        {
            GeometryDataSet.OpeningsRow opening = data.Openings.NewOpeningsRow();
            opening.AreaID = area.AreaID;
            opening.RoomBookID = area.RoomBookID;
            opening.AreaTypeID = 5;
            ClipperPolygon polygon = new ClipperPolygon(l, r, t, b);
            opening.BruttoArea = polygon.Area;
            opening.GeoPropertyID = GeometryDataSetTests.AddGeo(data).GeoPropertyID;
            opening.GeoPropertiesRow.Polygon = polygon.ToXML();
            data.Openings.AddOpeningsRow(opening);
            return opening;
        }

        private static GeometryDataSet TwoEmptyRooms()
        {
            GeometryDataSet data = GeometryDataSetTests.TwoRooms();
            // Deleting from the last index down keeps the indices of rows not yet visited valid
            // while rows leave the table.
            for (int i = data.Areas.Count - 1; i >= 0; i--)
                data.RecursiveDeleteDataRow(data.Areas[i]);
            // FixDB afterwards drops GeoProperties rows that nothing uses any more, as the FixDB
            // test shows for an unused row.
            data.FixDB();
            return data;
        }

        [Fact]
        public void ManageConnectionsJoinsTheSharedWallOfTwoRooms()
        {
            GeometryDataSet data = TwoEmptyRooms();
            int roomA = data.RoomBooks[0].RoomBookID;
            int roomB = data.RoomBooks[1].RoomBookID;
            // room A: x 0..4000, y 0..3000; room B: x 4000..8000, y -1000..3000; walls 2500 high
            GeometryDataSet.AreasRow eastA = AddFace(data, roomA, 1, "1,0,0", "0,1,0", "4000,0,0", 0, 3000, 2500, 0);
            GeometryDataSet.AreasRow southA = AddFace(data, roomA, 1, "0,-1,0", "1,0,0", "0,0,0", 0, 4000, 2500, 0);
            // normal -1,0,0 × transform 0,-1,0 = 0,0,1; from 4000,3000,0 local x 0..4000 runs from
            // world y 3000 down to -1000, so local 0..3000 is the part shared with eastA and
            // 3000..4000 the rest.
            GeometryDataSet.AreasRow westB = AddFace(data, roomB, 1, "-1,0,0", "0,-1,0", "4000,3000,0", 0, 4000, 2500, 0);
            // a window of B at y 1000..2000 lies in the shared part, one at y -800..-200 in the rest
            GeometryDataSet.OpeningsRow shared = AddOpening(data, westB, 1000, 2000, 2000, 800);
            GeometryDataSet.OpeningsRow outside = AddOpening(data, westB, 3200, 3800, 2000, 800);
            // 10,000,000 - 1,200,000 - 720,000 = 8,080,000 mm².
            westB.NettoArea = westB.BruttoArea - shared.BruttoArea - outside.BruttoArea;
            int areas = data.Areas.Count;

            GeometryDB db = new GeometryDB(data, new NorriRio.Globals());
            // Connections are run with 1 and then with 2; only the state after both is checked.
            db.ManageConnections(1);
            db.ManageConnections(2);

            // A's wall lies wholly on B's: it becomes an inner wall towards B
            Assert.Equal(roomB, eastA.NeighborRoomID);
            Assert.Equal(8, eastA.AreaTypeID);
            Assert.Equal(8, eastA.SetsRow.SetType);
            Assert.Equal(-1, southA.NeighborRoomID);
            Assert.Equal(1, southA.AreaTypeID);
            // B's wall keeps the outer 1000 and gets a new inner part of 3000 towards A
            Assert.Equal(areas + 1, data.Areas.Count);
            GeometryDataSet.AreasRow innerB = data.Areas[data.Areas.Count - 1];
            Assert.Equal(roomB, innerB.RoomBookID);
            Assert.Equal(roomA, innerB.NeighborRoomID);
            Assert.Equal(8, innerB.AreaTypeID);
            Assert.Equal(eastA.UniqueID, innerB.UniqueID);
            // 3000 × 2500 = 7,500,000 mm² brutto, and netto 7,500,000 - 1,200,000 = 6,300,000
            // since only the shared window lies in this part.
            Assert.Equal(3000 * 2500, innerB.BruttoArea, 0);
            Assert.Equal(3000 * 2500 - shared.BruttoArea, innerB.NettoArea, 0);
            Assert.Equal(3000, innerB.Length, 0);
            Assert.Equal(2500, innerB.Height, 0);
            Assert.NotEqual(westB.GeoPropertyID, innerB.GeoPropertyID);
            Assert.False(innerB.GeoPropertiesRow.IsNull("Triangs3D"));
            Assert.Equal(-1, westB.NeighborRoomID);
            Assert.Equal(1, westB.AreaTypeID);
            // The remaining 1000 × 2500 = 2,500,000 mm²; netto 2,500,000 - 720,000 = 1,780,000.
            Assert.Equal(1000 * 2500, westB.BruttoArea, 0);
            Assert.Equal(1000 * 2500 - outside.BruttoArea, westB.NettoArea, 0);
            // Openings follow the part they lie in: the shared window moves to innerB, the other
            // stays on westB.
            Assert.Equal(innerB.AreaID, shared.AreaID);
            Assert.Equal(westB.AreaID, outside.AreaID);
        }

        [Fact]
        public void SharedWallOfUnnamedAreasBecomesAnInnerWallOfBothRoomsInTheSetOfItsName()
        {
            // the building assistant's areas have no name, only a set
            GeometryDataSet data = TwoEmptyRooms();
            GeometryDataSet.AreasRow eastA = AddFace(data, data.RoomBooks[0].RoomBookID, 1, "1,0,0", "0,1,0", "4000,0,0", 0, 3000, 2500, 0);
            GeometryDataSet.AreasRow westB = AddFace(data, data.RoomBooks[1].RoomBookID, 1, "-1,0,0", "0,-1,0", "4000,3000,0", 0, 3000, 2500, 0);
            // Name is set to DBNull through the indexer, so the faces keep only the set "N1" that
            // AddFace gave both.
            eastA["Name"] = System.DBNull.Value;
            westB["Name"] = System.DBNull.Value;

            new GeometryDB(data, new NorriRio.Globals()).ManageConnections(1);

            Assert.All(new[] { eastA, westB }, w => Assert.Equal(8, w.AreaTypeID));
            // Both walls are expected in the set named "N1", now with set type 8.
            Assert.All(new[] { eastA, westB }, w => Assert.Equal("N1", w.SetsRow.Name));
            Assert.All(new[] { eastA, westB }, w => Assert.Equal(8, w.SetsRow.SetType));
        }

        [Fact]
        public void SplitMultipleAreasMakesOneAreaPerPart()
        {
            GeometryDataSet data = TwoEmptyRooms();
            GeometryDataSet.AreasRow slab = AddFace(data, data.RoomBooks[0].RoomBookID, 3, "0,0,-1", "1,0,0", "0,0,0", 0, 1000, 1000, 0);
            // 0..1000 by 0..1000 joined with 3000..5000 by 0..1000: two separate parts of
            // 1,000,000 and 2,000,000 mm², 3e6 together, while AddFace set slab's brutto from the
            // first rectangle only.
            ClipperPolygon twoParts = new ClipperPolygon(0, 1000, 1000, 0).Union(new ClipperPolygon(3000, 5000, 1000, 0));
            slab.GeoPropertiesRow.Polygon = twoParts.ToXML();

            new GeometryDB(data, new NorriRio.Globals()).SplitMultipleAreas();

            Assert.Equal(2, data.Areas.Count);
            GeometryDataSet.AreasRow second = data.Areas[1];
            // The split-off part takes the original UniqueID with "-1" appended.
            Assert.Equal(slab.UniqueID + "-1", second.UniqueID);
            Assert.Equal(3, second.AreaTypeID);
            Assert.Equal(3e6, slab.BruttoArea + second.BruttoArea, 0);
            Assert.Equal(1, new ClipperPolygon(slab.GeoPropertiesRow.Polygon).PolyCount);
            Assert.Equal(1, new ClipperPolygon(second.GeoPropertiesRow.Polygon).PolyCount);
        }

        [Fact]
        public void ChangeSlabsToRoofsTurnsOnlyUpperSlabsToTheAirIntoRoofs()
        {
            GeometryDataSet data = TwoEmptyRooms();
            int roomA = data.RoomBooks[0].RoomBookID;
            // toAir and toRoom lie in the same place at height 2500 facing up; they differ only by
            // toRoom's neighbour room set below.
            GeometryDataSet.AreasRow toAir = AddFace(data, roomA, 2, "0,0,1", "1,0,0", "0,0,2500", 0, 1000, 1000, 0);
            GeometryDataSet.AreasRow toRoom = AddFace(data, roomA, 2, "0,0,1", "1,0,0", "0,0,2500", 0, 1000, 1000, 0);
            toRoom.NeighborRoomID = data.RoomBooks[1].RoomBookID;
            // A type 3 face facing down, which must keep its type.
            GeometryDataSet.AreasRow floor = AddFace(data, roomA, 3, "0,0,-1", "1,0,0", "0,0,0", 0, 1000, 1000, 0);

            new GeometryDB(data, new NorriRio.Globals()).ChangeSlabsToRoofs();

            Assert.Equal(4, toAir.AreaTypeID);
            Assert.Equal(4, toAir.SetsRow.SetType);
            Assert.Equal(2, toRoom.AreaTypeID);
            Assert.Equal(3, floor.AreaTypeID);
        }
    }
}
