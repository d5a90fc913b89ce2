/*
 * Drives the assistant form through its real modal loop and checks what it writes into a fresh
 * GeometryDataSet, plus one round trip through the drawing canvas. Run opens the form with
 * ShowDialog and posts the test's steps with BeginInvoke from the Shown handler, so they run
 * inside the dialog's message loop once the window is up. The steps must end the dialog
 * themselves, here by clicking btOK, or ShowDialog does not return. Private controls are reached
 * by reflection through Field. xUnit builds a new class instance per test, so each test starts on
 * its own empty data set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Clipper;
using ComponentFactory.Krypton.Toolkit;
using GeometryDB;
using NorriRio;
using Xunit;

// the forms and the resource readers Mono loads for them are not made for several threads at once
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BuildingAssistant.Tests
{
    /// <summary>
    /// The assistant window as the main window opens it: modal, on a new data set; the steps run once it is shown
    /// </summary>
    public class BuildingAFormTests
    {
        /// <summary>
        /// The form writes into this set, and the asserts read it back after ShowDialog has
        /// returned.
        /// </summary>
        private readonly GeometryDataSet _data = new GeometryDataSet();

        /// <summary>
        /// A wrong field name makes GetField return null, so the call throws NullReferenceException
        /// rather than failing an assert; a field of another type throws InvalidCastException.
        /// </summary>
        private static T Field<T>(BuildingAForm form, string name)
        {
            return (T)typeof(BuildingAForm).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        private DialogResult Run(Action<BuildingAForm> steps)
        {
            using (BuildingAForm form = new BuildingAForm(new NorriRio.Globals(), _data))
            {
                // BeginInvoke queues the steps rather than running them in Shown, so they start
                // after the handler returns, inside ShowDialog's loop, where nested modal boxes
                // can pump messages too.
                form.Shown += (sender, e) => form.BeginInvoke(new Action(() => steps(form)));
                // Returns whatever DialogResult the steps leave; the using disposes the form only
                // after the modal loop has ended.
                return form.ShowDialog();
            }
        }

        /// <summary>
        /// Single throws unless the room has exactly one area of type 3, so every use also checks
        /// that no room gets two of them.
        /// </summary>
        private GeometryDataSet.AreasRow FloorArea(GeometryDataSet.RoomBooksRow room)
        {
            return _data.Areas.Cast<GeometryDataSet.AreasRow>().Single(a => a.RoomBookID == room.RoomBookID && a.AreaTypeID == 3);
        }

        [Fact]
        public void FormOpensOnAnEmptyDataSetAndOkWritesItsBuilding()
        {
            // Clicking OK at once, with nothing edited, must still close with OK and leave the
            // form's default building in the data set.
            Assert.Equal(DialogResult.OK, Run(form => Field<Button>(form, "btOK").PerformClick()));

            Assert.Equal(11, _data.Projects[0].ProjectType);       // not activated: a demo project
            Assert.Equal(1, _data.Buildings.Count);
            Assert.Equal(1, _data.Floors.Count);
            GeometryDataSet.RoomBooksRow room = _data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Single();
            Assert.Equal("Room 1/1", room.Name);
            // Sizes are in millimetres, as in BuildingAssistantTests where a 10000 x 8000 shape
            // gives 80e6, so 75e6 is 75 m².
            Assert.Equal(75e6, room.BruttoArea, 0);
            var areas = _data.Areas.Cast<GeometryDataSet.AreasRow>().Where(a => a.RoomBookID == room.RoomBookID).ToList();
            Assert.Equal(4, areas.Count(a => a.AreaTypeID == 1));
            Assert.Equal(75e6, areas.Single(a => a.AreaTypeID == 3).BruttoArea, 0);
            Assert.Equal(75e6, areas.Single(a => a.AreaTypeID == 2).BruttoArea, 0);
        }

        [Fact]
        public void CopiedFloorKeepsTheRoomsBaseHeightAndDeletingTheLowerFloorKeepsItsHeight()
        {
            // Read inside the steps, because the copied room is deleted again before Run returns.
            string copiedFloorArea = null;
            Run(form =>
            {
                Field<NumericUpDown>(form, "nudOffsetZ").Value = 0.5m;              // room 1/1 stands 0.5 m above its floor
                Field<KryptonCommand>(form, "cmdCopyFloor").PerformExecute();       // floor 2 (3 m up) with a copy of it
                // The last room is the copy on floor 2: 3000 mm floor elevation plus the 500 mm
                // offset gives the 3500 asserted below.
                copiedFloorArea = FloorArea(_data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Last()).GeoPropertiesRow.ReferencePoint;
                Field<NumericUpDown>(form, "numValFloorHeight").Value = 3.2m;      // floor 2 is shown: 3.2 m high
                // Going back to floor 1 makes it the floor the delete button acts on.
                Field<NumericUpDown>(form, "nudActualFloor").Value = 1;
                // The confirmation is modal and blocks PerformClick; this timer's Tick still runs
                // in that nested loop and answers Yes for every other modal form open at that
                // moment.
                Timer answer = new Timer { Interval = 50, Enabled = true };        // "really delete?" - yes
                answer.Tick += (sender, e) =>
                {
                    // ToList copies the form list first, since setting DialogResult closes a
                    // dialog and may change Application.OpenForms during the loop.
                    foreach (Form dialog in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Modal).ToList())
                        dialog.DialogResult = DialogResult.Yes;
                };
                Field<Button>(form, "btFloorDelete").PerformClick();
                // Disposed as soon as PerformClick returns, so it cannot answer later dialogs.
                answer.Dispose();
                Field<Button>(form, "btOK").PerformClick();
            });

            Assert.Equal("0,0,3500", copiedFloorArea);
            GeometryDataSet.FloorsRow floor = _data.Floors.Cast<GeometryDataSet.FloorsRow>().Single();
            // With floor 1 gone, floor 2 becomes index 1 at elevation 0 and keeps the 3200 mm
            // height set while it was shown.
            Assert.Equal(1, floor.Index);
            Assert.Equal(3200, floor.Height);
            Assert.Equal(0, floor.Elevation);
            GeometryDataSet.RoomBooksRow room = _data.RoomBooks.Cast<GeometryDataSet.RoomBooksRow>().Single();
            Assert.Equal("Room 2/1", room.Name);
            Assert.Equal(floor.FloorID, room.FloorID);
            // The surviving room keeps its 500 mm offset, now measured from elevation 0.
            Assert.Equal("0,0,500", FloorArea(room).GeoPropertiesRow.ReferencePoint);
            // No area of the deleted room is left behind.
            Assert.All(_data.Areas.Cast<GeometryDataSet.AreasRow>(), a => Assert.Equal(room.RoomBookID, a.RoomBookID));
        }

        [Fact]
        public void DrawingCanvasGivesBackAPolygonWithAHoleAsTwoRings()
        {
            // A 1000 x 800 outer ring and a triangular hole inside it, wound opposite to the outer
            // ring.
            var outer = new List<IntPoint> { new IntPoint(0, 0), new IntPoint(1000, 0), new IntPoint(1000, 800), new IntPoint(0, 800) };
            var hole = new List<IntPoint> { new IntPoint(300, 300), new IntPoint(300, 500), new IntPoint(600, 500) };
            using (DrawingCanvas canvas = new DrawingCanvas())
            {
                canvas.Polygon = new ClipperPolygon(new List<List<IntPoint>> { outer, hole });
                ClipperPolygon back = canvas.Polygon;

                // Compared ring by ring and point by point as text, so the canvas must keep ring
                // order, point order and starting points.
                Assert.Equal(new[] { outer, hole }.Select(r => r.Select(p => p.X + "," + p.Y)),
                    back.PolyPoly.Select(r => r.Select(p => p.X + "," + p.Y)));
            }
        }
    }
}
