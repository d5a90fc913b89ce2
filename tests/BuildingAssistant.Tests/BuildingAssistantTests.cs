/*
 * Calls NorriRio.BuildingAssistant directly, without the form, and checks the rooms, areas and
 * geometry it writes into the data set. DrawRoom follows the form's order: it sets floor 1's
 * height, lets the Shape build its polygon with CreatePolygon, then writes the shape as room 1 of
 * floor 1 with the first zone name. Lengths are in millimetres, so areas come out in mm² and
 * volumes in mm³. Areas filters the written areas by room and type number; the asserts show type 1
 * as walls, 2 as the ceiling (inclination 0), 3 as the floor (inclination 180) and 4 as sloped
 * roof faces.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using GeometryDB;
using NorriRio;
using System.Windows.Media.Media3D;
using Xunit;

namespace BuildingAssistant.Tests
{
    /// <summary>
    /// The assistant's data work as the form calls it when a room's values change (WriteSingleRoomValues)
    /// </summary>
    public class BuildingAssistantTests
    {
        /// <summary>
        /// Handed to the assistant in the constructor; every assert reads the assistant's results
        /// from this set.
        /// </summary>
        private readonly GeometryDataSet _data = new GeometryDataSet();
        private readonly NorriRio.BuildingAssistant _assistant;

        public BuildingAssistantTests()
        {
            _assistant = new NorriRio.BuildingAssistant(new NorriRio.Globals(), _data);
        }

        /// <summary>Gives room 1 of floor 1 the shape, on a floor of the given height, as the form does</summary>
        private GeometryDataSet.RoomBooksRow DrawRoom(Shape shape, double floorHeight)
        {
            _assistant.UpdateFloor(1, floorHeight);
            shape.CreatePolygon();
            _assistant.UpdateRoom(1, 1, shape, "Room", (string)_assistant.GetZoneNames()[0], Color.Red, 0, floorHeight);
            // Single fails if a second room row exists; the north-arrow test calls DrawRoom twice
            // and relies on the second call leaving still one room.
            return _data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Single();
        }

        private List<GeometryDataSet.AreasRow> Areas(GeometryDataSet.RoomBooksRow room, int areaType)
        {
            return _data.Areas.Cast<GeometryDataSet.AreasRow>().Where(a => a.RoomBookID == room.RoomBookID && a.AreaTypeID == areaType).ToList();
        }

        [Fact]
        public void RectangularRoomGetsFourWallsAFloorAndACeiling()
        {
            GeometryDataSet.RoomBooksRow room = DrawRoom(new Shape(ShapeKind.Rectangle) { Length1 = 10000, Height1 = 8000 }, 2800);

            Assert.Equal(2800, room.Height);
            // 10 m x 8 m is 80e6 mm², and the volume is that area times the 2800 mm floor height.
            Assert.Equal(80e6, room.BruttoArea, 0);
            Assert.Equal(80e6 * 2800, room.BruttoVolume, 0);
            Assert.Equal(8000, room.Width, 6);
            List<GeometryDataSet.AreasRow> walls = Areas(room, 1);
            // Wall areas: 8000 x 2800 = 22.4e6 twice and 10000 x 2800 = 28e6 twice, rounded and
            // sorted so their order does not matter.
            Assert.Equal(new[] { 22.4e6, 22.4e6, 28e6, 28e6 }, walls.Select(w => System.Math.Round(w.BruttoArea)).OrderBy(a => a));
            Assert.All(walls, w => Assert.Equal(2800, w.Height, 6));
            // One wall per orientation letter, compared sorted.
            Assert.Equal(new[] { "N", "O", "S", "W" }, walls.Select(w => w.OrientationString).OrderBy(o => o));
            GeometryDataSet.AreasRow floor = Areas(room, 3).Single(), ceiling = Areas(room, 2).Single();
            Assert.Equal(80e6, floor.BruttoArea, 0);
            Assert.Equal(180, floor.Inclination);
            Assert.Equal(80e6, ceiling.BruttoArea, 0);
            Assert.Equal(0, ceiling.Inclination);
            // The ceiling's reference point is lifted to the room height.
            Assert.Equal("0,0,2800", ceiling.GeoPropertiesRow.ReferencePoint);
            // Without HasRoof no roof faces are written; the flat ceiling closes the room.
            Assert.Empty(Areas(room, 4));
        }

        [Fact]
        public void NorthArrowOfThePreviewsPointsWhereTheWallLabelledNFaces()
        {
            // Two north directions, so the check fails if the arrow does not turn with
            // NorthDirection.
            foreach (double north in new[] { 0.0, 90.0 })
            {
                _data.Projects[0].NorthDirection = north;
                GeometryDataSet.RoomBooksRow room = DrawRoom(new Shape(ShapeKind.Rectangle) { Length1 = 10000, Height1 = 8000 }, 2800);
                // The stored normal vector of the wall labelled N, parsed back from its text form.
                Vector3D normal = Vector3D.Parse(Areas(room, 1).Single(w => w.OrientationString == "N").GeoPropertiesRow.NormalVector);
                // the arrow turned about the point the plan and roof previews turn it about
                GraphicsPath arrow = new NorriRio.Globals().GetNorthArrow();
                PointF centre = new PointF(-arrow.GetBounds().Width / 2, 0);
                Matrix turn = new Matrix();
                turn.RotateAt((float)north, centre);
                arrow.Transform(turn);
                // After turning, the arrow path's point farthest from the pivot is taken as its
                // tip.
                PointF tip = arrow.PathPoints.OrderBy(p => System.Math.Pow(p.X - centre.X, 2) + System.Math.Pow(p.Y - centre.Y, 2)).Last();
                // Both directions as Atan2 angles in radians, compared to three decimal places.
                Assert.Equal(System.Math.Atan2(normal.Y, normal.X), System.Math.Atan2(tip.Y - centre.Y, tip.X - centre.X), 3);
            }
        }

        [Fact]
        public void LShapedRoomHasTheAreaOfItsTwoWings()
        {
            // A 12000 x 3000 band plus a 3000 wide wing reaching the full 7500 depth, so the wing
            // adds 3000 x 4500: 36 + 13.5 = 49.5 m².
            GeometryDataSet.RoomBooksRow room = DrawRoom(new Shape(ShapeKind.LForm) { Length1 = 12000, Height1 = 7500, Length2 = 3000, Height2 = 3000 }, 3000);

            Assert.Equal(12 * 3 + 3 * 4.5, room.BruttoArea / 1e6, 6);
            // The L outline has six edges, hence six walls.
            Assert.Equal(6, Areas(room, 1).Count);
            Assert.Equal(room.BruttoArea, Areas(room, 3).Single().BruttoArea, 0);
            GeometryDataSet.AreasRow ceiling = Areas(room, 2).Single();
            Assert.Equal(room.BruttoArea, ceiling.BruttoArea, 0);
            // The ceiling's Length is the long side of the L, 12000.
            Assert.Equal(12000, ceiling.Length);
        }

        [Fact]
        public void GableRoofOnARectangleGivesTwoSlopedFacesAndTwoGables()
        {
            Shape shape = new Shape(ShapeKind.Rectangle) { Length1 = 10000, Height1 = 8000, HasRoof = true };
            // One angle per edge: the two 30° edges slope, the two 90° edges become vertical
            // gables.
            shape.RoofAngles = new List<double> { 30, 90, 30, 90 };
            GeometryDataSet.RoomBooksRow room = DrawRoom(shape, 2800);

            // With a roof, no ceiling area is written.
            Assert.Empty(Areas(room, 2));
            // Ridge height above the eaves: half the 8000 width times tan 30°, about 2309 mm.
            double ridge = 4000 * System.Math.Tan(System.Math.PI / 6);
            List<GeometryDataSet.AreasRow> roofs = Areas(room, 4);
            // Roof faces and gables carry negative ShapeEdgeIndex values, apart from the walls'
            // 1-based edge numbers.
            Assert.Equal(new[] { -12, -10 }, roofs.Select(r => r.ShapeEdgeIndex).OrderBy(i => i));
            Assert.All(roofs, r => Assert.Equal(30, r.Inclination, 6));
            // Each slope spans 10 m along and 4 m across, stretched by 1 / cos 30°: 40 / 0.866 ≈
            // 46.19 m².
            Assert.All(roofs, r => Assert.Equal(10 * 4 / System.Math.Cos(System.Math.PI / 6), r.BruttoArea / 1e6, 3));
            List<GeometryDataSet.AreasRow> gables = Areas(room, 1).Where(w => w.ShapeEdgeIndex < 0).ToList();
            Assert.Equal(new[] { -13, -11 }, gables.Select(g => g.ShapeEdgeIndex).OrderBy(i => i));
            Assert.All(gables, g => Assert.Equal(90, g.Inclination, 6));
            // Each gable is a triangle 8 m wide and ridge high: 8 x 2.309 / 2 ≈ 9.24 m².
            Assert.All(gables, g => Assert.Equal(8 * ridge / 2 / 1000, g.BruttoArea / 1e6, 3));
            // The box plus the prism under the roof: 224 m³ + 8 x 2.309 / 2 x 10 ≈ 92.38 m³,
            // compared in m³.
            Assert.Equal((80e6 * 2800 + 8000 * ridge / 2 * 10000) / 1e9, room.BruttoVolume / 1e9, 3);
        }
        [Fact]
        public void OpeningStaysOnItsWallWhenACourtyardRoomIsRebuilt()
        {
            Shape courtyard = new Shape(ShapeKind.OForm) { Length1 = 10000, Height1 = 8000, Length2 = 3000, Height2 = 3000, Length3 = 3000, Height3 = 3000 };
            GeometryDataSet.RoomBooksRow room = DrawRoom(courtyard, 3000);
            // The courtyard shape yields eight walls with edge numbers 1 to 8.
            Assert.Equal(Enumerable.Range(1, 8), Areas(room, 1).Select(w => w.ShapeEdgeIndex).OrderBy(i => i));
            GeometryDataSet.AreasRow wall = Areas(room, 1).Single(w => w.ShapeEdgeIndex == 2);
            GeometryDataSet.GeoPropertiesRow geo = _data.GeoProperties.NewGeoPropertiesRow();
            // The opening needs a GeoProperties row of its own; an empty polygon's XML is enough
            // here.
            geo.Polygon = new Clipper.ClipperPolygon().ToXML();
            _data.GeoProperties.AddGeoPropertiesRow(geo);
            GeometryDataSet.OpeningsRow window = _data.Openings.NewOpeningsRow();
            // The window is tied to the wall of edge 2 only by AreaID, and that link has to
            // survive the rebuild.
            window.AreaID = wall.AreaID;
            window.AreaTypeID = 5;
            window.GeoPropertyID = geo.GeoPropertyID;
            _data.Openings.AddOpeningsRow(window);

            _assistant.SetRoomName(1, 1, "Courtyard");
            // Rebuilds the areas of every room, so the wall rows are written anew.
            _assistant.UpdateAllRooms();

            // Finds whichever area now has the window's AreaID; Single fails if that id no longer
            // exists.
            GeometryDataSet.AreasRow carrier = _data.Areas.Cast<GeometryDataSet.AreasRow>().Single(a => a.AreaID == window.AreaID);
            Assert.Equal(2, carrier.ShapeEdgeIndex);
            // It is still the wall of edge 2, with the same reference point as before the rebuild.
            Assert.Equal("10000,0,0", carrier.GeoPropertiesRow.ReferencePoint);
        }
    }
}
