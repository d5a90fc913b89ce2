/*
 * Converts an energy export into a project file in a fixed order of passes: buildings, zones,
 * rooms, areas, then openings. Each pass keys its results in a dictionary so that later passes can
 * find their parent. Rooms find their zone and building by index, areas find their room by RoomID,
 * and openings find their area by ParentID. An element whose parent was skipped is skipped too, so
 * leaving out a zone also drops its rooms, their areas and their openings. Constructions and
 * windows/doors come from serialised building parts where present, and otherwise from plain U- and
 * g-values.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;
using TORRODOR.ECTClasslib;

namespace ecolineToEcotech
{
    //---------------------------------------------------------------------------
    // Converts the EnergyXML file of EcotechWriter (mm, mm², mm³) into the
    // project file of the energy program: an ECTClasslib (m, m², m³) with
    // project data, one geometry per building, a geometry unit per room,
    // a geometry area per wall/slab/roof with its windows/doors, and zones.
    //---------------------------------------------------------------------------
    public class ecolineToecotech
    {  // class: ecolineToecotech

        /// <summary>
        /// Parses and formats with "." as the decimal separator whatever the system culture. So
        /// "2.5" is read as 2.5, and construction IDs look the same on every machine.
        /// </summary>
        private NumberFormatInfo mFormat;
        private ECTClasslibUtils mUtils = new ECTClasslibUtils();

        public ecolineToecotech()
        {
            mFormat = new NumberFormatInfo();
            mFormat.NumberDecimalSeparator = ".";
        } // ctor: ecolineToecotech

        //---------------------------------------------------------------------------
        // Reads ecolineFile and writes ecotechFile; an existing ecotechFile is
        // replaced only when overwrite is set.
        //---------------------------------------------------------------------------
        public void ecolineToEcotech(string ecolineFile, string ecotechFile, string projectName, bool overwrite)
        {
            // The existence check runs before any reading, so nothing is converted when the target
            // exists and overwrite is off.
            if (!overwrite && File.Exists(ecotechFile))
                throw new IOException("File already exists: " + ecotechFile);

            XmlDocument xDoc = new XmlDocument();
            xDoc.Load(ecolineFile);
            // xPrj supplies every building's year, so the export needs a Project element whenever
            // it has buildings.
            XmlElement xPrj = (XmlElement)xDoc.SelectSingleNode("/EnergyXML/Project");

            ECTClasslib lib = new ECTClasslib();
            lib.SchemaVersion = ENUMSchemaVersion.SchemaVersion_12;
            lib.ECTProjectData = new ECTProjectData();
            lib.ECTProjectData.Name = projectName;
            lib.ECTProjectData.DateCreated = DateTime.Now;

            //-- buildings
            Dictionary<string, ECTGeometry> geometries = new Dictionary<string, ECTGeometry>();
            // Buildings are keyed by their Index attribute. A repeated Index replaces the
            // dictionary entry, but both geometries stay in the library.
            foreach (XmlElement xBuilding in xDoc.SelectNodes("/EnergyXML/Buildings/Building"))
            {
                ECTGeometry geo = new ECTGeometry();
                geo.Name = xBuilding.GetAttribute("Name");
                geo.UniqueID = "Building" + xBuilding.GetAttribute("Index");
                geo.BuildingYear = xPrj.GetAttribute("BuildingYear");
                geometries[xBuilding.GetAttribute("Index")] = geo;
                lib.AddECTGeometry(geo);
            }
            //-- zones; rooms of zones not to import are left out
            Dictionary<string, ECTZone> zones = new Dictionary<string, ECTZone>();
            Dictionary<string, bool> zonesHeated = new Dictionary<string, bool>();
            foreach (XmlElement xZone in xDoc.SelectNodes("/EnergyXML/Zones/Zone"))
            {
                // Heated is recorded for every zone, imported or not, and is true only for the
                // exact string "True". A zone is skipped only when Import is exactly "False"; a
                // missing attribute imports it.
                zonesHeated[xZone.GetAttribute("Index")] = xZone.GetAttribute("Heated") == bool.TrueString;
                if (xZone.GetAttribute("Import") == bool.FalseString)
                    continue;
                ECTZone zone = new ECTZone();
                zone.Name = xZone.GetAttribute("Name");
                zone.UniqueID = "Zone" + xZone.GetAttribute("Index");
                zones[xZone.GetAttribute("Index")] = zone;
                lib.AddECTZone(zone);
            }
            //-- rooms
            Dictionary<string, ECTGeometry> roomGeometries = new Dictionary<string, ECTGeometry>();
            foreach (XmlElement xRoom in xDoc.SelectNodes("/EnergyXML/Rooms/Room"))
            {
                ECTZone zone;
                // Rooms in unknown or skipped zones are left out. A room with an unknown building
                // goes to the first geometry, which is created on demand.
                if (!zones.TryGetValue(xRoom.GetAttribute("Zone"), out zone))
                    continue;
                ECTGeometry geo;
                if (!geometries.TryGetValue(xRoom.GetAttribute("Building"), out geo))
                    geo = GetFirstGeometry(lib, projectName);
                ECTGeometryUnit unit = new ECTGeometryUnit();
                unit.Name = xRoom.GetAttribute("Name");
                unit.UniqueID = xRoom.GetAttribute("CadID");
                unit.Type = ENUMECTGeometryUnitType.Interior;
                // This lookup cannot fail, because zones only holds indices that zonesHeated also
                // holds.
                unit.Heated = zonesHeated[xRoom.GetAttribute("Zone")];
                // Sizes arrive in millimetres: Height 2500 gives 2.5 m, BruttoArea 20000000 gives
                // 20 m², and BruttoVolume 50000000000 gives 50 m³.
                unit.RoomHeight = (float)(GetNumber(xRoom, "Height") / 1000);
                unit.RoomArea = (float)(GetNumber(xRoom, "BruttoArea") / 1000000);
                ECTGeometryUnitVolume volume = new ECTGeometryUnitVolume();
                volume.Name = unit.Name;
                volume.Type = ENUMECTGeometryVolumeType.Direkt;
                volume.Sign = "+";
                volume.Volume = (float)(GetNumber(xRoom, "BruttoVolume") / 1000000000);
                unit.AddVolume(volume);
                geo.AddECTGeometryUnit(unit);
                lib.AddAssignedECTGeometryUnitToECTZone(zone, unit.UniqueID);
                // Rooms are keyed by CadID, which is also the unit's UniqueID and the value that
                // areas refer to in RoomID.
                roomGeometries[unit.UniqueID] = geo;
            }
            //-- walls, slabs and roofs
            Dictionary<string, ECTGeometryArea> areas = new Dictionary<string, ECTGeometryArea>();
            // The union path returns walls, slabs and roofs together in document order.
            foreach (XmlElement xArea in xDoc.SelectNodes("/EnergyXML/Walls/Wall|/EnergyXML/Slabs/Slab|/EnergyXML/Roofs/Roof"))
            {
                ECTGeometry geo;
                // an area between two rooms stands in both, under one UniqueID: the first of them holds both rooms
                if (!roomGeometries.TryGetValue(xArea.GetAttribute("RoomID"), out geo) || areas.ContainsKey(xArea.GetAttribute("UniqueID")))
                    continue;
                ECTGeometryArea area = new ECTGeometryArea();
                area.Name = xArea.GetAttribute("Name");
                area.UniqueID = xArea.GetAttribute("UniqueID");
                area.ECTGeometryUnit1UniqueID = xArea.GetAttribute("RoomID");
                // NeighborRoomID "-1" marks a boundary to the outside, which is linked to the
                // outside unit ID.
                bool toOutside = xArea.GetAttribute("NeighborRoomID") == "-1";
                area.ECTGeometryUnit2UniqueID = toOutside ? ECTGeometryUnit.ECTGEOMETRYUNIT_AUSSEN_UNIQUEID : xArea.GetAttribute("NeighborRoomID");
                // Orientation and inclination are taken as they are; only lengths and areas are
                // scaled to metres.
                area.Orientation = (float)GetNumber(xArea, "Orientation");
                area.Pitch = (float)GetNumber(xArea, "Inclination");
                area.BoundingDim1 = (float)(GetNumber(xArea, "Length") / 1000);
                area.BoundingDim2 = (float)(GetNumber(xArea, "Height") / 1000);
                ECTGeometryShape shape = new ECTGeometryShape();
                shape.Name = area.Name;
                shape.Type = ENUMECTGeometryShapeType.Direkt;
                shape.Sign = "+";
                shape.Area = (float)(GetNumber(xArea, "BruttoArea") / 1000000);
                area.AddBruttoArea(shape);
                // Image2D, when present, is Base64 text that is decoded into the shape picture.
                if (xArea.GetAttribute("Image2D") != "")
                    area.ShapePicture = Convert.FromBase64String(xArea.GetAttribute("Image2D"));

                // The element name decides the type. A wall is external or internal by its
                // neighbour, and a slab between rooms is an intermediate floor. A slab to the
                // outside with Position "lower" is a ground floor. Roofs and any other slab to the
                // outside stay ROOF.
                ENUMConstructionType type = ENUMConstructionType.ROOF;
                if (xArea.Name == "Wall")
                    type = toOutside ? ENUMConstructionType.EXTERNAL_WALL : ENUMConstructionType.INTERNAL_WALL;
                else if (xArea.Name == "Slab" && !toOutside)
                    type = ENUMConstructionType.INTERMEDIATE_FLOOR_NO_HEATFLOW;
                else if (xArea.Name == "Slab" && xArea.GetAttribute("Position") == "lower")
                    type = ENUMConstructionType.GROUND_FLOOR;
                // The result is null when the area has neither a building part nor a positive
                // U-value.
                area.ECTConstructionUniqueID = AddConstruction(lib, xArea, type);

                geo.AddECTGeometryArea(area);
                areas[area.UniqueID] = area;
            }
            //-- windows and doors: one window/door per opening, with the opening's size
            foreach (XmlElement xOpening in xDoc.SelectNodes("/EnergyXML/Openings/Opening"))
            {
                ECTGeometryArea area;
                // Openings whose parent area was not created are dropped.
                if (!areas.TryGetValue(xOpening.GetAttribute("ParentID"), out area))
                    continue;
                ECTWindowDoor windowDoor = null;
                // A stored building part supplies the window/door. Otherwise a new one is built
                // from the opening's U- and g-values, which read as 0 when missing.
                ECTClasslib part = ReadBuildingPart(lib, xOpening);
                if (part != null && part.ECTWindowDoors != null && part.ECTWindowDoors.Length > 0)
                    windowDoor = part.ECTWindowDoors[0];
                else
                {
                    windowDoor = new ECTWindowDoor();
                    windowDoor.Addons.Physics.u = (float)GetNumber(xOpening, "UValue");
                    windowDoor.Addons.Physics.g = (float)GetNumber(xOpening, "GValue");
                }
                // Whether the opening is internal follows from its parent area: any second unit
                // other than the outside makes it internal.
                bool inner = area.ECTGeometryUnit2UniqueID != ECTGeometryUnit.ECTGEOMETRYUNIT_AUSSEN_UNIQUEID;
                if (xOpening.GetAttribute("OpeningType") == "Door")
                    windowDoor.WindowDoorType = inner ? ENUMWindowDoorType.INTERNALDOOR : ENUMWindowDoorType.EXTERNALDOOR;
                else
                    windowDoor.WindowDoorType = inner ? ENUMWindowDoorType.INTERNALWINDOW : ENUMWindowDoorType.EXTERNALWINDOW;
                // The ID joins area and opening, so area "W7" with CadID "12" gives "W7_12", and
                // openings that share one building part still get distinct IDs.
                windowDoor.UniqueID = area.UniqueID + "_" + xOpening.GetAttribute("CadID");
                windowDoor.Name = xOpening.GetAttribute("Name");
                windowDoor.Addons.Body.Width = (float)(GetNumber(xOpening, "Length") / 1000);
                windowDoor.Addons.Body.Height = (float)(GetNumber(xOpening, "Height") / 1000);
                lib.AddECTWindowDoor(windowDoor);

                ECTGeometryAreaWindowDoor areaWindowDoor = new ECTGeometryAreaWindowDoor();
                areaWindowDoor.ECTWindowDoorUniqueID = windowDoor.UniqueID;
                areaWindowDoor.Count = 1;
                area.AddWindowDoor(areaWindowDoor);
            }

            lib.SaveToFile(ecotechFile);
        } // ecolineToEcotech

        //---------------------------------------------------------------------------
        // The construction of an area: the building part it carries, else one
        // construction per type and U-value; null when it has neither
        //---------------------------------------------------------------------------
        private string AddConstruction(ECTClasslib lib, XmlElement xArea, ENUMConstructionType type)
        {
            // A building part's first construction is used. It is added to the library only once,
            // looked up by its UniqueID.
            ECTClasslib part = ReadBuildingPart(lib, xArea);
            if (part != null && part.ECTConstructions != null && part.ECTConstructions.Length > 0)
            {
                if (mUtils.FindECTConstructionByUniqueID(lib, part.ECTConstructions[0].UniqueID) == null)
                    lib.AddECTConstruction(part.ECTConstructions[0]);
                return part.ECTConstructions[0].UniqueID;
            }
            // As a fallback, a missing or non-positive U-value gives no construction.
            double uValue = GetNumber(xArea, "UValue");
            if (uValue <= 0)
                return null;
            // Areas of one type and U-value share a construction: an external wall with U 0.35
            // gets "EXTERNAL_WALL_U0.35".
            string uniqueID = type.ToString() + "_U" + uValue.ToString(mFormat);
            if (mUtils.FindECTConstructionByUniqueID(lib, uniqueID) == null)
            {
                ECTConstruction construction = new ECTConstruction();
                construction.UniqueID = uniqueID;
                // The name is EnergyParam1 when it is set, and otherwise the generated ID.
                construction.Name = xArea.GetAttribute("EnergyParam1") != "" ? xArea.GetAttribute("EnergyParam1") : uniqueID;
                construction.CounstructionType = type;
                construction.Addons.InputType = ENUMConstructionInputType.UWERT;
                construction.Addons.Physics.u = (float)uValue;
                lib.AddECTConstruction(construction);
            }
            return uniqueID;
        }

        //---------------------------------------------------------------------------
        // The building part (EnergyParam2) of an element; its materials go to lib
        //---------------------------------------------------------------------------
        private ECTClasslib ReadBuildingPart(ECTClasslib lib, XmlElement xElement)
        {
            // An empty EnergyParam2 means there is no part; otherwise the attribute is
            // deserialised as a whole library.
            string xml = xElement.GetAttribute("EnergyParam2");
            if (xml == "")
                return null;
            ECTClasslib part = ECTClasslib.Deserialize(xml);
            if (part.ECTMaterials != null)
                foreach (ECTMaterial material in part.ECTMaterials)
                    lib.AddECTMaterial(material);
            return part;
        }

        private ECTGeometry GetFirstGeometry(ECTClasslib lib, string projectName)
        {
            // With no geometry yet, a fallback building named after the project is added, so index
            // 0 exists when the export had no buildings.
            if (lib.ECTGeometries == null)
            {
                ECTGeometry geo = new ECTGeometry();
                geo.Name = projectName;
                geo.UniqueID = "Building";
                lib.AddECTGeometry(geo);
            }
            return lib.ECTGeometries[0];
        }

        /// <summary>
        /// A missing or empty attribute reads as 0. Any other value must use "." as the decimal
        /// separator, or double.Parse throws.
        /// </summary>
        private double GetNumber(XmlElement xElement, string name)
        {
            string value = xElement.GetAttribute(name);
            return value == "" ? 0 : double.Parse(value, mFormat);
        }
    } // class: ecolineToecotech
} // Namespace: ecolineToEcotech
