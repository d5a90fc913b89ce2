/*
 * Writes a project built by TestProject through EcotechWriter into a temporary folder and reads
 * the result back, once with ECTClasslib.LoadFromFile for the target XML and once as raw XML from
 * the .ecoline file written beside it. Each test gets its own folder, named with a new GUID,
 * created in the constructor and removed with all contents when xUnit calls Dispose. WriteProject
 * switches the thread culture to de-DE around the writer, so any number that still comes out with
 * a decimal point shows the writer formats it without regard to culture.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Xml;
using GeometryDB;
using TORRODOR.ECTClasslib;
using Xunit;

namespace EcotechWriter.Tests
{
    // Export for the energy program (behind the licence check: the tests call what the command runs)
    public class EcotechWriterTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "EcotechWriterTests" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The file name without extension becomes the project name asserted below.
        /// </summary>
        private string Target { get { return Path.Combine(_dir, "Test house.xml"); } }

        public EcotechWriterTests() { Directory.CreateDirectory(_dir); }

        /// <summary>
        /// The recursive delete also removes the .ecoline file written next to the target.
        /// </summary>
        public void Dispose() { Directory.Delete(_dir, true); }

        // Writes on a machine with decimal commas, as the main window's export command does
        private void WriteProject(GeometryDataSet geo)
        {
            // Restored in finally, so a failing write does not leave de-DE on the thread.
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                new EcotechWriter(Target, new NorriRio.Globals()).WriteProject(geo);
            }
            finally { Thread.CurrentThread.CurrentCulture = culture; }
        }

        [Fact]
        public void WriteProject_TargetHoldsRoomsAreasWithSizesAndWindow()
        {
            GeometryDataSet geo = TestProject.Create();
            // A construction serialized into a BuildingParts row and linked to the first area; the
            // writer must read it back from that XML.
            ECTClasslib part = new ECTClasslib();
            ECTConstruction brick = new ECTConstruction();
            brick.Name = "Brick 30";
            part.AddECTConstruction(brick);
            GeometryDataSet.BuildingPartsRow partRow = geo.BuildingParts.NewBuildingPartsRow();
            partRow.Name = brick.Name;
            partRow.UID = brick.UniqueID;
            partRow.XML = part.Serialize();
            geo.BuildingParts.AddBuildingPartsRow(partRow);
            geo.Areas[0].GeoPropertiesRow.BuildingPartsRow = partRow;
            // Flagged Deleted, so it must not show up among the exported areas.
            TestProject.AddArea(geo, 102, -1, 1, "Removed wall", 2000, 2500, 90).GeoPropertiesRow.Deleted = true;
            // a shared wall and a slab between storeys stand in both their rooms under one UniqueID
            TestProject.AddArea(geo, 102, 101, 8, "Inner wall", 3000, 2500, 90);
            TestProject.AddRoom(geo, 104, "Bedroom", 0);
            // The Bedroom moves to a new floor 2, height 2750.5, so the slab lies between two
            // storeys.
            geo.RoomBooks[geo.RoomBooks.Count - 1].FloorID = TestProject.AddFloor(geo, 2, 2750.5).FloorID;
            // The same slab entered twice with the two room ids swapped, at inclinations 0 and
            // 180; the export keeps one area joining 101 and 104.
            TestProject.AddArea(geo, 101, 104, 2, "Slab", 5000, 4000, 0).UValue = "0.8";
            TestProject.AddArea(geo, 104, 101, 3, "Slab", 5000, 4000, 180).UValue = "0.8";

            WriteProject(geo);

            ECTClasslib lib = ECTClasslib.LoadFromFile(Target);
            lib.SetReferences();
            Assert.Equal("Test house", lib.ECTProjectData.Name);
            ECTGeometry house = Assert.Single(lib.ECTGeometries);
            Assert.Equal("House", house.Name);
            // The outside unit comes first, then one unit per room.
            Assert.Equal(new[] { ECTGeometryUnit.ECTGEOMETRYUNIT_AUSSEN_UNIQUEID, "101", "102", "104" }, house.ECTGeometryUnits.Select(u => u.UniqueID));
            ECTGeometryUnit kitchen = house.ECTGeometryUnits[1];
            Assert.Equal("Kitchen", kitchen.Name);
            Assert.True(kitchen.Heated);
            // Room values in metres: 20 m² times 2.5 m gives the 50 m³ volume.
            Assert.Equal(20, kitchen.RoomArea, 3);
            Assert.Equal(2.5, kitchen.RoomHeight, 3);
            Assert.Equal(50, kitchen.Volumes.Single().Volume, 3);
            ECTZone zone = Assert.Single(lib.ECTZones);
            Assert.Equal(new[] { "101", "102", "104" }, zone.AssignedECTGeometryUnits.Select(u => u.ECTGeometryUnitUniqueId));

            // The two Slab rows merge into one area and the deleted wall is left out, leaving
            // four.
            Assert.Equal(new[] { "Outer wall", "Inner wall", "Slab", "Roof" }, house.ECTGeometryAreas.Select(a => a.UniqueID));
            ECTGeometryArea slab = house.ECTGeometryAreas[2];
            Assert.Equal(new[] { "101", "104" }, new[] { slab.ECTGeometryUnit1UniqueID, slab.ECTGeometryUnit2UniqueID });
            Assert.Equal(ENUMConstructionType.INTERMEDIATE_FLOOR_NO_HEATFLOW, slab.Construction.CounstructionType);
            Assert.Equal(20, slab.BruttoArea.Single().Area, 3);
            ECTGeometryArea wall = house.ECTGeometryAreas[0];
            // The outer wall is 4 m x 2.5 m = 10 m², which its bounding dimensions repeat.
            Assert.Equal(10, wall.BruttoArea.Single().Area, 3);
            Assert.Equal(4, wall.BoundingDim1, 3);
            Assert.Equal(2.5, wall.BoundingDim2, 3);
            Assert.Equal("101", wall.ECTGeometryUnit1UniqueID);
            Assert.Equal(ECTGeometryUnit.ECTGEOMETRYUNIT_AUSSEN_UNIQUEID, wall.ECTGeometryUnit2UniqueID);
            Assert.Equal("Brick 30", wall.Construction.Name);
            ECTGeometryArea inner = house.ECTGeometryAreas[1];
            Assert.Equal("102", inner.ECTGeometryUnit2UniqueID);
            Assert.Equal(ENUMConstructionType.INTERNAL_WALL, inner.Construction.CounstructionType);
            // The inner wall has no BuildingParts link, yet gets a construction of type
            // INTERNAL_WALL with u = 1.5.
            Assert.Equal(1.5, inner.Construction.Addons.Physics.u, 3);
            Assert.Equal(30, house.ECTGeometryAreas[3].Pitch, 3);
            Assert.Equal(15, house.ECTGeometryAreas[3].BruttoArea.Single().Area, 3);

            // The only window, on the outer wall, with sizes in metres.
            ECTWindowDoor window = Assert.Single(wall.WindowsDoors).WindowDoor;
            Assert.Equal("Window 1", window.Name);
            Assert.Equal(ENUMWindowDoorType.EXTERNALWINDOW, window.WindowDoorType);
            Assert.Equal(1.2, window.Addons.Body.Width, 3);
            Assert.Equal(1.4, window.Addons.Body.Height, 3);
            Assert.Equal(1.1, window.Addons.Physics.u, 3);
            Assert.Equal(0.6, window.Addons.Physics.g, 3);
            // Null, not an empty list, when a wall carries no openings.
            Assert.Null(inner.WindowsDoors);
        }

        [Fact]
        public void WriteProject_IntermediateFileNamesFloorIndexAndWritesPointNumbers()
        {
            GeometryDataSet geo = TestProject.Create();
            TestProject.AddArea(geo, 101, -1, 7, "Unknown area", 2000, 2500, 90);
            WriteProject(geo);

            XmlDocument xDoc = new XmlDocument();
            xDoc.Load(Path.ChangeExtension(Target, ".ecoline"));
            // 12.5 keeps its point under de-DE, so the intermediate file does not depend on the
            // culture.
            Assert.Equal("12.5", xDoc.SelectSingleNode("/EnergyXML/Project/@NorthDirection").Value);
            Assert.Equal("2750.5", xDoc.SelectSingleNode("//Floor/@Height").Value);
            // The area of type 7 is written as a Wall element.
            Assert.Equal("Wall", xDoc.SelectSingleNode("//*[@Name='Unknown area']").Name);
            // Exactly eight Room, Wall and Roof nodes carry a Floor attribute, and each reads 1.
            Assert.Equal(Enumerable.Repeat("1", 8), xDoc.SelectNodes("//Room/@Floor|//Wall/@Floor|//Roof/@Floor").Cast<XmlNode>().Select(n => n.Value));
        }
    }
}
