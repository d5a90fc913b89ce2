using System;
using System.IO;
using System.Linq;
using System.Xml;
using GeometryDB;
using Xunit;

namespace ARCHlineReader.Tests
{
    // The CAD host stand-in runs while CADHOST_DRAWING names a drawing export; the tests set it, so they run one after another.
    public class ReaderTests : IDisposable
    {
        private readonly string _dir = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// One Globals per test instance; its settings (activation, choosing buildings) change what
        /// ReadData imports.
        /// </summary>
        private readonly NorriRio.Globals _globals = new NorriRio.Globals();
        private readonly string _temp = Path.Combine(Path.GetTempPath(), "ReaderTests" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Filled by the progress handler that Import attaches, one "pos/max text" entry per event.
        /// </summary>
        private readonly System.Collections.Generic.List<string> _progress = new System.Collections.Generic.List<string>();

        public ReaderTests()
        {
            Directory.CreateDirectory(_temp);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, null);
            Directory.Delete(_temp, true);
        }

        private string Drawing { get { return Path.Combine(_dir, "TwoRooms.xml"); } }

        // the import as the main window runs it: reader, ReadData, EnergyProject.SaveToDataSet
        private GeometryDataSet Import(string hostDrawing, string file)
        {
            // The host serves hostDrawing, while file is the path given to the reader. The two
            // differ when the reader must get an export from the host.
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, hostDrawing);
            ARCHlineReader reader = new ARCHlineReader(_dir, file, _globals);
            Assert.True(reader.IsConnectedToARCHline);
            // The handler is attached after the constructor, so only the progress that ReadData
            // raises is collected.
            reader.ProgressEvent += (sender, e) => _progress.Add(e.pos + "/" + e.max + " " + e.progressText);
            Assert.True(reader.ReadData());
            return reader.EnergyProject.SaveToDataSet();
        }

        // the drawing export with one change, saved in the temporary folder
        private string ChangedDrawing(string name, Action<XmlDocument> change)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(Drawing);
            change(doc);
            string file = Path.Combine(_temp, name);
            // The copy goes to the temporary folder, so the export beside the binaries stays
            // unchanged for other tests.
            doc.Save(file);
            return file;
        }

        private static GeometryDataSet.AreasRow[] Areas(GeometryDataSet data, string room, int areaType)
        {
            // Sorting by Orientation fixes the order the assertions index. For the first room's
            // walls that order is N, O, S, W, so index 2 is the south wall.
            return data.Areas.Cast<GeometryDataSet.AreasRow>().Where(a => a.AreaTypeID == areaType && a.RoomBooksRow.Name == room).OrderBy(a => a.Orientation).ToArray();
        }

        [Fact]
        public void ReadDataOfAnExportFileGivesRoomsWallsWindowSlabsAndRoof()
        {
            GeometryDataSet data = Import(Drawing, Drawing);

            Assert.Equal(new[] { "Wohnen", "Atelier" }, data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Select(r => r.Name).ToArray());
            Assert.Equal(90, data.Projects[0].NorthDirection);
            // Six steps: one for the project data, four reading steps and one for converting.
            Assert.Equal(new[] { "1/6 Reading ProjectData", "2/6 Reading Data", "3/6 Reading Data", "4/6 Reading Data", "5/6 Reading Data", "6/6 Converting Data" }, _progress.ToArray());

            // walls: areas in mm², orientation from the north direction (north along +y)
            GeometryDataSet.AreasRow[] wallsA = Areas(data, "Wohnen", (int)Geometry.Primitive.PrimitiveType.Wall);
            Assert.Equal(new[] { "N", "O", "S", "W" }, wallsA.Select(a => a.OrientationString).ToArray());
            Assert.Equal(new[] { 12e6, 15e6, 12e6, 15e6 }, wallsA.Select(a => Math.Round(a.BruttoArea)).ToArray());
            GeometryDataSet.AreasRow[] wallsB = Areas(data, "Atelier", (int)Geometry.Primitive.PrimitiveType.Wall);
            Assert.Equal(new[] { 16e6, 17.5e6, 12e6, 17.5e6 }, wallsB.Select(a => Math.Round(a.BruttoArea)).ToArray());
            Assert.Equal(new[] { "AW", "IW", "AW", "AW" }, wallsA.Select(a => a.Name).ToArray());

            // the window sits on the south wall of the first room, which loses its area
            GeometryDataSet.OpeningsRow window = data.Openings.Cast<GeometryDataSet.OpeningsRow>().Single();
            GeometryDataSet.AreasRow south = wallsA[2];
            Assert.Equal(south.AreaID, window.AreaID);
            Assert.Equal((int)Geometry.Primitive.PrimitiveType.Window, window.AreaTypeID);
            Assert.Equal("S", window.OrientationString);
            // The window's 1.44e6 is taken off the 12e6 south wall, leaving 10.56e6 net.
            Assert.Equal(1.44e6, window.BruttoArea);
            Assert.Equal(12e6 - 1.44e6, Math.Round(south.NettoArea));

            // floors below, the ceiling above, the pitched roof
            Assert.Equal(20e6, Math.Round(Areas(data, "Wohnen", (int)Geometry.Primitive.PrimitiveType.Floor).Single().BruttoArea));
            Assert.Equal(20e6, Math.Round(Areas(data, "Wohnen", (int)Geometry.Primitive.PrimitiveType.Slab).Single().BruttoArea));
            Assert.Single(Areas(data, "Atelier", (int)Geometry.Primitive.PrimitiveType.Floor));
            Assert.Empty(Areas(data, "Atelier", (int)Geometry.Primitive.PrimitiveType.Slab));
            GeometryDataSet.AreasRow roof = Areas(data, "Atelier", (int)Geometry.Primitive.PrimitiveType.RoofPlane).Single();
            Assert.Equal("S", roof.OrientationString);
            // 11.31° is atan 0.2, and 20396078 = 20e6 × √(1 + 0.2²), which is a 20e6 plan area
            // tilted at that slope.
            Assert.Equal(11.31, Math.Round(roof.Inclination, 2));
            Assert.Equal(20396078, Math.Round(roof.BruttoArea), 0);
        }

        [Fact]
        public void SurfacesOfARoundWallEachKeepTheirSector()
        {
            string round = Path.Combine(_dir, "RoundRoom.xml");
            GeometryDataSet data = Import(round, round);

            GeometryDataSet.AreasRow[] walls = Areas(data, "Rund", (int)Geometry.Primitive.PrimitiveType.Wall);
            // Each of the two surfaces keeps its own 1.2e6, and the single opening is tied to one
            // of them.
            Assert.Equal(new[] { 1.2e6, 1.2e6 }, walls.Select(a => a.BruttoArea).ToArray());
            Assert.Contains(data.Openings.Cast<GeometryDataSet.OpeningsRow>().Single().AreaID, walls.Select(a => a.AreaID));
        }

        [Fact]
        public void ImportFromTheRunningHostAsksForTheExport()
        {
            string export = Path.Combine(_temp, "export.xml");
            // export does not exist yet, so the reader has to get the drawing from the host, which
            // writes it to that path.
            GeometryDataSet data = Import(Drawing, export);

            Assert.True(File.Exists(export));
            Assert.Equal(2, data.RoomBooks.Count);
        }

        [Fact]
        public void WithoutActivationOnlyTheFirstBuildingIsImportedAsDemoProject()
        {
            // Fresh Globals are not activated. The import is then limited to the first building,
            // "Haus", and the project gets type 10.
            Assert.False(_globals.isActivated);
            GeometryDataSet data = Import(Drawing, Drawing);

            Assert.Equal("Haus", data.Buildings.Cast<GeometryDataSet.BuildingsRow>().Single().Name);
            Assert.DoesNotContain(data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>(), r => r.Name == "Garage");
            Assert.Equal(10, data.Projects[0].ProjectType);
        }

        [Fact]
        public void RoomsGetTheirSetAndSlabsTheirOwnCadID()
        {
            // Set up by hand instead of through Import, because the test also needs the reader's
            // EnergyProject objects and not just the data set.
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, Drawing);
            ARCHlineReader reader = new ARCHlineReader(_dir, Drawing, _globals);
            Assert.True(reader.ReadData());
            GeometryDataSet data = reader.EnergyProject.SaveToDataSet();

            foreach (GeometryDataSet.RoomBooksRow room in data.RoomBooks)
            {
                GeometryDataSet.SetsRow set = data.Sets.Cast<GeometryDataSet.SetsRow>().Single(s => s.SetID == room.SetID);
                Assert.Equal("Raum", set.Name);
                Assert.Equal(0, set.SetType);
            }

            Geometry.Building house = (Geometry.Building)reader.EnergyProject.Buildings[0];
            int[] slabIDs = house.Slabs.Cast<Geometry.Slab>().Select(s => s.CadID).ToArray();
            Assert.Equal(3, slabIDs.Length);
            // Distinct must drop none: three slabs need three different CadIDs.
            Assert.Equal(slabIDs.Length, slabIDs.Distinct().Count());
        }

        [Fact]
        public void LargeRoomIDsStillGiveSlabsTheirOwnCadID()
        {
            // Only Wohnen's ID changes, to 300000; the three slabs must still get different
            // CadIDs.
            string file = ChangedDrawing("largeids.xml", doc => doc.SelectSingleNode("/ARCHlineXP/Roombooks/Roombook[@RoomName='Wohnen']/@ID").Value = "300000");

            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, file);
            ARCHlineReader reader = new ARCHlineReader(_dir, file, _globals);
            Assert.True(reader.ReadData());

            Geometry.Building house = (Geometry.Building)reader.EnergyProject.Buildings[0];
            Assert.Equal(3, house.Slabs.Cast<Geometry.Slab>().Select(s => s.CadID).Distinct().Count());
        }

        [Fact]
        public void ARoomThatCannotBeReadIsReported()
        {
            // An unknown layer name makes Atelier unreadable. The import carries on with Wohnen
            // alone and reports the lost room on Trace.
            string file = ChangedDrawing("unknownlayer.xml", doc => doc.SelectSingleNode("/ARCHlineXP/Roombooks/Roombook[@RoomName='Atelier']/GeneralParams/Attributes/@LayerName").Value = "Unknown");
            StringWriter trace = new StringWriter();
            System.Diagnostics.TextWriterTraceListener listener = new System.Diagnostics.TextWriterTraceListener(trace);
            System.Diagnostics.Trace.Listeners.Add(listener);
            try
            {
                GeometryDataSet data = Import(file, file);
                Assert.Equal(new[] { "Wohnen" }, data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Select(r => r.Name).ToArray());
            }
            finally
            {
                // Trace listeners are global, so this one is removed even when the import throws.
                System.Diagnostics.Trace.Listeners.Remove(listener);
            }
            listener.Flush();
            Assert.Contains("Room 202 could not be read", trace.ToString());
        }

        [Fact]
        public void ChosenBuildingsOnlyAreImported()
        {
            _globals.AppSettings.ALReader_ChooseBuildings = true;
            string[] listed = null;
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 100 };
            // Windows Forms timer ticks run on this thread's message loop. The handler polls every
            // 100 ms until a BuildingChooseDlg is open, then stops the timer, records the listed
            // buildings and closes the dialog without a choice.
            timer.Tick += (sender, e) =>
            {
                BuildingChooseDlg dlg = System.Windows.Forms.Application.OpenForms.OfType<BuildingChooseDlg>().FirstOrDefault();
                if (dlg == null)
                    return;
                timer.Stop();
                listed = dlg.clbBuildings.Items.Cast<object>().Select(b => b.ToString()).ToArray();
                dlg.Close();
            };
            timer.Start();

            GeometryDataSet data = Import(Drawing, Drawing);

            Assert.Equal(new[] { "Haus" }, listed);
            // Closing the dialog without a choice leaves no building and no room to import.
            Assert.Equal(0, data.Buildings.Count);
            Assert.Equal(0, data.RoomBooks.Count);
        }

        [Fact]
        public void WithoutRunningHostTheReaderIsNotConnected()
        {
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, null);
            // With no host setting and no file, the reader is not connected.
            ARCHlineReader reader = new ARCHlineReader(_dir, Path.Combine(_temp, "missing.xml"), _globals);

            Assert.False(reader.IsConnectedToARCHline);
        }

        [Fact]
        public void ExportWithoutRoomsGivesADataSetWithoutRooms()
        {
            // RemoveAll strips the Roombooks node of its children and attributes, so no room
            // reaches the data set.
            string file = ChangedDrawing("norooms.xml", doc => doc.SelectSingleNode("/ARCHlineXP/Roombooks").RemoveAll());

            GeometryDataSet data = Import(file, file);

            Assert.Equal(0, data.RoomBooks.Count);
            Assert.Equal(0, data.Areas.Count);
        }
    }
}
