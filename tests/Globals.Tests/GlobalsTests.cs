/*
 * Checks Globals on its own: refused activation with every feature closed, the demo and assistant
 * project-type arithmetic, what is read from dragged building-part XML, and the area name divider
 * surviving a save and a new Globals.
 */
using NorriRio;
using Xunit;

namespace Globals.Tests
{
    public class GlobalsTests
    {
        [Fact]
        public void ActivationIsRefusedAndTheLicenceChecksStayClosed()
        {
            NorriRio.Globals globals = new NorriRio.Globals();
            string answer;

            // Activation fails for this key and still returns a non-empty answer text.
            Assert.False(globals.Activate("someone", "ANY-KEY-1234", out answer));
            Assert.False(string.IsNullOrEmpty(answer));
            Assert.False(globals.isActivated);
            Assert.False(globals.IsFeatureEnabled(ecolineFeatures.ADD_WALLS));
            Assert.False(globals.IsFeatureEnabled(ecolineFeatures.BuildingAssistant));
            // project types: 0 import, 1 assistant, +10 without activation
            Assert.True(globals.IsDemoProject(10));
            // 11 is the assistant type plus 10, so it counts both as demo and as assistant
            // project; 10 is import plus 10 and is not an assistant project.
            Assert.True(globals.IsDemoProject(11));
            Assert.False(globals.IsDemoProject(0));
            Assert.True(globals.IsBAProject(11));
            Assert.False(globals.IsBAProject(10));
        }

        [Fact]
        public void DraggedBuildingPartXmlGivesTypeNameUValueAndSize()
        {
            NorriRio.Globals globals = new NorriRio.Globals();
            string window = "<ECTClasslib><ECTWindowDoors><Item><Name>W1</Name><WindowDoorType>EXTERNALWINDOW</WindowDoorType>" +
                "<Addons><Physics><u>1.1</u></Physics><Body><Height>1.4</Height></Body></Addons></Item></ECTWindowDoors></ECTClasslib>";
            string wall = "<ECTClasslib><ECTConstructions><Item><Name>AW 30</Name><CounstructionType>INTERNAL_WALL</CounstructionType>" +
                "</Item></ECTConstructions></ECTClasslib>";

            Assert.Equal(PrimitiveType.OPENING, globals.GetDragDropTypeFromXML(window));
            Assert.Equal(PrimitiveType.Wall_Int, globals.GetDragDropTypeFromXML(wall));
            Assert.Equal("W1", globals.GetNameFromQuavolioDragEventString(window));
            Assert.Equal("AW 30", globals.GetNameFromEcotechDragEventString(wall));
            Assert.Equal("1.1", globals.GetUValueFromEnergyParam(window));
            // The wall XML has no Physics element, so the U-value comes back as "0".
            Assert.Equal("0", globals.GetUValueFromEnergyParam(wall));
            Assert.Equal(1.4, globals.GetOpeningHeightFromEnergyParam(window));
            // The window XML has no Width element; the test expects 1.9 here.
            Assert.Equal(1.9, globals.GetOpeningWidthFromEnergyParam(window));
        }

        [Fact]
        public void AreaNameDividerComesBackAfterARestartWithItsSpaces()
        {
            NorriRio.Globals globals = new NorriRio.Globals();
            try
            {
                // One divider has spaces at its edges and the other is a single space; a new
                // Globals reads them back from the saved settings, so the spaces must survive
                // storage.
                foreach (string divider in new[] { " - ", " " })
                {
                    globals.AppSettings.App_AreaNameDivider = divider;
                    globals.AppSettings.Save();
                    Assert.Equal(divider, new NorriRio.Globals().AppSettings.App_AreaNameDivider);
                }
            }
            finally
            {
                // Reset restores the defaults, and the last assertion with a new Globals shows the
                // stored value returns to "_" as well, so later runs start from the default.
                globals.AppSettings.Reset();
            }
            Assert.Equal("_", globals.AppSettings.App_AreaNameDivider);
            Assert.Equal("_", new NorriRio.Globals().AppSettings.App_AreaNameDivider);
        }
    }
}
