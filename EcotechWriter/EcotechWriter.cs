/*
 * Exports a geometry dataset as XML. The constructor builds an empty document with fixed section
 * elements, and WriteProject fills those sections from the dataset's tables. It saves the result
 * next to the target path with the extension changed to .ecoline, then hands that file to a
 * converter that writes to the target path itself. All section lookups go through the shared
 * mEcoDoc by tag name, so the skeleton from PrepareXML must exist before WriteProject runs.
 * Conversion failures are reported through the globals trace message and are not thrown.
 */
using System;
using System.Xml;
using GeometryDB;
using System.IO;
using System.Globalization;
using NorriRio;
using ecolineToEcotech;

namespace EcotechWriter
{
    /// <summary>
    /// An instance builds its skeleton once, in the constructor, so a second WriteProject call on
    /// the same instance appends a further copy of every layer, zone, building, room, area and
    /// opening to the same section elements.
    /// </summary>
    public class EcotechWriter
    {  // class: EcotechWriter

        //---------------------------------------------------------------------------
        // Variable
        //---------------------------------------------------------------------------
        private string          mFileName;
        /// <summary>
        /// Number format whose only change is a "." decimal separator; every double attribute is
        /// written with it, so 2.5 is written as "2.5" whatever the current culture is.
        /// </summary>
        private NumberFormatInfo mFormat;
        /// <summary>
        /// Document built by PrepareXML and filled by WriteProject; WriteProject finds each section
        /// with GetElementsByTagName(...).Item(0), which works because each section name occurs
        /// once.
        /// </summary>
        private XmlDocument     mEcoDoc;

        /// <summary>
        /// Supplies String2Double for the stored U, G and glass-factor strings and SendTraceMsg for
        /// conversion errors.
        /// </summary>
        private NorriRio.Globals _globals;

        //---------------------------------------------------------------------------
        // Konstruktor
        //---------------------------------------------------------------------------
        public EcotechWriter(string fileName, NorriRio.Globals glob)
        {
            _globals = glob;
            // Used two ways: its extension is swapped for the intermediate file (for example
            // "house.xml" becomes "house.ecoline"), and the unchanged name is the converter's
            // output path.
            mFileName = fileName;

            mFormat = new NumberFormatInfo();
            // A fresh NumberFormatInfo starts from invariant defaults, so apart from the separator
            // the output matches invariant formatting.
            mFormat.NumberDecimalSeparator = ".";
            //---------------------
            mEcoDoc = PrepareXML();
        } // ctor: EcotechWriter
        //---------------------------------------------------------------------------
        // Methoden
        //---------------------------------------------------------------------------

        //---------------------------------------------------------------------------
        // Methodes: Write File
        //---------------------------------------------------------------------------

        //---------------------------------------------------------------------------
        // Schreibe den ganzen Datensatz in das XML-File
        //---------------------------------------------------------------------------
        public void WriteProject(GeometryDataSet geoDB)
        {
            // Schreibe Projekt-Parameter
            XmlElement xPrjElement = (XmlElement)mEcoDoc.GetElementsByTagName("Project").Item(0);
            // Only the first project row is exported. An empty Projects table makes Rows[0] throw,
            // and a row that is not a ProjectsRow becomes null through the as-cast and throws on
            // the next line.
            GeometryDataSet.ProjectsRow prjRow = geoDB.Projects.Rows[0] as GeometryDataSet.ProjectsRow;
            xPrjElement.SetAttribute("ProjectName", prjRow.ProjectName);
            // Typed-row accessors throw when a column holds DBNull. The empty catch keeps the
            // export going, but if ProjectPath fails then UserName is skipped too, and both
            // attributes are simply left out.
            try
            {
                xPrjElement.SetAttribute("ProjectPath", prjRow.ProjectPath);
                xPrjElement.SetAttribute("UserName", prjRow.UserName);
            }
            catch { }
            xPrjElement.SetAttribute("NorthDirection", prjRow.NorthDirection.ToString(mFormat));
            xPrjElement.SetAttribute("ConstructionType", prjRow.ConstructionType);
            xPrjElement.SetAttribute("BuildingType", prjRow.BuildingType);
            xPrjElement.SetAttribute("Province", prjRow.Province);
            xPrjElement.SetAttribute("Provision", prjRow.Provision);
            xPrjElement.SetAttribute("BuildingYear", prjRow.BuildingYear.ToString());
            //-- save layers
            XmlElement xLayers = (XmlElement)mEcoDoc.GetElementsByTagName("Layers").Item(0);
            // Each layer is written with its Index, the value Room elements use in their Layer
            // attribute.
            foreach (GeometryDataSet.LayersRow row in geoDB.Layers.Rows)
            {
                XmlElement xLayer = mEcoDoc.CreateElement("Layer");
                xLayer.SetAttribute("Index", row.Index.ToString());
                xLayer.SetAttribute("Name", row.Name);
                xLayers.AppendChild(xLayer);
            }
            //-- save zonesTypes
            {
                // Zones are keyed by Index, which Room elements reference. Boolean flags are
                // written with bool.ToString, i.e. "True" or "False".
                XmlElement xZones = (XmlElement)mEcoDoc.GetElementsByTagName("Zones").Item(0);
                foreach (GeometryDataSet.ZonesRow row in geoDB.Zones.Rows)
                {
                    XmlElement xZone = mEcoDoc.CreateElement("Zone");
                    xZone.SetAttribute("Index", row.Index.ToString());
                    xZone.SetAttribute("Name", row.Name);
                    xZone.SetAttribute("Heated", row.Heated.ToString());
                    xZone.SetAttribute("Import", row.Import.ToString());
                    xZones.AppendChild(xZone);
                }
                //-- save buildings
                foreach (GeometryDataSet.BuildingsRow bld in geoDB.Buildings.Rows)
                {
                    // The same Buildings section is looked up again on every iteration; each
                    // building gets its own nested Floors element.
                    XmlElement xBuildings = (XmlElement)mEcoDoc.GetElementsByTagName("Buildings").Item(0);
                    XmlElement xBuilding = mEcoDoc.CreateElement("Building");
                    xBuilding.SetAttribute("Name", bld.Name);
                    xBuilding.SetAttribute("Index", bld.Index.ToString());
                    //-- save floors
                    XmlElement xFloors = mEcoDoc.CreateElement("Floors");
                    // The whole Floors table is scanned for every building, so the cost is
                    // buildings times floors. A floor whose BuildingID matches no building row is
                    // never written.
                    foreach (GeometryDataSet.FloorsRow row in geoDB.Floors.Rows)
                    {
                        if (row.BuildingID == bld.BuildingID)
                        {
                            XmlElement xFloor = mEcoDoc.CreateElement("Floor");
                            xFloor.SetAttribute("Index", row.Index.ToString());
                            xFloor.SetAttribute("Name", row.Name);
                            xFloor.SetAttribute("Height", row.Height.ToString(mFormat));
                            xFloors.AppendChild(xFloor);
                        }
                    }
                    xBuilding.AppendChild(xFloors);
                    xBuildings.AppendChild(xBuilding);
                }
                //-- save rooms                
                XmlElement xRooms = (XmlElement)mEcoDoc.GetElementsByTagName("Rooms").Item(0);
                // Floor and Zone are read through parent relations without a null check, so a room
                // missing either one throws and stops the export before anything is saved. Missing
                // Layer or Building parents fall back to the literal placeholders "Layer" and
                // "Building".
                foreach (GeometryDataSet.RoomBooksRow row in geoDB.RoomBooks.Rows)
                {
                    XmlElement xRoom = mEcoDoc.CreateElement("Room");
                    xRoom.SetAttribute("CadID", row.CadID.ToString());
                    xRoom.SetAttribute("Floor", row.FloorsRow.Index.ToString());
                    if (row.LayersRow != null)
                        xRoom.SetAttribute("Layer", row.LayersRow.Index.ToString());
                    else
                        xRoom.SetAttribute("Layer", "Layer");
                    if (row.BuildingsRow != null)
                        xRoom.SetAttribute("Building", row.BuildingsRow.Index.ToString());
                    else
                        xRoom.SetAttribute("Building", "Building");

                    xRoom.SetAttribute("Zone", row.ZonesRow.Index.ToString());
                    xRoom.SetAttribute("Name", row.Name);
                    xRoom.SetAttribute("Height", row.Height.ToString(mFormat));
                    xRoom.SetAttribute("BruttoArea", row.BruttoArea.ToString(mFormat));
                    xRoom.SetAttribute("BruttoVolume", row.BruttoVolume.ToString(mFormat));
                    // WKT is always written as an empty attribute.
                    xRoom.SetAttribute("WKT", "");
                    xRooms.AppendChild(xRoom);
                }
                //-- save roofs, walls and slabs
                XmlElement xRoofs    = (XmlElement)mEcoDoc.GetElementsByTagName("Roofs").Item(0);
                XmlElement xWalls    = (XmlElement)mEcoDoc.GetElementsByTagName("Walls").Item(0);
                XmlElement xSlabs = (XmlElement)mEcoDoc.GetElementsByTagName("Slabs").Item(0);
                // Areas whose geo properties are marked Deleted are skipped. AreaTypeID selects
                // the element name: 1, 8 and any unlisted id give Wall, 2 and 3 give Slab, and 4
                // gives Roof. The second switch below picks the matching section.
                foreach (GeometryDataSet.AreasRow row in geoDB.Areas.Rows)
                {
                    if (row.GeoPropertiesRow.Deleted)
                        continue;
                    XmlElement xArea;
                    switch (row.AreaTypeID)
                    {
                        case 1:  //--Wall
                        case 8:  //--Virtual wall
                            xArea = mEcoDoc.CreateElement("Wall");
                            break;
                        case 2:  //--Slab
                            xArea = mEcoDoc.CreateElement("Slab");
                            break;
                        case 3:  //--grund 
                            xArea = mEcoDoc.CreateElement("Slab");
                            break;
                        case 4:  //--Roof
                            xArea = mEcoDoc.CreateElement("Roof");
                            break;
                        default: //-- unknown, is wall
                            xArea = mEcoDoc.CreateElement("Wall");
                            break;
                    }
                    xArea.SetAttribute("RoomID", row.RoomBooksRow.CadID.ToString());
                    // Any exception while reading the neighbor room's CadID, such as when there is
                    // no neighbor row, is caught and the attribute is written as "-1".
                    try
                    { xArea.SetAttribute("NeighborRoomID", row.RoomBooksRowByNeighborRoomBooks_Areas.CadID.ToString()); }
                    catch
                    { xArea.SetAttribute("NeighborRoomID", "-1"); }
                    xArea.SetAttribute("Floor", row.RoomBooksRow.FloorsRow.Index.ToString());
                    // UniqueID is the key that Opening elements reference through their ParentID.
                    xArea.SetAttribute("UniqueID", row.UniqueID);
                    xArea.SetAttribute("CadID", row.CadID.ToString());
                    xArea.SetAttribute("Name", row.Name);
                    if (row.SetsRow != null)
                        xArea.SetAttribute("Set", row.SetsRow.Name);
                    else
                        xArea.SetAttribute("Set", "");
                    xArea.SetAttribute("BruttoArea", row.BruttoArea.ToString(mFormat));
                    xArea.SetAttribute("Inclination", row.Inclination.ToString(mFormat));
                    xArea.SetAttribute("Orientation", row.Orientation.ToString(mFormat));
                    xArea.SetAttribute("OrientationString", row.OrientationString);
                    xArea.SetAttribute("Length", row.Length.ToString(mFormat));
                    xArea.SetAttribute("Height", row.Height.ToString(mFormat));
                    xArea.SetAttribute("Width", row.Width.ToString(mFormat));
                    xArea.SetAttribute("EnergyParam1", row.EnergyParam1);
                    string energyparams2 = "";
                    // Without a BuildingParts row, EnergyParam2 stays empty; otherwise the part's
                    // XML string is stored as an attribute value, which XmlDocument escapes on
                    // save.
                    if (row.GeoPropertiesRow.BuildingPartsRow != null)
                        energyparams2 = row.GeoPropertiesRow.BuildingPartsRow.XML;
                    xArea.SetAttribute("EnergyParam2", energyparams2);
                    if (!row.GeoPropertiesRow.IsImage2DNull())
                        xArea.SetAttribute("Image2D", row.GeoPropertiesRow.Image2D);
                    else
                        xArea.SetAttribute("Image2D", "");
                    if (!row.GeoPropertiesRow.IsImage3DNull())
                        xArea.SetAttribute("Image3D", row.GeoPropertiesRow.Image3D);
                    else
                        xArea.SetAttribute("Image3D", "");
                    if (!row.GeoPropertiesRow.IsImage2DTriRectNull())
                        xArea.SetAttribute("Image2DTriRect", row.GeoPropertiesRow.Image2DTriRect);
                    else
                        xArea.SetAttribute("Image2DTriRect", "");
                    // The stored UValue string is parsed by the globals helper with a null format
                    // argument, then re-emitted with mFormat so the written value uses a dot
                    // separator.
                    xArea.SetAttribute("UValue", _globals.String2Double(row.UValue, (NumberFormatInfo)null).ToString(mFormat));
                    // This switch mirrors the one above. Default shares the wall branch, so
                    // unknown types land in Walls, matching their Wall element name. Type 2 is
                    // tagged Position "upper" and type 3 "lower", so an area of type 3 becomes a
                    // Slab with Position="lower" in Slabs.
                    switch (row.AreaTypeID)
                    {
                        case 1:  //--Wall
                        case 8:  //--Virtual wall
                        default: //-- unknown, is wall
                            xWalls.AppendChild(xArea);
                            break;
                        case 2:  //--Slab
                            xArea.SetAttribute("Position", "upper");
                            xSlabs.AppendChild(xArea);
                            break;
                        case 3:  //--grund 
                            xArea.SetAttribute("Position", "lower");
                            xSlabs.AppendChild(xArea);                        
                            break;
                        case 4:  //--Roof
                            xRoofs.AppendChild(xArea);
                            break;
                    }
                }
                //-- save apertures
                XmlElement xOpenings = (XmlElement)mEcoDoc.GetElementsByTagName("Openings").Item(0);
                // Deleted openings are skipped. ParentID links each opening to its Wall, Slab or
                // Roof through the area's UniqueID, and OpeningType comes from the area type's
                // name, not its numeric id.
                foreach (GeometryDataSet.OpeningsRow row in geoDB.Openings.Rows)
                {
                    if (row.GeoPropertiesRow.Deleted)
                        continue;
                    XmlElement xOpening = mEcoDoc.CreateElement("Opening");
                    // A null parent area or area type relation here throws and aborts the export
                    // before the file is saved.
                    xOpening.SetAttribute("ParentID", row.AreasRow.UniqueID.ToString());
                    xOpening.SetAttribute("CadID", (row.CadID).ToString());
                    xOpening.SetAttribute("OpeningType", row.AreaTypesRow.Name);
                    xOpening.SetAttribute("Name", row.Name);
                    if (row.SetsRow != null)
                        xOpening.SetAttribute("Set", row.SetsRow.Name);
                    else
                        xOpening.SetAttribute("Set", "");
                    xOpening.SetAttribute("BruttoArea", row.BruttoArea.ToString(mFormat));
                    xOpening.SetAttribute("Orientation", row.Orientation.ToString(mFormat));
                    xOpening.SetAttribute("OrientationString", row.OrientationString);
                    xOpening.SetAttribute("Length", row.Length.ToString(mFormat));
                    xOpening.SetAttribute("Height", row.Height.ToString(mFormat));
                    xOpening.SetAttribute("EnergyParam1", row.EnergyParam1);
                    string energyparams2 = "";
                    if (row.GeoPropertiesRow.BuildingPartsRow != null)
                        energyparams2 = row.GeoPropertiesRow.BuildingPartsRow.XML;
                    xOpening.SetAttribute("EnergyParam2", energyparams2);
                    if (!row.GeoPropertiesRow.IsImage2DNull())
                        xOpening.SetAttribute("Image2D", row.GeoPropertiesRow.Image2D);
                    else
                        xOpening.SetAttribute("Image2D", "");
                    if (!row.GeoPropertiesRow.IsImage3DNull())
                        xOpening.SetAttribute("Image3D", row.GeoPropertiesRow.Image3D);
                    else
                        xOpening.SetAttribute("Image3D", "");
                    if (!row.GeoPropertiesRow.IsImage2DTriRectNull())
                        xOpening.SetAttribute("Image2DTriRect", row.GeoPropertiesRow.Image2DTriRect);
                    else
                        xOpening.SetAttribute("Image2DTriRect", "");
                    //-- set Standard EnergyParameters
                    xOpening.SetAttribute("UValue", _globals.String2Double(row.UValue, (NumberFormatInfo)null).ToString(mFormat));
                    // GValue and GlassFactor go through the same parse-and-reformat path as
                    // UValue, so each is written as a dot-separated number.
                    xOpening.SetAttribute("GValue", _globals.String2Double(row.GValue, (NumberFormatInfo)null).ToString(mFormat));
                    xOpening.SetAttribute("GlassFactor", _globals.String2Double(row.GlassFactor, (NumberFormatInfo)null).ToString(mFormat));
                    xOpenings.AppendChild(xOpening);
                }




                // The intermediate file must be saved before conversion, because the converter is
                // given its path and reads it from disk.
                mEcoDoc.Save(Path.ChangeExtension(mFileName, ".ecoline"));
                // The converter writes to mFileName itself, so both the .ecoline file and the
                // converted file end up in the same folder.
                ConvertExportToEcotech(Path.ChangeExtension(mFileName, ".ecoline"), prjRow.ProjectName);
            }
        } // WriteProject
        //---------------------------------------------------------------------------
        // Preare the XML-Structur of the Dokument
        //---------------------------------------------------------------------------
        private XmlDocument PrepareXML()
        {
            XmlDocument xDoc = new XmlDocument();
            // The root EnergyXML element carries a Version attribute; every section is appended
            // directly beneath it.
            xDoc.LoadXml("<?xml version=\"1.0\" encoding=\"utf-8\"?><EnergyXML Version=\"0.9\"/>");
            // erstelle Header-Knoten im XML-Struktur
            XmlElement newElement = xDoc.CreateElement("Project");
            // The sections are created in the order Project, Buildings, Rooms, Walls, Openings,
            // Slabs, Roofs, Layers, Zones. The saved file follows this order, not the order in
            // which WriteProject fills them.
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Buildings-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Buildings");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Rooms-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Rooms");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Walls-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Walls");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Openings-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Openings");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Slabs-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Slabs");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Roofs-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Roofs");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Layers-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Layers");
            xDoc.DocumentElement.AppendChild(newElement);
            // erstelle Zones-Knoten im XML-Struktur
            newElement = xDoc.CreateElement("Zones");
            xDoc.DocumentElement.AppendChild(newElement);
            //---------------------
            return xDoc;
        }

        /// <summary>
        /// Exceptions from the converter are caught and traced, so WriteProject returns normally
        /// even when conversion fails, and the .ecoline file is left in place.
        /// </summary>
        private void ConvertExportToEcotech(String orgFileName, String projectName)
        {
            ecolineToecotech converter = new ecolineToecotech();
            try
            { 
                converter.ecolineToEcotech(orgFileName, mFileName, projectName, true);
            }
            catch (Exception ex)
            {
                // Only the exception message is traced, prefixed with a fixed text.
                _globals.SendTraceMsg("Error on converting ecoline xml to Ecotech: " + ex.Message);
            }
        }
    } // class: EcotechWriter
} // Namespace: EcotechWriter
