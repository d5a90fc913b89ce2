/*
 * Holds one project's buildings, layers, zones and primitive sets in untyped ArrayLists and writes
 * them out either as an XML file or as a GeometryDataSet. The lookups scan their list from start
 * to end without stopping, so with duplicate keys the last match wins, and they return null when
 * nothing matches. SaveXML writes the project attributes and then the project-wide Zones, Layers
 * and Sets sections. After that it writes sibling sections for each building. SaveToDataSet first
 * seeds the area types, then adds the project, layers and zones, and then each imported building's
 * floors, rooms, walls, slabs and roofs. It does this in an order where every row that is looked
 * up by index or CadID was added earlier. SaveSetToDataSet is called for every room, area and
 * opening to get a set ID.
 */
namespace Geometry
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.Linq;
    using Clipper;
    using GeometryDB;
    using System.Data;
    using System.Xml;
    using System.IO;
    using System.Windows.Media.Media3D;
    using Globals;

    /// <summary>
    /// Hält die Globalen Projekteinstellungen
    /// </summary>
    public class Project
    {
        public const string noSetString = "Kein Set";
        //Zuordnungsverzeichnisse
        private ArrayList mBuildings;
        /// <summary>
        /// Holds Layer objects. SaveToDataSet turns each one into a layer row, and room rows later
        /// look these up by index. Unlike the building list, this list can be replaced as a whole
        /// through the Layers setter.
        /// </summary>
        private ArrayList mLayers;
        /// <summary>
        /// Holds Zone objects. As long as zones come in through either AddZone overload, the names
        /// stay unique, but the Zones setter can install any list.
        /// </summary>
        private ArrayList mZones;
        /// <summary>
        /// Holds PrimitiveSet objects. AddSet keeps each combination of set name and set type to a
        /// single entry. SaveXML writes these sets, but SaveToDataSet builds its set rows from the
        /// set names on the individual primitives instead.
        /// </summary>
        private ArrayList mSets;
        /// <summary>
        /// Number format captured from the globals at construction. It is used for the vector,
        /// point, profile and room polygon strings in SaveToDataSet.
        /// </summary>
        private NumberFormatInfo mFormat;
        /// <summary>
        /// Supplies the number format, the activation flag that selects the project type, the
        /// triangle/rectangle setting passed to every Profile.ToXML call, and the debug message
        /// channel.
        /// </summary>
        private NorriRio.Globals _globals;

        /// <summary>
        /// Initializes a new instance of the <see cref="Project"/> class.
        /// </summary>
        /// <param name="pName">The p name.</param>
        public Project(string pName, NorriRio.Globals globals)
        {
            this.ProjectName = pName;
            // All four lists start empty. A project built this way saves an XML file with empty
            // Zones, Layers and Sets elements and no building sections.
            this.mBuildings = new ArrayList();
            this.mLayers = new ArrayList();
            this.mZones = new ArrayList();
            this.mSets = new ArrayList();   
            _globals = globals;
            // Stores the NumberFormatInfo reference that the globals hold at this moment. If the
            // globals later return a different object, mFormat keeps the old one, while the roof
            // rows in SaveToDataSet read _globals.NumberFormat directly.
            mFormat = _globals.NumberFormat;
        }     
        /// <summary>
        /// Gibt den Projektnamen an
        /// </summary>
        public string ProjectName { get; set; }
        /// <summary>
        /// Gibt den Projektpfad an
        /// </summary>
        public string ProjectPath { get; set; }
        /// <summary>
        /// Gibt den Namen des Anwenders an
        /// </summary>
        public string UserName { get; set; }
        /// <summary>
        /// Gibt die Nordrichtung an
        /// </summary>
        public double NorthDirection { get; set; }
        /// <summary>
        /// Gibt den Buildings-Enumerator (Gebäude) des Projektes an
        /// </summary>
        public IEnumerator BuildingEnumerator
        {
            get
            {
                // Each access creates a fresh enumerator over the live list. Adding a building
                // while one of these enumerators is in use makes its next MoveNext throw
                // InvalidOperationException.
                return mBuildings.GetEnumerator();
            }
        }
        /// <summary>
        /// Gibt die Buildings Eigenschaft (Gebäude-ArrayList) des Projektes an
        /// </summary>
        public ArrayList Buildings
        {
            // Returns the live list itself, so callers can add or remove buildings without going
            // through AddBuilding.
            get { return mBuildings; }
        }
        /// <summary>
        /// Fügt ein Building (Gebäude) dem Projekt hinzu
        /// </summary>
        /// <param name="building">Das Gebäude</param>
        public void AddBuilding(Building building)
        {
            // No duplicate check is made here, unlike AddZone and AddSet. Adding the same building
            // twice makes it appear twice in both save outputs.
            this.mBuildings.Add(building);
        }
        /// <summary>
        /// Gibt die Anzahl der Gebäude zurück
        /// </summary>
        public int BuildingCount
        {
            get { return mBuildings.Count; }
        }
        /// <summary>
        /// Gibt ein Building (Gebäude) anhand des Namens zurück
        /// </summary>
        /// <param name="bName">Der Gebäudename</param>
        /// <returns>Building (Gebäude)</returns>
        public Building GetBuildingByName(string bName)
        {
            // Stays null when no building matches, and callers get that null back.
            Building tmpBuilding = null;
            IEnumerator mEnumerator = this.BuildingEnumerator;
            while (mEnumerator.MoveNext())
            {
                // The match is an exact, case-sensitive ordinal comparison. The loop keeps running
                // after a match, so among buildings with the same name the last one wins. A
                // building whose Name is null makes this line throw NullReferenceException.
                if (((Building)mEnumerator.Current).Name.Equals(bName))
                {
                    tmpBuilding = (Building)mEnumerator.Current;
                }
            }
            return tmpBuilding;
        }
        /// <summary>
        /// Gibt ein Building (Gebäude) anhand des Index zurück
        /// </summary>
        /// <param name="bIndex">Der Gebäudeindex</param>
        /// <returns>Building (Gebäude)</returns>
        public Building GetBuildingByIndex(int bIndex)
        {
            // Works the same way as the name lookup but compares Index. When two buildings share
            // an index, the one later in the list is returned, and null means no match.
            Building tmpBuilding = null;
            IEnumerator mEnumerator = this.BuildingEnumerator;
            while (mEnumerator.MoveNext())
            {
                if (((Building)mEnumerator.Current).Index == bIndex)
                {
                    tmpBuilding = (Building)mEnumerator.Current;
                }
            }
            return tmpBuilding;
        }
        /// <summary>
        /// Gibt den Layers-Enumerator (Layer) des Projektes an
        /// </summary>
        public IEnumerator LayerEnumerator
        {
            get
            {
                return mLayers.GetEnumerator();
            }
        }
        /// <summary>
        /// Gibt die Layers-Eigenschaft (Layer-ArrayList) des Projektes an
        /// </summary>
        public ArrayList Layers
        {
            get { return mLayers; }
            // Replacing the list does not affect enumerators that were taken from the old one
            // before.
            set { mLayers = value; }
        }
        /// <summary>
        /// Fügt einen Layer dem Projekt hinzu
        /// </summary>
        /// <param name="layer">Der Layer</param>
        public void AddLayer(Layer layer)
        {
            this.mLayers.Add(layer);
        }
        /// <summary>
        /// Gibt einen Layer anhand des Namens zurück
        /// </summary>
        /// <param name="layerName">Der Layername</param>
        /// <returns>Der Layer</returns>
        public Layer GetLayerByName(string layerName)
        {
            // Linear case-sensitive scan that returns the last layer whose name matches, or null.
            Layer tmpLayer = null;
            IEnumerator mEnumerator = this.LayerEnumerator;
            while (mEnumerator.MoveNext())
            {
                if (((Layer)mEnumerator.Current).Name.Equals(layerName))
                {
                    tmpLayer = (Layer)mEnumerator.Current;
                }
            }
            return tmpLayer;
        }
        /// <summary>
        /// Gibt den  Zonen-Enumerator (Zones) des Projektes an
        /// </summary>
        public IEnumerator ZoneEnumerator
        {
            get
            {
                return mZones.GetEnumerator();
            }
        }
        /// <summary>
        /// The setter bypasses the uniqueness check in AddZone, so a list assigned here may contain
        /// duplicate names. GetZoneByName would then return the last of them.
        /// </summary>
        public ArrayList Zones
        {
            get { return mZones; }
            set { mZones = value; }
        }
        public void AddZone(Zone zone)
        {
            // A zone whose name is already present is ignored without any signal. The existing
            // zone keeps its index and its other values.
            if (this.GetZoneByName(zone.Name) == null)
            {
                this.mZones.Add(zone);
            }
        }
        /// <summary>
        /// Gibt den Index einer Zone zurück
        /// </summary>
        /// <param name="zoneName">Der Name der Zone</param>
        /// <returns></returns>
        public int AddZone(string zoneName)
        {
            // Returns the index of the named zone, creating the zone first if it does not exist
            // yet. Callers can therefore use this both for registration and for lookup.
            Zone tmpZone = this.GetZoneByName(zoneName);
            if (tmpZone == null)
            {
                // New indexes are one-based and follow the list length. Example: with two zones
                // stored, a new name gets index 3. The value is not compared against indexes
                // already in use, so zones added through AddZone(Zone) or the Zones setter with
                // other indexes can end up sharing a number with it.
                int index = this.mZones.Count + 1;
                tmpZone = new Zone();
                tmpZone.Name = zoneName;
                tmpZone.Index = index;
                // The name check inside AddZone(Zone) passes here, because the lookup just above
                // returned null.
                this.AddZone(tmpZone);
                return index;
            }            
            else
            {
                return tmpZone.Index;
            }
        }
        /// <summary>
        /// Gibt eine Zone anhand des Namens zurück
        /// </summary>
        /// <param name="zoneName">Der Zonenname</param>
        /// <returns>Die Zone</returns>
        public Zone GetZoneByName(string zoneName)
        {
            // Linear case-sensitive scan that returns the last zone with this name, or null. Both
            // AddZone overloads rely on the null result to decide whether to add.
            Zone tmpZone = null;
            IEnumerator mEnumerator = this.ZoneEnumerator;
            while (mEnumerator.MoveNext())
            {
                if (((Zone)mEnumerator.Current).Name.Equals(zoneName))
                {
                    tmpZone = (Zone)mEnumerator.Current;
                }
            }
            return tmpZone;
        }
        /// <summary>
        /// Fügt einen Primitivset dem Projekt hinzu
        /// </summary>
        /// <param name="pSet">Das Primitiveset</param>
        public void AddSet(PrimitiveSet pSet)
        {
            bool setExists = false;
            // A null or empty name is replaced by a new set called "NoSet" that has the same type.
            // Only the name and the type reach the stored set; the caller's object itself is not
            // stored.
            if (string.IsNullOrEmpty(pSet.SetName))
            {
                pSet = new PrimitiveSet("NoSet", pSet.SetType);
            }
            // A set counts as a duplicate only when both its name and its type match. Example:
            // "AW1" with type Wall and "AW1" with type InnerWall are both kept, while a second
            // "AW1" with type Wall is dropped.
            foreach (PrimitiveSet item in this.mSets)
            {
                // Both comparisons use Equals, so name matching is case-sensitive, and a stored
                // set with a null name would throw here.
                if ((item.SetName.Equals(pSet.SetName)) && (item.SetType.Equals(pSet.SetType)))
                {
                    setExists = true;
                    break;
                }
            }
            if (!setExists)
            {
                this.mSets.Add(pSet);
            }
        }
        public ArrayList Sets
        {
            get { return mSets; }
            set { mSets = value; }
        }
        /// <summary>
        ///Speichert das Projekt als ECO-XML
        /// </summary>
        /// <param name="fileName">Der XML-File-Name</param>
        public void SaveXML(string fileName)
        {
            XmlDocument mDoc = new XmlDocument();
            // Every section below is appended directly to this EnergyXML root element.
            mDoc.LoadXml("<?xml version=\"1.0\" encoding=\"utf-8\"?><EnergyXML Version=\"0.9\"/>");

            XmlNode mProject = mDoc.CreateElement("Project");
            XmlAttribute mPrjAttribute = mDoc.CreateAttribute("ProjectName");
            mPrjAttribute.Value = ProjectName;
            mProject.Attributes.Append(mPrjAttribute);

            mPrjAttribute = mDoc.CreateAttribute("ProjectPath");
            mPrjAttribute.Value = ProjectPath;
            mProject.Attributes.Append(mPrjAttribute);

            mPrjAttribute = mDoc.CreateAttribute("UserName");
            mPrjAttribute.Value = UserName;
            mProject.Attributes.Append(mPrjAttribute);

            mPrjAttribute = mDoc.CreateAttribute("NorthDirection");
            // Converted with the current thread culture, not with mFormat. The decimal separator
            // in this attribute therefore depends on the culture the program runs under.
            mPrjAttribute.Value = NorthDirection.ToString();
            mProject.Attributes.Append(mPrjAttribute);

            // The Project element comes first. It is followed by Zones, Layers and Sets, each
            // written in list order, and then by the building sections.
            mDoc.DocumentElement.AppendChild(mProject);

            XmlNode zones = mDoc.CreateElement("Zones");
            foreach (Zone zone in mZones)
            {
                zones.AppendChild(zone.ToXML(mDoc));
            }
            mDoc.DocumentElement.AppendChild(zones);

            XmlNode layers = mDoc.CreateElement("Layers");
            foreach (Layer layer in mLayers)
            {
                layers.AppendChild(layer.ToXML(mDoc));
            }
            mDoc.DocumentElement.AppendChild(layers);

            XmlNode psets = mDoc.CreateElement("Sets");
            foreach (PrimitiveSet pSet in this.mSets)
            {
                psets.AppendChild(pSet.ToXML(mDoc));
            }
            mDoc.DocumentElement.AppendChild(psets);
            // Every building in the list is written, whatever its ImportIt flag says. Its Rooms,
            // Windows, Doors, Roofs, Walls and VirtualSlabs elements go directly under the root,
            // not inside a building element. Two buildings therefore produce two Rooms elements,
            // two Windows elements and so on, and nothing in the output marks which building each
            // one came from.
            foreach (Building building in mBuildings)
            {
                XmlNode roomBooks = mDoc.CreateElement("Rooms");
                foreach (RoomBook room in building.Rooms)
                {
                    roomBooks.AppendChild(room.ToXML(mDoc));
                }
                mDoc.DocumentElement.AppendChild(roomBooks);
                //------------------------------
                // Fenster
                //------------------------------
                XmlNode windows = mDoc.CreateElement("Windows");
                foreach (Opening aOpening in building.Openings)
                {
                    // The building's openings are split by PrimType across two passes. An opening
                    // whose type is neither Window nor Door appears in neither section.
                    if (aOpening.PrimType == Primitive.PrimitiveType.Window)
                    {
                        windows.AppendChild(aOpening.ToXML(mDoc));
                    }
                }
                mDoc.DocumentElement.AppendChild(windows);
                //------------------------------
                // Türen
                //------------------------------
                XmlNode doors = mDoc.CreateElement("Doors");
                foreach (Opening aOpening in building.Openings)
                {
                    if (aOpening.PrimType == Primitive.PrimitiveType.Door)
                    {
                        doors.AppendChild(aOpening.ToXML(mDoc));
                    }
                }
                mDoc.DocumentElement.AppendChild(doors);
                //------------------------------
                // Dächer
                //------------------------------
                XmlNode roofplanes = mDoc.CreateElement("Roofs");
                foreach (RoofPlane aRoof in building.RoofPlanes)
                {
                    roofplanes.AppendChild(aRoof.ToXML(mDoc));
                }
                mDoc.DocumentElement.AppendChild(roofplanes);
                //------------------------------
                // Wände
                //------------------------------
                XmlNode walls = mDoc.CreateElement("Walls");
                foreach (Wall aWall in building.Walls)
                {
                    walls.AppendChild(aWall.ToXML(mDoc));
                }
                mDoc.DocumentElement.AppendChild(walls);
          
                //------------------------------
                // Deck/Boden
                //------------------------------
                XmlNode slabs = mDoc.CreateElement("VirtualSlabs");
                foreach (Slab aSlab in building.Slabs)
                {
                    slabs.AppendChild(aSlab.ToXML(mDoc));
                }
                mDoc.DocumentElement.AppendChild(slabs);
            }
            // XmlDocument.Save creates the file, or overwrites it if it already exists.
            mDoc.Save(fileName);
        }

        public GeometryDataSet SaveToDataSet()
        {
            ADEWrapper.ADEWrapper wrapper = new ADEWrapper.ADEWrapper(); 
            wrapper.ADEConnect();
            GeometryDataSet dataSet = new GeometryDataSet();
            // Seeds the AreaTypes table with these nine rows, each using the enum's integer value
            // as its ID. The AreaTypeID values written later for areas and openings are taken from
            // the same enum, so they refer to these rows.
            GeometryDataSet.AreaTypesRow tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.RoomBook.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.RoomBook;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.Wall.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.Wall;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.InnerWall.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.InnerWall;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.Slab.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.Slab;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.Floor.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.Floor;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.RoofPlane.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.RoofPlane;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.Window.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.Window;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.Door.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.Door;
            dataSet.AreaTypes.Rows.Add(tmpATRow);

            tmpATRow = dataSet.AreaTypes.NewAreaTypesRow();
            tmpATRow.Name = Primitive.PrimitiveType.Unknown.ToString();
            tmpATRow.AreaTypeID = (int)Primitive.PrimitiveType.Unknown;
            dataSet.AreaTypes.Rows.Add(tmpATRow);
            
            // Exactly one project row is created, and every layer, zone, building and set row
            // points to it. Throughout the method, each parent row is added to its table before
            // its ID is copied into child rows.
            GeometryDataSet.ProjectsRow prj = dataSet.Projects.NewProjectsRow();
            prj.ProjectName = ProjectName;
            prj.ProjectPath = ProjectPath;
            prj.UserName = UserName;
            prj.NorthDirection = NorthDirection;
            // The project type is 0 when the globals report activation and 10 otherwise.
            prj.ProjectType = _globals.isActivated ? 0 : 10;
            dataSet.Projects.Rows.Add(prj);

            foreach (Layer layer in Layers)
            {
                GeometryDataSet.LayersRow tmpLayer = dataSet.Layers.NewLayersRow();
                tmpLayer.Name = layer.Name;
                tmpLayer.Index = layer.Index;
                // Status and Color are stored as the text their ToString returns, not as numbers.
                tmpLayer.Status = layer.Status.ToString();
                tmpLayer.Color = layer.Color.ToString();
                tmpLayer.ProjectID = prj.ProjectID;
                dataSet.Layers.Rows.Add(tmpLayer);
            }            

            foreach (Zone zone in Zones)
            {
                GeometryDataSet.ZonesRow tmpZone = dataSet.Zones.NewZonesRow();
                tmpZone.Name = zone.Name;
                tmpZone.Index = zone.Index;
                tmpZone.ProjectID = prj.ProjectID;
                // The check is a substring test on the upper-cased name, so the letters can appear
                // anywhere. Example: "Bund" becomes "BUND", which contains "UN" and gives blue.
                // "Garage" becomes "GARAGE", which does not, and gives red.
                if (zone.Name.ToUpper().Contains("UN"))
                {
                    tmpZone.Color = Color.Blue.ToArgb();
                }
                else
                {
                    tmpZone.Color = Color.Red.ToArgb();
                }
                dataSet.Zones.Rows.Add(tmpZone);
            }            

            foreach (Building building in Buildings)
            {
                // A building whose ImportIt flag is not set contributes no rows at all: no
                // building, floor, room, area or opening rows. Layers, zones and the project row
                // are written regardless.
                if (building.ImportIt)
                {
                    GeometryDataSet.BuildingsRow tmpBuld = dataSet.Buildings.NewBuildingsRow();
                    tmpBuld.Name = building.Name;
                    tmpBuld.Index = building.Index;
                    // The building's base height is taken from LevelInc.
                    tmpBuld.BaseHeight = building.LevelInc;
                    tmpBuld.ProjectID = prj.ProjectID;
                    dataSet.Buildings.Rows.Add(tmpBuld);
                    // Floors are added before rooms so that the floor lookup for each room, which
                    // goes by index within this building, can find them.
                    foreach (Floor floor in building.Floors)
                    {
                        GeometryDataSet.FloorsRow tmpFloor = dataSet.Floors.NewFloorsRow();
                        tmpFloor.Name = floor.Name;
                        tmpFloor.Index = floor.Index;
                        tmpFloor.Elevation = floor.Elevation;
                        tmpFloor.Height = floor.Height;
                        tmpFloor.BuildingID = tmpBuld.BuildingID;
                        dataSet.Floors.Rows.Add(tmpFloor);
                    }
                    foreach (RoomBook room in building.Rooms)
                    {
                        GeometryDataSet.RoomBooksRow tmpRBRow = dataSet.RoomBooks.NewRoomBooksRow();
                        tmpRBRow.CadID = room.CadID;
                        // The room's EnergyArea is stored in the BruttoArea column.
                        tmpRBRow.BruttoArea = room.EnergyArea;
                        tmpRBRow.BruttoVolume = room.BruttoVolume;
                        tmpRBRow.Height = room.Height;
                        tmpRBRow.Length = room.Length;
                        tmpRBRow.Width = room.Width;
                        tmpRBRow.Name = room.Name;
                        tmpRBRow.BuildingID = tmpBuld.BuildingID;
                        // Matches the room's floor index against floors of this building only. The
                        // same index in another building is not considered.
                        tmpRBRow.FloorID = dataSet.GetFloorIDByIndex(room.Floor, tmpBuld.BuildingID);
                        // Creates a set row for this room's set name with the RoomBook type, or
                        // reuses the ID of an existing row if adding the new one fails.
                        tmpRBRow.SetID = this.SaveSetToDataSet(ref dataSet, prj, room.Setname, (int)Primitive.PrimitiveType.RoomBook);
                        // The layer and zone are resolved by index against the rows added at the
                        // start of this method, so every building shares them.
                        tmpRBRow.LayerID = dataSet.GetLayerIDByIndex(room.Layer);
                        tmpRBRow.ZoneID = dataSet.GetZoneIDByIndex(room.Zone);
                        GeometryDataSet.GeoPropertiesRow tmpGeoPropertyRow = dataSet.GeoProperties.NewGeoPropertiesRow();
                        tmpGeoPropertyRow.Color = room.SolidColor.ToArgb();
                        // The profile uses mFormat and the global triangle/rectangle setting. This
                        // room polygon also passes mFormat, while the area and opening polygons
                        // further down use the parameterless ToXML.
                        tmpGeoPropertyRow.Profile = room.Profile.ToXML(mFormat, _globals.AppSettings.ALReader_CalculateTriRects);
                        tmpGeoPropertyRow.Polygon = room.ClipperPolygon.ToXML(mFormat);
                        dataSet.GeoProperties.Rows.Add(tmpGeoPropertyRow);
                        // The geometry row is already in its table, so its ID can be copied before
                        // the room row itself is added.
                        tmpRBRow.GeoPropertyID = tmpGeoPropertyRow.GeoPropertyID;
                        dataSet.RoomBooks.Rows.Add(tmpRBRow);
                    }
                    #region Walls

                    foreach (Wall wall in building.Walls)
                    {
                        Point3D startPoint = wall.StartPoint;
                        GeometryDataSet.AreasRow tmpAreaRow = dataSet.Areas.NewAreasRow();
                        // The wall's set name fills the Name column, so several walls in one set
                        // share the same name.
                        tmpAreaRow.Name = wall.Setname;
                        tmpAreaRow.BruttoArea = wall.EnergyArea;
                        tmpAreaRow.NettoArea = wall.NettoArea;
                        tmpAreaRow.CadID = wall.CadID;
                        // The neighbour room is resolved by CadID among the room rows added above.
                        // For this reason, rooms must be written before walls.
                        tmpAreaRow.NeighborRoomID = dataSet.GetRoomBookIDByCadID(wall.NeighborRoomID);
                        tmpAreaRow.Height = wall.Height;
                        // Every wall is stored as vertical, with an inclination of 90.
                        tmpAreaRow.Inclination = 90;
                        tmpAreaRow.Length = wall.Length;
                        tmpAreaRow.Orientation = wall.Orientation;
                        tmpAreaRow.OrientationString = wall.OrientationString;
                        tmpAreaRow.UniqueID = wall.UniqueID;
                        tmpAreaRow.Width = wall.TotalWidth;
                        tmpAreaRow.RoomBookID = dataSet.GetRoomBookIDByCadID(wall.RoomID);
                        // The classification follows the resolved neighbour ID: any value of 0 or
                        // above makes the wall an InnerWall, and a negative value makes it a Wall.
                        if (tmpAreaRow.NeighborRoomID >= 0)
                        {
                            tmpAreaRow.AreaTypeID = (int)Primitive.PrimitiveType.InnerWall;
                        }
                        else
                        {
                            tmpAreaRow.AreaTypeID = (int)Primitive.PrimitiveType.Wall;
                        }
                        // The set type follows that classification. The same set name used by an
                        // exterior wall and by an inner wall therefore yields two separate set
                        // rows.
                        tmpAreaRow.SetID = this.SaveSetToDataSet(ref dataSet, prj, wall.Setname, tmpAreaRow.AreaTypeID);

                        GeometryDataSet.GeoPropertiesRow tmpGeoPropertyRow = dataSet.GeoProperties.NewGeoPropertiesRow();
                        tmpGeoPropertyRow.Triangs3D = dataSet.SerializeArrayList(wall.Triangs3D);
                        tmpGeoPropertyRow.NormalVector = wall.NormalVector.ToString(mFormat);
                        tmpGeoPropertyRow.TransfromVector = wall.TransformVector.ToString(mFormat);
                        tmpGeoPropertyRow.ReferencePoint = wall.ReferencePoint.ToString(mFormat);
                        tmpGeoPropertyRow.Profile = wall.Profile.ToXML(mFormat, _globals.AppSettings.ALReader_CalculateTriRects);
                        tmpGeoPropertyRow.Polygon = wall.ClipperPolygon.ToXML();
                        tmpGeoPropertyRow.StartPoint = wall.StartPoint.ToString(mFormat);
                        dataSet.GeoProperties.Rows.Add(tmpGeoPropertyRow);
                        tmpAreaRow.GeoPropertyID = tmpGeoPropertyRow.GeoPropertyID;
                        // The wall row is added before its openings, so they can copy its AreaID
                        // and RoomBookID.
                        dataSet.Areas.Rows.Add(tmpAreaRow);                        

                        // All of the building's openings are checked against every wall, which
                        // costs walls times openings comparisons. An opening whose UniqueWallID
                        // matches no wall or roof UniqueID is never written to the dataset.
                        foreach (Opening opening in building.Openings)
                        {
                            if (opening.UniqueWallID == tmpAreaRow.UniqueID)
                            {
                                GeometryDataSet.OpeningsRow tmpOpeningsRow = dataSet.Openings.NewOpeningsRow();
                                tmpOpeningsRow.BruttoArea = opening.EnergyArea;
                                tmpOpeningsRow.Name = opening.Name;
                                tmpOpeningsRow.CadID = opening.CadID;
                                // The opening takes its area ID and its room from the wall it
                                // belongs to, not from any room value of its own.
                                tmpOpeningsRow.AreaID = tmpAreaRow.AreaID;
                                tmpOpeningsRow.RoomBookID = tmpAreaRow.RoomBookID;
                                tmpOpeningsRow.Length = opening.Length;
                                tmpOpeningsRow.Height = opening.Height;
                                tmpOpeningsRow.Orientation = opening.Orientation;
                                tmpOpeningsRow.OrientationString = opening.OrientationString;
                                // The set type is the opening's own PrimType, so windows and doors
                                // with the same set name get separate set rows.
                                tmpOpeningsRow.SetID = this.SaveSetToDataSet(ref dataSet, prj,
                                    opening.Setname, (int)opening.PrimType);
                                tmpOpeningsRow.AreaTypeID = (int)opening.PrimType;
                                tmpOpeningsRow.WallDistance = opening.WallDistance;
                                tmpOpeningsRow.ParapetHeight = opening.ParapetHeight;
                                GeometryDataSet.GeoPropertiesRow tmpOpeningGeoRow = dataSet.GeoProperties.NewGeoPropertiesRow();
                                // When the opening has no triangle list, the Triangs3D column is
                                // left unset.
                                if (opening.Triangs3D != null)
                                {
                                    tmpOpeningGeoRow.Triangs3D = dataSet.SerializeArrayList(opening.Triangs3D);
                                }
                                Vector3D tmpNormal = opening.NormalVector;
                                tmpOpeningGeoRow.NormalVector = opening.NormalVector.ToString(mFormat);
                                tmpOpeningGeoRow.Polygon = opening.ClipperPolygon.ToXML();
                                tmpOpeningGeoRow.Profile = opening.Profile.ToXML(mFormat, _globals.AppSettings.ALReader_CalculateTriRects);
                                dataSet.GeoProperties.Rows.Add(tmpOpeningGeoRow);
                                tmpOpeningsRow.GeoPropertyID = tmpOpeningGeoRow.GeoPropertyID;

                                try
                                {
                                    // sometimes some garbage data is stored in the opening property of a wall
                                    // because the flag for isRectangle is not cleared when the polygon if recalculated
                                    // this can cause an error in save to DataSet so we try to get rid of them
                                    dataSet.Openings.Rows.Add(tmpOpeningsRow);
                                }
                                catch (Exception ex)
                                {
                                    // The failure is only reported as a debug message and this
                                    // opening row is dropped. The GeoProperties row added for it
                                    // just before stays in its table.
                                    _globals.SendDebugMsg("Failed to add Opening to DB: " + ex.Message);
                                }
                            }
                        }
                    }
                    foreach (Slab slab in building.Slabs)
                    {
                        GeometryDataSet.AreasRow tmpAreaRow = dataSet.Areas.NewAreasRow();
                        tmpAreaRow.Name = slab.Setname;
                        tmpAreaRow.Inclination = slab.Inclination;
                        tmpAreaRow.BruttoArea = slab.EnergyArea;
                        tmpAreaRow.NettoArea = slab.NettoArea;
                        tmpAreaRow.Height = slab.Height;
                        tmpAreaRow.Length = slab.Length;
                        tmpAreaRow.UniqueID = slab.UniqueID;
                        tmpAreaRow.NeighborRoomID = dataSet.GetRoomBookIDByCadID(slab.NeighborRoomID);
                        tmpAreaRow.RoomBookID = dataSet.GetRoomBookIDByCadID(slab.RoomID);
                        // A PositionIndex of 0 makes the element a Slab; any other value makes it
                        // a Floor. The chosen type name is also written as its orientation text,
                        // because slabs carry no compass orientation.
                        if (slab.PositionIndex == 0)
                        {
                            tmpAreaRow.AreaTypeID = (int)Primitive.PrimitiveType.Slab;
                            tmpAreaRow.OrientationString = Primitive.PrimitiveType.Slab.ToString();
                        }
                        else
                        {
                            tmpAreaRow.AreaTypeID = (int)Primitive.PrimitiveType.Floor;
                            tmpAreaRow.OrientationString = Primitive.PrimitiveType.Floor.ToString();
                        }
                        // Slab und Floor sind generisch ohne möglicher Notation der Orientierung
                        // wie bei den Wänden in einen Set gelegt
                        tmpAreaRow.SetID = this.SaveSetToDataSet(ref dataSet, prj, 
                            slab.Setname, tmpAreaRow.AreaTypeID);                        

                        GeometryDataSet.GeoPropertiesRow tmpGeoPropertyRow = dataSet.GeoProperties.NewGeoPropertiesRow();
                        tmpGeoPropertyRow.Triangs3D = dataSet.SerializeArrayList(slab.Triangs3D);
                        tmpGeoPropertyRow.NormalVector = slab.NormalVector.ToString(mFormat);
                        tmpGeoPropertyRow.TransfromVector = slab.TransformVector.ToString(mFormat);
                        tmpGeoPropertyRow.ReferencePoint = slab.ReferencePoint.ToString(mFormat);
                        tmpGeoPropertyRow.Polygon = slab.ClipperPolygon.ToXML();
                        tmpGeoPropertyRow.Profile = slab.Profile.ToXML(mFormat, _globals.AppSettings.ALReader_CalculateTriRects);
                        dataSet.GeoProperties.Rows.Add(tmpGeoPropertyRow);
                        tmpAreaRow.GeoPropertyID = tmpGeoPropertyRow.GeoPropertyID;
                        dataSet.Areas.Rows.Add(tmpAreaRow);
                    }
                    // Roofs take their inclination and orientation from the roof itself and always
                    // use the RoofPlane type, both for the area row and for the set lookup.
                    foreach (RoofPlane roof in building.RoofPlanes)
                    {
                        GeometryDataSet.AreasRow tmpAreaRow = dataSet.Areas.NewAreasRow();
                        tmpAreaRow.Name = roof.Setname;
                        tmpAreaRow.BruttoArea = roof.EnergyArea;
                        tmpAreaRow.NettoArea = roof.NettoArea;
                        tmpAreaRow.Height = roof.Height;
                        tmpAreaRow.Length = roof.Length;
                        tmpAreaRow.Orientation = roof.Orientation;
                        tmpAreaRow.OrientationString = roof.OrientationString;
                        tmpAreaRow.Inclination = roof.Inclination;
                        tmpAreaRow.UniqueID = roof.UniqueID;
                        tmpAreaRow.RoomBookID = dataSet.GetRoomBookIDByCadID(roof.RoomID);
                        tmpAreaRow.NeighborRoomID = dataSet.GetRoomBookIDByCadID(roof.NeighborRoomID);
                        // The set is requested with the constant RoofPlane type, so computing it
                        // before AreaTypeID is assigned gives the same result.
                        tmpAreaRow.SetID = this.SaveSetToDataSet(ref dataSet, prj, roof.Setname, (int)Primitive.PrimitiveType.RoofPlane);
                        tmpAreaRow.AreaTypeID = (int)Primitive.PrimitiveType.RoofPlane;

                        GeometryDataSet.GeoPropertiesRow tmpGeoPropertyRow = dataSet.GeoProperties.NewGeoPropertiesRow();
                        tmpGeoPropertyRow.Polygon = roof.ClipperPolygon.ToXML();
                        tmpGeoPropertyRow.Triangs3D = dataSet.SerializeArrayList(roof.Triangs3D); ;
                        tmpGeoPropertyRow.NormalVector = roof.NormalVector.ToString(mFormat);
                        // The transform vector and reference point are formatted with the globals'
                        // current number format, while the normal vector and profile use mFormat.
                        tmpGeoPropertyRow.TransfromVector = roof.TransformVector.ToString(_globals.NumberFormat);
                        tmpGeoPropertyRow.ReferencePoint = roof.ReferencePoint.ToString(_globals.NumberFormat);
                        tmpGeoPropertyRow.Profile = roof.Profile.ToXML(mFormat, _globals.AppSettings.ALReader_CalculateTriRects);
                        dataSet.GeoProperties.Rows.Add(tmpGeoPropertyRow);
                        tmpAreaRow.GeoPropertyID = tmpGeoPropertyRow.GeoPropertyID;
                        dataSet.Areas.Rows.Add(tmpAreaRow);

                        // Roof openings are matched through the same UniqueWallID field as wall
                        // openings, compared here against the roof's UniqueID.
                        foreach (Opening opening in building.Openings)
                        {
                            if (opening.UniqueWallID == tmpAreaRow.UniqueID)
                            {
                                GeometryDataSet.OpeningsRow tmpOpeningsRow = dataSet.Openings.NewOpeningsRow();
                                tmpOpeningsRow.BruttoArea = opening.EnergyArea;
                                tmpOpeningsRow.Name = opening.Name;
                                tmpOpeningsRow.CadID = opening.CadID;
                                tmpOpeningsRow.AreaID = tmpAreaRow.AreaID;
                                tmpOpeningsRow.RoomBookID = tmpAreaRow.RoomBookID;
                                tmpOpeningsRow.Length = opening.Length;
                                tmpOpeningsRow.Height = opening.Height;
                                tmpOpeningsRow.Orientation = opening.Orientation;
                                tmpOpeningsRow.OrientationString = opening.OrientationString;
                                tmpOpeningsRow.SetID = this.SaveSetToDataSet(ref dataSet, prj, opening.Setname, (int)opening.PrimType);
                                tmpOpeningsRow.AreaTypeID = (int)opening.PrimType;
                                tmpOpeningsRow.WallDistance = opening.WallDistance;
                                tmpOpeningsRow.ParapetHeight = opening.ParapetHeight;
                                GeometryDataSet.GeoPropertiesRow tmpOpeningGeoRow = dataSet.GeoProperties.NewGeoPropertiesRow();
                                if (opening.Triangs3D != null)
                                {
                                    tmpOpeningGeoRow.Triangs3D = dataSet.SerializeArrayList(opening.Triangs3D);
                                }
                                Vector3D tmpNormal = opening.NormalVector;
                                tmpOpeningGeoRow.NormalVector = opening.NormalVector.ToString(mFormat);
                                tmpOpeningGeoRow.Polygon = opening.ClipperPolygon.ToXML();
                                tmpOpeningGeoRow.Profile = opening.Profile.ToXML(mFormat, _globals.AppSettings.ALReader_CalculateTriRects);
                                dataSet.GeoProperties.Rows.Add(tmpOpeningGeoRow);
                                tmpOpeningsRow.GeoPropertyID = tmpOpeningGeoRow.GeoPropertyID;
                                //------------------------------
                                // Kommnt ein Fehler auf, Wird die Öffnung nicht in die ADw-Version geschrieben
                                // als konsequenz wird die gesamte Öffnung verworfen (automatisch)
                                //------------------------------
                                try
                                {
                                    // No debug message is sent for openings on roofs, unlike those
                                    // on walls, so a rejected roof opening leaves no trace.
                                    dataSet.Openings.Rows.Add(tmpOpeningsRow);
                                }
                                catch { }
                            }
                        }
                    }
                    #endregion
                }
            }
            // The returned dataset contains only the rows built in this call; the project's stored
            // lists are read and not changed.
            return dataSet;
        }

        /// <summary>
        /// Returns the SetID for a name and type pair, so every room, area and opening can refer to
        /// a shared set row.
        /// </summary>
        public int SaveSetToDataSet(ref GeometryDataSet geoDataSet, GeometryDataSet.ProjectsRow rowProject, string setName, int pType)
        {            
            GeometryDataSet.SetsRow tmpSetRow = geoDataSet.Sets.NewSetsRow();
            tmpSetRow.Name = setName;
            tmpSetRow.SetType = pType;
            tmpSetRow.ProjectID = rowProject.ProjectID;
            // Any exception from Rows.Add is treated as meaning the set already exists, and the ID
            // is then looked up by name and type. Example: the first wall in set "AW1" adds a row.
            // For the second, the ID comes either from a new row or, if adding fails, from the
            // existing "AW1"/Wall row.
            try
            {
                geoDataSet.Sets.Rows.Add(tmpSetRow);
                // The ID is read after the row is in the table and returned right away, so callers
                // can store it as a foreign key.
                return tmpSetRow.SetID;
            } catch
            {
                return geoDataSet.GetSetIDByName(setName, pType);
            }
        }
    }
}
