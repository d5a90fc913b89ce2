using System;
using System.Collections;
using System.IO;
using Xunit;

namespace ADEWrapper.Tests
{
    public class HostTests : IDisposable
    {
        private readonly string _folder;
        private readonly string _drawing;

        public HostTests()
        {
            // A new GUID per instance keeps the folders of separate tests apart, since xUnit
            // builds one instance per test.
            _folder = Path.Combine(Path.GetTempPath(), "cadhost-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_folder);
            _drawing = Path.Combine(_folder, "drawing.xml");
            // Window 17 carries two hotspot variables; the connected test reads the second one
            // back as (220.5, -30).
            File.WriteAllText(_drawing, "<Drawing><Windows><Window ID=\"17\"><Variables>" +
                "<Variable Name=\"_hotspot0\" x=\"120.5\" y=\"-30\"/><Variable Name=\"_hotspot1\" x=\"220.5\" y=\"-30\"/>" +
                "</Variables></Window></Windows></Drawing>");
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, null);
            Directory.Delete(_folder, true);
        }

        [Fact]
        public void ConnectedHostExportsTheDrawingAndAnswers()
        {
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, _drawing);
            string export = Path.Combine(_folder, "export.xml");
            using (ADEWrapper wrapper = new ADEWrapper())
            {
                Assert.True(wrapper.ADEConnect());

                // The export command names its target file in quotes. The connected host writes
                // the drawing there unchanged, so the two texts must be equal.
                wrapper.SendCommandString("systemdialog xml LAYER DOOR WINDOW SINGLE SLAB ROOF ROOMBOOK ; \"" + export + "\"");
                Assert.Equal(File.ReadAllText(_drawing), File.ReadAllText(export));

                ADEPoint hotspot = new ADEVariable().GetPointVariable(17, "_hotspot1");
                Assert.Equal(220.5, hotspot.X, 6);
                Assert.Equal(-30, hotspot.Y, 6);

                wrapper.ShowIDsInARCHline(new ArrayList { 17, 23 }, true);
                // Requests lists what the host received, newest last; the IDs go out
                // space-separated.
                Assert.Equal("show 17 23 zoom", CADHost.Host.Requests[CADHost.Host.Requests.Count - 1]);
                Profiles.Polygon(Profiles.Rect(0, 0, 10, 10)).DrawInARCHline();
                Assert.StartsWith("draw <Profile ", CADHost.Host.Requests[CADHost.Host.Requests.Count - 1]);
            }
        }

        [Fact]
        public void WithoutADrawingTheHostIsNotConnected()
        {
            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, null);
            string export = Path.Combine(_folder, "export.xml");
            ADEWrapper wrapper = new ADEWrapper();

            // With the setting null, connecting fails and the export command writes nothing. A
            // setting that names an absent file fails as well.
            Assert.False(wrapper.ADEConnect());
            wrapper.SendCommandString("systemdialog xml LAYER ; \"" + export + "\"");
            Assert.False(File.Exists(export));

            Environment.SetEnvironmentVariable(CADHost.Host.DrawingSetting, Path.Combine(_folder, "missing.xml"));
            Assert.False(wrapper.ADEConnect());
        }
    }
}
