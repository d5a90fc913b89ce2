// The typed part of GeometryDataSet: tables, columns, keys and relations of the program's geometry data.
// Relations make no constraints: -1 in a key column means "none" (outside, no set, no layer).
using System;
using System.Collections;
using System.Data;

namespace GeometryDB
{
    public partial class GeometryDataSet : DataSet
    {
        /// <summary>
        /// The twelve typed tables. Each property is set once, in the constructor below, to the
        /// same object that is added to Tables, so a table reached through the property and one
        /// reached through Tables by name are the same object.
        /// </summary>
        public ProjectsDataTable Projects { get; private set; }
        public BuildingsDataTable Buildings { get; private set; }
        public FloorsDataTable Floors { get; private set; }
        public ZonesDataTable Zones { get; private set; }
        public LayersDataTable Layers { get; private set; }
        public SetsDataTable Sets { get; private set; }
        public AreaTypesDataTable AreaTypes { get; private set; }
        public RoomBooksDataTable RoomBooks { get; private set; }
        public AreasDataTable Areas { get; private set; }
        public OpeningsDataTable Openings { get; private set; }
        public GeoPropertiesDataTable GeoProperties { get; private set; }
        public BuildingPartsDataTable BuildingParts { get; private set; }

        /// <summary>
        /// Tables are added before the constraint and the relations because Relations.Add requires
        /// both tables of a relation to already belong to this DataSet. Columns are looked up by
        /// their string names, so renaming a column in a table class means changing the matching
        /// name here.
        /// </summary>
        public GeometryDataSet()
        {
            DataSetName = "GeometryDataSet";
            Tables.Add(Projects = new ProjectsDataTable());
            Tables.Add(Buildings = new BuildingsDataTable());
            Tables.Add(Floors = new FloorsDataTable());
            Tables.Add(Zones = new ZonesDataTable());
            Tables.Add(Layers = new LayersDataTable());
            Tables.Add(Sets = new SetsDataTable());
            Tables.Add(AreaTypes = new AreaTypesDataTable());
            Tables.Add(RoomBooks = new RoomBooksDataTable());
            Tables.Add(Areas = new AreasDataTable());
            Tables.Add(Openings = new OpeningsDataTable());
            Tables.Add(GeoProperties = new GeoPropertiesDataTable());
            Tables.Add(BuildingParts = new BuildingPartsDataTable());
            // Name and SetType are unique together, not each alone. "A" with type 1 and "A" with
            // type 2 may both exist, but a second "A" with type 1 throws ConstraintException on
            // Rows.Add. AddSet looks the pair up before it adds a row.
            Sets.Constraints.Add(new UniqueConstraint("Sets_Name_SetType", new DataColumn[] { Sets.Columns["Name"], Sets.Columns["SetType"] }));
            // Every relation passes false for createConstraints, so no foreign-key check exists. A
            // child key may hold -1 or an ID no parent has, and the typed parent property then
            // returns null. RecursiveDeleteDataRow follows each relation here from parent to
            // child, except NeighborRoomBooks_Areas. Adding a relation therefore widens what a
            // recursive delete removes.
            Relations.Add(new DataRelation("Buildings_Floors", Buildings.Columns["BuildingID"], Floors.Columns["BuildingID"], false));
            Relations.Add(new DataRelation("Buildings_RoomBooks", Buildings.Columns["BuildingID"], RoomBooks.Columns["BuildingID"], false));
            Relations.Add(new DataRelation("Floors_RoomBooks", Floors.Columns["FloorID"], RoomBooks.Columns["FloorID"], false));
            Relations.Add(new DataRelation("Zones_RoomBooks", Zones.Columns["ZoneID"], RoomBooks.Columns["ZoneID"], false));
            Relations.Add(new DataRelation("Layers_RoomBooks", Layers.Columns["LayerID"], RoomBooks.Columns["LayerID"], false));
            // GeoProperties is parent of rooms, areas and openings. A recursive delete of a
            // GeoProperties row therefore also removes each room, area and opening that points at
            // it. FixDB takes the other direction and removes only GeoProperties rows that have no
            // child in any of these three relations.
            Relations.Add(new DataRelation("GeoProperties_RoomBooks", GeoProperties.Columns["GeoPropertyID"], RoomBooks.Columns["GeoPropertyID"], false));
            // An area belongs to its room through RoomBookID. FixDB deletes every area for which
            // this relation finds no room.
            Relations.Add(new DataRelation("RoomBooks_Areas", RoomBooks.Columns["RoomBookID"], Areas.Columns["RoomBookID"], false));
            // Uses the same parent column as RoomBooks_Areas, but on NeighborRoomID.
            // RecursiveDeleteDataRow skips it by this exact name. Deleting a room therefore leaves
            // in place the areas of other rooms that name it as neighbour, and their
            // NeighborRoomID is not changed.
            Relations.Add(new DataRelation("NeighborRoomBooks_Areas", RoomBooks.Columns["RoomBookID"], Areas.Columns["NeighborRoomID"], false));
            Relations.Add(new DataRelation("AreaTypes_Areas", AreaTypes.Columns["AreaTypeID"], Areas.Columns["AreaTypeID"], false));
            Relations.Add(new DataRelation("Sets_Areas", Sets.Columns["SetID"], Areas.Columns["SetID"], false));
            Relations.Add(new DataRelation("GeoProperties_Areas", GeoProperties.Columns["GeoPropertyID"], Areas.Columns["GeoPropertyID"], false));
            // Openings belong both to an area and directly to a room. Deleting a room reaches its
            // openings through RoomBooks_Areas then Areas_Openings, and also through
            // RoomBooks_Openings.
            Relations.Add(new DataRelation("Areas_Openings", Areas.Columns["AreaID"], Openings.Columns["AreaID"], false));
            Relations.Add(new DataRelation("RoomBooks_Openings", RoomBooks.Columns["RoomBookID"], Openings.Columns["RoomBookID"], false));
            Relations.Add(new DataRelation("AreaTypes_Openings", AreaTypes.Columns["AreaTypeID"], Openings.Columns["AreaTypeID"], false));
            Relations.Add(new DataRelation("Sets_Openings", Sets.Columns["SetID"], Openings.Columns["SetID"], false));
            Relations.Add(new DataRelation("GeoProperties_Openings", GeoProperties.Columns["GeoPropertyID"], Openings.Columns["GeoPropertyID"], false));
            // BuildingParts sits above GeoProperties, so a recursive delete of a building part
            // reaches its geometry rows and, from them, the rooms, areas and openings that use
            // that geometry.
            Relations.Add(new DataRelation("BuildingParts_GeoProperties", BuildingParts.Columns["BuildingPartID"], GeoProperties.Columns["BuildingPartID"], false));
        }

        /// <summary>
        /// Base of every table below: an int primary key added as the first column, a typed
        /// indexer, and enumeration. It implements IEnumerable itself so that foreach over a table
        /// walks Rows; the look-ups rely on this, casting each item to the row class.
        /// </summary>
        public abstract class TypedTable<TRow> : DataTable, IEnumerable where TRow : DataRow
        {
            /// <summary>
            /// primaryKey names the key column. autoIncrement is false only for AreaTypes, whose
            /// keys the caller must set.
            /// </summary>
            protected TypedTable(string name, string primaryKey, bool autoIncrement)
                : base(name)
            {
                DataColumn key = Columns.Add(primaryKey, typeof(int));
                key.AutoIncrement = autoIncrement;
                // Seed 0 and step 1 hand out keys 0, 1, 2 and so on as rows are created, so 0 is a
                // valid ID. That is why the look-ups return -1 for none and callers test >= 0
                // rather than > 0.
                key.AutoIncrementSeed = 0;
                key.AutoIncrementStep = 1;
                // Setting PrimaryKey makes the key column unique and not nullable. It also lets
                // Rows.Find(id) work, which FixDB uses for AreaTypes and FindByOpeningID uses for
                // openings.
                PrimaryKey = new DataColumn[] { key };
            }

            /// <summary>
            /// A null default is stored as DBNull.Value, meaning no default. FixDB fills empty
            /// cells only in columns whose DefaultValue is not DBNull, so passing null here keeps a
            /// column out of that repair. Example: Zones.Heated has default true, so a zone row
            /// holding DBNull there gets true, while Zones.Name stays DBNull.
            /// </summary>
            protected void AddColumn(string name, Type type, object defaultValue)
            {
                Columns.Add(name, type).DefaultValue = defaultValue ?? DBNull.Value;
            }

            /// <summary>
            /// Count and the indexer read Rows, so valid indexes run from 0 to Count-1 in Rows
            /// order. FixDB walks Areas, Openings and GeoProperties backwards because removing a
            /// row shifts every later index down by one.
            /// </summary>
            public int Count { get { return Rows.Count; } }

            /// <summary>
            /// The cast succeeds because each table's NewRowFromBuilder creates TRow instances
            /// only.
            /// </summary>
            public TRow this[int index] { get { return (TRow)Rows[index]; } }

            public IEnumerator GetEnumerator() { return Rows.GetEnumerator(); }

            /// <summary>
            /// Tells DataTable which row class this table's rows are.
            /// </summary>
            protected override Type GetRowType() { return typeof(TRow); }

            /// <summary>
            /// DataTable calls this when it needs a new table of the same class, for example in
            /// Clone or Copy. Activator needs the public parameterless constructor that every table
            /// class below has, and that constructor builds the key and columns again.
            /// </summary>
            protected override DataTable CreateInstance() { return (DataTable)Activator.CreateInstance(GetType()); }
        }

        /// <summary>
        /// Base of every row class: typed reads that refuse DBNull, and parent and child access
        /// through relations named as strings.
        /// </summary>
        public abstract class TypedRow : DataRow
        {
            protected TypedRow(DataRowBuilder rb) : base(rb) { }

            /// <summary>
            /// Reads by column name and unboxes to T, so T must match the column type exactly.
            /// Get&lt;int&gt; on an int column works, but Get&lt;double&gt; on that column throws
            /// InvalidCastException. A DBNull cell throws StrongTypingException naming the column
            /// and table. That is why some rows offer Is...Null checks to call before reading a
            /// column that may stay empty.
            /// </summary>
            protected T Get<T>(string column)
            {
                object value = this[column];
                if (value == DBNull.Value)
                    throw new StrongTypingException("The value for column '" + column + "' in table '" + Table.TableName + "' is DBNull.", null);
                return (T)value;
            }

            /// <summary>
            /// Finds the relation by name among this table's parent relations and returns the
            /// parent row whose key equals this row's value. The result is null when none matches,
            /// for example SetID -1. FixDB relies on that null to find areas without a room and
            /// openings without an area.
            /// </summary>
            protected T Parent<T>(string relation) where T : DataRow
            {
                return (T)GetParentRow(Table.ParentRelations[relation]);
            }

            /// <summary>
            /// Writes the parent row's key value into this row's column for the named relation.
            /// </summary>
            protected void SetParent(string relation, DataRow parent)
            {
                SetParentRow(parent, Table.ParentRelations[relation]);
            }

            /// <summary>
            /// GetChildRows returns DataRow[], and copying into a T[] hands callers a typed array.
            /// The array is empty when no child row points at this row; FixDB tests its Length.
            /// </summary>
            protected T[] Children<T>(string relation) where T : DataRow
            {
                DataRow[] rows = GetChildRows(Table.ChildRelations[relation]);
                T[] result = new T[rows.Length];
                rows.CopyTo(result, 0);
                return result;
            }
        }

        /// <summary>
        /// Projects: auto-numbered ProjectID plus project data. AddZone and AddSet give new rows
        /// the ProjectID of the row at index 0, or -1 when this table is empty.
        /// </summary>
        public class ProjectsDataTable : TypedTable<ProjectsRow>
        {
            public ProjectsDataTable()
                : base("Projects", "ProjectID", true)
            {
                AddColumn("ProjectName", typeof(string), null);
                AddColumn("ProjectPath", typeof(string), null);
                AddColumn("UserName", typeof(string), null);
                AddColumn("NorthDirection", typeof(double), null);
                AddColumn("ProjectType", typeof(int), null);
                AddColumn("ConstructionType", typeof(string), null);
                AddColumn("BuildingType", typeof(string), null);
                AddColumn("Province", typeof(string), null);
                AddColumn("Provision", typeof(string), null);
                AddColumn("BuildingYear", typeof(string), null);
                AddColumn("Country", typeof(string), null);
            }

            /// <summary>
            /// NewProjectsRow returns a detached row that already holds its new ProjectID and the
            /// column defaults. The row becomes part of the table only through AddProjectsRow.
            /// </summary>
            public ProjectsRow NewProjectsRow() { return (ProjectsRow)NewRow(); }
            public void AddProjectsRow(ProjectsRow row) { Rows.Add(row); }
            /// <summary>
            /// NewRow calls this, so every row of this table is a ProjectsRow; the same pattern
            /// holds in each table below.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ProjectsRow(builder); }
        }

        public class ProjectsRow : TypedRow
        {
            internal ProjectsRow(DataRowBuilder rb) : base(rb) { }

            /// <summary>
            /// No column of this table has a default, so reading any property of a field that was
            /// never set throws StrongTypingException.
            /// </summary>
            public int ProjectID { get { return Get<int>("ProjectID"); } set { this["ProjectID"] = value; } }
            public string ProjectName { get { return Get<string>("ProjectName"); } set { this["ProjectName"] = value; } }
            public string ProjectPath { get { return Get<string>("ProjectPath"); } set { this["ProjectPath"] = value; } }
            public string UserName { get { return Get<string>("UserName"); } set { this["UserName"] = value; } }
            public double NorthDirection { get { return Get<double>("NorthDirection"); } set { this["NorthDirection"] = value; } }
            public int ProjectType { get { return Get<int>("ProjectType"); } set { this["ProjectType"] = value; } }
            public string ConstructionType { get { return Get<string>("ConstructionType"); } set { this["ConstructionType"] = value; } }
            public string BuildingType { get { return Get<string>("BuildingType"); } set { this["BuildingType"] = value; } }
            public string Province { get { return Get<string>("Province"); } set { this["Province"] = value; } }
            public string Provision { get { return Get<string>("Provision"); } set { this["Provision"] = value; } }
            public string BuildingYear { get { return Get<string>("BuildingYear"); } set { this["BuildingYear"] = value; } }
            public string Country { get { return Get<string>("Country"); } set { this["Country"] = value; } }
            /// <summary>
            /// Only these three columns have null checks; call them before the matching getter.
            /// </summary>
            public bool IsProjectTypeNull() { return IsNull("ProjectType"); }
            public bool IsConstructionTypeNull() { return IsNull("ConstructionType"); }
            public bool IsBuildingYearNull() { return IsNull("BuildingYear"); }
        }

        /// <summary>
        /// Buildings: BuildingID is the parent key for floors and rooms. A recursive delete of a
        /// building removes its floors and the rooms on them, and also rooms tied to the building
        /// directly.
        /// </summary>
        public class BuildingsDataTable : TypedTable<BuildingsRow>
        {
            public BuildingsDataTable()
                : base("Buildings", "BuildingID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("Index", typeof(int), null);
                AddColumn("BaseHeight", typeof(double), null);
                AddColumn("ProjectID", typeof(int), null);
            }

            public BuildingsRow NewBuildingsRow() { return (BuildingsRow)NewRow(); }
            public void AddBuildingsRow(BuildingsRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new BuildingsRow(builder); }
        }

        public class BuildingsRow : TypedRow
        {
            internal BuildingsRow(DataRowBuilder rb) : base(rb) { }

            public int BuildingID { get { return Get<int>("BuildingID"); } set { this["BuildingID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int Index { get { return Get<int>("Index"); } set { this["Index"] = value; } }
            public double BaseHeight { get { return Get<double>("BaseHeight"); } set { this["BaseHeight"] = value; } }
            public int ProjectID { get { return Get<int>("ProjectID"); } set { this["ProjectID"] = value; } }
        }

        /// <summary>
        /// Floors: GetFloorRowByIndex matches Index and BuildingID together, so the same Index may
        /// repeat in different buildings. The first match in Rows order wins.
        /// </summary>
        public class FloorsDataTable : TypedTable<FloorsRow>
        {
            public FloorsDataTable()
                : base("Floors", "FloorID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("Index", typeof(int), null);
                AddColumn("Elevation", typeof(double), null);
                AddColumn("Height", typeof(double), null);
                AddColumn("BuildingID", typeof(int), null);
            }

            public DataColumn HeightColumn { get { return Columns["Height"]; } }
            public DataColumn IndexColumn { get { return Columns["Index"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }

            public FloorsRow NewFloorsRow() { return (FloorsRow)NewRow(); }
            public void AddFloorsRow(FloorsRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new FloorsRow(builder); }
        }

        public class FloorsRow : TypedRow
        {
            internal FloorsRow(DataRowBuilder rb) : base(rb) { }

            public int FloorID { get { return Get<int>("FloorID"); } set { this["FloorID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int Index { get { return Get<int>("Index"); } set { this["Index"] = value; } }
            public double Elevation { get { return Get<double>("Elevation"); } set { this["Elevation"] = value; } }
            public double Height { get { return Get<double>("Height"); } set { this["Height"] = value; } }
            public int BuildingID { get { return Get<int>("BuildingID"); } set { this["BuildingID"] = value; } }
            /// <summary>
            /// Null when BuildingID matches no building, since the relation makes no constraint.
            /// </summary>
            public BuildingsRow BuildingsRow { get { return Parent<BuildingsRow>("Buildings_Floors"); } set { SetParent("Buildings_Floors", value); } }
        }

        /// <summary>
        /// Zones: Heated and Import default to true, so NewZonesRow gives true for both, and FixDB
        /// writes true into any zone row holding DBNull there. AddZone adds rows through
        /// Zones.Rows.Add.
        /// </summary>
        public class ZonesDataTable : TypedTable<ZonesRow>
        {
            public ZonesDataTable()
                : base("Zones", "ZoneID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("Index", typeof(int), null);
                AddColumn("ProjectID", typeof(int), null);
                // Color here is an int. AddZone stores an ARGB value in it.
                AddColumn("Color", typeof(int), null);
                AddColumn("Heated", typeof(bool), true);
                AddColumn("Import", typeof(bool), true);
            }

            public DataColumn HeatedColumn { get { return Columns["Heated"]; } }
            public DataColumn ImportColumn { get { return Columns["Import"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }

            public ZonesRow NewZonesRow() { return (ZonesRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ZonesRow(builder); }
        }

        public class ZonesRow : TypedRow
        {
            internal ZonesRow(DataRowBuilder rb) : base(rb) { }

            public int ZoneID { get { return Get<int>("ZoneID"); } set { this["ZoneID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int Index { get { return Get<int>("Index"); } set { this["Index"] = value; } }
            public int ProjectID { get { return Get<int>("ProjectID"); } set { this["ProjectID"] = value; } }
            public int Color { get { return Get<int>("Color"); } set { this["Color"] = value; } }
            public bool Heated { get { return Get<bool>("Heated"); } set { this["Heated"] = value; } }
            public bool Import { get { return Get<bool>("Import"); } set { this["Import"] = value; } }
        }

        /// <summary>
        /// Layers: GetLayerIDByIndex returns the LayerID of the first row with the given Index.
        /// </summary>
        public class LayersDataTable : TypedTable<LayersRow>
        {
            public LayersDataTable()
                : base("Layers", "LayerID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("Index", typeof(int), null);
                AddColumn("Status", typeof(string), null);
                // Color is a string in this table but an int in Zones and GeoProperties, so values
                // need converting to move between them.
                AddColumn("Color", typeof(string), null);
                AddColumn("ProjectID", typeof(int), null);
            }

            public LayersRow NewLayersRow() { return (LayersRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new LayersRow(builder); }
        }

        public class LayersRow : TypedRow
        {
            internal LayersRow(DataRowBuilder rb) : base(rb) { }

            public int LayerID { get { return Get<int>("LayerID"); } set { this["LayerID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int Index { get { return Get<int>("Index"); } set { this["Index"] = value; } }
            public string Status { get { return Get<string>("Status"); } set { this["Status"] = value; } }
            public string Color { get { return Get<string>("Color"); } set { this["Color"] = value; } }
            public int ProjectID { get { return Get<int>("ProjectID"); } set { this["ProjectID"] = value; } }
        }

        /// <summary>
        /// Sets: Name and SetType form the unique pair from the DataSet constructor, and
        /// GetSetIDByName matches both of them.
        /// </summary>
        public class SetsDataTable : TypedTable<SetsRow>
        {
            public SetsDataTable()
                : base("Sets", "SetID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("SetType", typeof(int), null);
                AddColumn("ProjectID", typeof(int), null);
            }

            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn SetTypeColumn { get { return Columns["SetType"]; } }

            public SetsRow NewSetsRow() { return (SetsRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new SetsRow(builder); }
        }

        public class SetsRow : TypedRow
        {
            internal SetsRow(DataRowBuilder rb) : base(rb) { }

            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int SetType { get { return Get<int>("SetType"); } set { this["SetType"] = value; } }
            public int ProjectID { get { return Get<int>("ProjectID"); } set { this["ProjectID"] = value; } }
        }

        /// <summary>
        /// AreaTypes: the key is not auto-numbered. FixDB inserts IDs 0 to 8, one for each entry of
        /// AreaTypeNames, so an AreaTypeID equals the index into that array; for example, 1 is
        /// "Wall". Areas and openings point here through AreaTypeID.
        /// </summary>
        public class AreaTypesDataTable : TypedTable<AreaTypesRow>
        {
            public AreaTypesDataTable()
                : base("AreaTypes", "AreaTypeID", false)
            {
                AddColumn("Name", typeof(string), null);
            }

            public AreaTypesRow NewAreaTypesRow() { return (AreaTypesRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new AreaTypesRow(builder); }
        }

        public class AreaTypesRow : TypedRow
        {
            internal AreaTypesRow(DataRowBuilder rb) : base(rb) { }

            public int AreaTypeID { get { return Get<int>("AreaTypeID"); } set { this["AreaTypeID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
        }

        /// <summary>
        /// RoomBooks: SetID and LayerID default to -1, which no auto-numbered key (0 and up)
        /// matches. BaseHeight defaults to 0.0 and HeightFromFloor to false. CadID, BuildingID,
        /// FloorID, ZoneID and GeoPropertyID have no default. GetRoomBookIDByCadID reads CadID of
        /// every row before the match, so one room left without a CadID makes it throw.
        /// </summary>
        public class RoomBooksDataTable : TypedTable<RoomBooksRow>
        {
            public RoomBooksDataTable()
                : base("RoomBooks", "RoomBookID", true)
            {
                AddColumn("CadID", typeof(int), null);
                AddColumn("Name", typeof(string), null);
                AddColumn("BruttoArea", typeof(double), null);
                AddColumn("BruttoVolume", typeof(double), null);
                AddColumn("Height", typeof(double), null);
                AddColumn("Length", typeof(double), null);
                AddColumn("Width", typeof(double), null);
                AddColumn("BuildingID", typeof(int), null);
                AddColumn("FloorID", typeof(int), null);
                AddColumn("SetID", typeof(int), -1);
                AddColumn("LayerID", typeof(int), -1);
                AddColumn("ZoneID", typeof(int), null);
                AddColumn("GeoPropertyID", typeof(int), null);
                AddColumn("BaseHeight", typeof(double), 0.0);
                AddColumn("HeightFromFloor", typeof(bool), false);
            }

            public DataColumn BruttoAreaColumn { get { return Columns["BruttoArea"]; } }
            public DataColumn BruttoVolumeColumn { get { return Columns["BruttoVolume"]; } }
            public DataColumn CadIDColumn { get { return Columns["CadID"]; } }
            public DataColumn HeightColumn { get { return Columns["Height"]; } }
            public DataColumn LengthColumn { get { return Columns["Length"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn WidthColumn { get { return Columns["Width"]; } }

            public RoomBooksRow NewRoomBooksRow() { return (RoomBooksRow)NewRow(); }
            public void AddRoomBooksRow(RoomBooksRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new RoomBooksRow(builder); }
        }

        public class RoomBooksRow : TypedRow
        {
            internal RoomBooksRow(DataRowBuilder rb) : base(rb) { }

            public int RoomBookID { get { return Get<int>("RoomBookID"); } set { this["RoomBookID"] = value; } }
            public int CadID { get { return Get<int>("CadID"); } set { this["CadID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public double BruttoArea { get { return Get<double>("BruttoArea"); } set { this["BruttoArea"] = value; } }
            public double BruttoVolume { get { return Get<double>("BruttoVolume"); } set { this["BruttoVolume"] = value; } }
            public double Height { get { return Get<double>("Height"); } set { this["Height"] = value; } }
            public double Length { get { return Get<double>("Length"); } set { this["Length"] = value; } }
            public double Width { get { return Get<double>("Width"); } set { this["Width"] = value; } }
            public int BuildingID { get { return Get<int>("BuildingID"); } set { this["BuildingID"] = value; } }
            public int FloorID { get { return Get<int>("FloorID"); } set { this["FloorID"] = value; } }
            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }
            public int LayerID { get { return Get<int>("LayerID"); } set { this["LayerID"] = value; } }
            public int ZoneID { get { return Get<int>("ZoneID"); } set { this["ZoneID"] = value; } }
            public int GeoPropertyID { get { return Get<int>("GeoPropertyID"); } set { this["GeoPropertyID"] = value; } }
            public double BaseHeight { get { return Get<double>("BaseHeight"); } set { this["BaseHeight"] = value; } }
            public bool HeightFromFloor { get { return Get<bool>("HeightFromFloor"); } set { this["HeightFromFloor"] = value; } }
            /// <summary>
            /// Each parent property returns null when the key matches no parent row. For example, a
            /// room whose ZoneID is not in Zones gives ZonesRow null, and LayerID -1 gives
            /// LayersRow null.
            /// </summary>
            public BuildingsRow BuildingsRow { get { return Parent<BuildingsRow>("Buildings_RoomBooks"); } set { SetParent("Buildings_RoomBooks", value); } }
            public FloorsRow FloorsRow { get { return Parent<FloorsRow>("Floors_RoomBooks"); } set { SetParent("Floors_RoomBooks", value); } }
            public ZonesRow ZonesRow { get { return Parent<ZonesRow>("Zones_RoomBooks"); } set { SetParent("Zones_RoomBooks", value); } }
            public LayersRow LayersRow { get { return Parent<LayersRow>("Layers_RoomBooks"); } set { SetParent("Layers_RoomBooks", value); } }
            public GeoPropertiesRow GeoPropertiesRow { get { return Parent<GeoPropertiesRow>("GeoProperties_RoomBooks"); } set { SetParent("GeoProperties_RoomBooks", value); } }
        }

        /// <summary>
        /// Areas: NeighborRoomID and ShapeEdgeIndex default to -1, CadID to 0, and Orientation and
        /// Width to 0.0. The energy text columns default to an empty string. RoomBookID and
        /// AreaTypeID have no default, and FixDB deletes any area whose RoomBookID is DBNull or
        /// names no room.
        /// </summary>
        public class AreasDataTable : TypedTable<AreasRow>
        {
            public AreasDataTable()
                : base("Areas", "AreaID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("BruttoArea", typeof(double), null);
                AddColumn("NettoArea", typeof(double), null);
                AddColumn("CadID", typeof(int), 0);
                AddColumn("NeighborRoomID", typeof(int), -1);
                AddColumn("Height", typeof(double), null);
                AddColumn("Length", typeof(double), null);
                AddColumn("Inclination", typeof(double), null);
                AddColumn("Orientation", typeof(double), 0.0);
                AddColumn("OrientationString", typeof(string), null);
                AddColumn("UniqueID", typeof(string), null);
                AddColumn("Width", typeof(double), 0.0);
                AddColumn("RoomBookID", typeof(int), null);
                AddColumn("AreaTypeID", typeof(int), null);
                AddColumn("SetID", typeof(int), -1);
                AddColumn("GeoPropertyID", typeof(int), null);
                AddColumn("EnergyParam1", typeof(string), "");
                AddColumn("EnergyParam2", typeof(string), "");
                AddColumn("UValue", typeof(string), "");
                AddColumn("ShapeEdgeIndex", typeof(int), -1);
            }

            public DataColumn AreaTypeIDColumn { get { return Columns["AreaTypeID"]; } }
            public DataColumn BruttoAreaColumn { get { return Columns["BruttoArea"]; } }
            public DataColumn CadIDColumn { get { return Columns["CadID"]; } }
            public DataColumn EnergyParam1Column { get { return Columns["EnergyParam1"]; } }
            public DataColumn HeightColumn { get { return Columns["Height"]; } }
            public DataColumn InclinationColumn { get { return Columns["Inclination"]; } }
            public DataColumn LengthColumn { get { return Columns["Length"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn NeighborRoomIDColumn { get { return Columns["NeighborRoomID"]; } }
            public DataColumn OrientationStringColumn { get { return Columns["OrientationString"]; } }
            public DataColumn UValueColumn { get { return Columns["UValue"]; } }
            public DataColumn UniqueIDColumn { get { return Columns["UniqueID"]; } }

            public AreasRow NewAreasRow() { return (AreasRow)NewRow(); }
            public void AddAreasRow(AreasRow row) { Rows.Add(row); }
            /// <summary>
            /// Removes only this row, unlike RecursiveDeleteDataRow. Its openings keep an AreaID
            /// that now matches nothing until FixDB deletes them.
            /// </summary>
            public void RemoveAreasRow(AreasRow row) { Rows.Remove(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new AreasRow(builder); }
        }

        public class AreasRow : TypedRow
        {
            internal AreasRow(DataRowBuilder rb) : base(rb) { }

            public int AreaID { get { return Get<int>("AreaID"); } set { this["AreaID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public double BruttoArea { get { return Get<double>("BruttoArea"); } set { this["BruttoArea"] = value; } }
            public double NettoArea { get { return Get<double>("NettoArea"); } set { this["NettoArea"] = value; } }
            public int CadID { get { return Get<int>("CadID"); } set { this["CadID"] = value; } }
            public int NeighborRoomID { get { return Get<int>("NeighborRoomID"); } set { this["NeighborRoomID"] = value; } }
            public double Height { get { return Get<double>("Height"); } set { this["Height"] = value; } }
            public double Length { get { return Get<double>("Length"); } set { this["Length"] = value; } }
            public double Inclination { get { return Get<double>("Inclination"); } set { this["Inclination"] = value; } }
            public double Orientation { get { return Get<double>("Orientation"); } set { this["Orientation"] = value; } }
            public string OrientationString { get { return Get<string>("OrientationString"); } set { this["OrientationString"] = value; } }
            public string UniqueID { get { return Get<string>("UniqueID"); } set { this["UniqueID"] = value; } }
            public double Width { get { return Get<double>("Width"); } set { this["Width"] = value; } }
            public int RoomBookID { get { return Get<int>("RoomBookID"); } set { this["RoomBookID"] = value; } }
            public int AreaTypeID { get { return Get<int>("AreaTypeID"); } set { this["AreaTypeID"] = value; } }
            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }
            public int GeoPropertyID { get { return Get<int>("GeoPropertyID"); } set { this["GeoPropertyID"] = value; } }
            public string EnergyParam1 { get { return Get<string>("EnergyParam1"); } set { this["EnergyParam1"] = value; } }
            public string EnergyParam2 { get { return Get<string>("EnergyParam2"); } set { this["EnergyParam2"] = value; } }
            public string UValue { get { return Get<string>("UValue"); } set { this["UValue"] = value; } }
            public int ShapeEdgeIndex { get { return Get<int>("ShapeEdgeIndex"); } set { this["ShapeEdgeIndex"] = value; } }
            public RoomBooksRow RoomBooksRow { get { return Parent<RoomBooksRow>("RoomBooks_Areas"); } set { SetParent("RoomBooks_Areas", value); } }
            /// <summary>
            /// Parent found through NeighborRoomID rather than RoomBookID; null for -1.
            /// </summary>
            public RoomBooksRow RoomBooksRowByNeighborRoomBooks_Areas { get { return Parent<RoomBooksRow>("NeighborRoomBooks_Areas"); } set { SetParent("NeighborRoomBooks_Areas", value); } }
            public AreaTypesRow AreaTypesRow { get { return Parent<AreaTypesRow>("AreaTypes_Areas"); } set { SetParent("AreaTypes_Areas", value); } }
            public SetsRow SetsRow { get { return Parent<SetsRow>("Sets_Areas"); } set { SetParent("Sets_Areas", value); } }
            public GeoPropertiesRow GeoPropertiesRow { get { return Parent<GeoPropertiesRow>("GeoProperties_Areas"); } set { SetParent("GeoProperties_Areas", value); } }
        }

        /// <summary>
        /// Openings: SetID defaults to -1, WallDistance and ParapetHeight to 0.0, and the five text
        /// value columns to an empty string. AreaID and RoomBookID have no default, so an opening
        /// added without AreaID is removed by FixDB.
        /// </summary>
        public class OpeningsDataTable : TypedTable<OpeningsRow>
        {
            public OpeningsDataTable()
                : base("Openings", "OpeningID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("CadID", typeof(int), null);
                AddColumn("AreaID", typeof(int), null);
                AddColumn("RoomBookID", typeof(int), null);
                AddColumn("BruttoArea", typeof(double), null);
                AddColumn("Length", typeof(double), null);
                AddColumn("Height", typeof(double), null);
                AddColumn("Orientation", typeof(double), null);
                AddColumn("OrientationString", typeof(string), null);
                AddColumn("SetID", typeof(int), -1);
                AddColumn("AreaTypeID", typeof(int), null);
                AddColumn("WallDistance", typeof(double), 0.0);
                AddColumn("ParapetHeight", typeof(double), 0.0);
                AddColumn("GeoPropertyID", typeof(int), null);
                AddColumn("EnergyParam1", typeof(string), "");
                AddColumn("EnergyParam2", typeof(string), "");
                AddColumn("UValue", typeof(string), "");
                AddColumn("GValue", typeof(string), "");
                AddColumn("GlassFactor", typeof(string), "");
            }

            public DataColumn AreaTypeIDColumn { get { return Columns["AreaTypeID"]; } }
            public DataColumn BruttoAreaColumn { get { return Columns["BruttoArea"]; } }
            public DataColumn CadIDColumn { get { return Columns["CadID"]; } }
            public DataColumn EnergyParam1Column { get { return Columns["EnergyParam1"]; } }
            public DataColumn GValueColumn { get { return Columns["GValue"]; } }
            public DataColumn GlassFactorColumn { get { return Columns["GlassFactor"]; } }
            public DataColumn HeightColumn { get { return Columns["Height"]; } }
            public DataColumn LengthColumn { get { return Columns["Length"]; } }
            public DataColumn NameColumn { get { return Columns["Name"]; } }
            public DataColumn OrientationStringColumn { get { return Columns["OrientationString"]; } }
            public DataColumn UValueColumn { get { return Columns["UValue"]; } }

            public OpeningsRow NewOpeningsRow() { return (OpeningsRow)NewRow(); }
            public void AddOpeningsRow(OpeningsRow row) { Rows.Add(row); }
            /// <summary>
            /// Rows.Find on the primary key; null when no opening has that ID.
            /// </summary>
            public OpeningsRow FindByOpeningID(int openingID) { return (OpeningsRow)Rows.Find(openingID); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new OpeningsRow(builder); }
        }

        public class OpeningsRow : TypedRow
        {
            internal OpeningsRow(DataRowBuilder rb) : base(rb) { }

            public int OpeningID { get { return Get<int>("OpeningID"); } set { this["OpeningID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int CadID { get { return Get<int>("CadID"); } set { this["CadID"] = value; } }
            public int AreaID { get { return Get<int>("AreaID"); } set { this["AreaID"] = value; } }
            public int RoomBookID { get { return Get<int>("RoomBookID"); } set { this["RoomBookID"] = value; } }
            public double BruttoArea { get { return Get<double>("BruttoArea"); } set { this["BruttoArea"] = value; } }
            public double Length { get { return Get<double>("Length"); } set { this["Length"] = value; } }
            public double Height { get { return Get<double>("Height"); } set { this["Height"] = value; } }
            public double Orientation { get { return Get<double>("Orientation"); } set { this["Orientation"] = value; } }
            public string OrientationString { get { return Get<string>("OrientationString"); } set { this["OrientationString"] = value; } }
            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }
            public int AreaTypeID { get { return Get<int>("AreaTypeID"); } set { this["AreaTypeID"] = value; } }
            public double WallDistance { get { return Get<double>("WallDistance"); } set { this["WallDistance"] = value; } }
            public double ParapetHeight { get { return Get<double>("ParapetHeight"); } set { this["ParapetHeight"] = value; } }
            public int GeoPropertyID { get { return Get<int>("GeoPropertyID"); } set { this["GeoPropertyID"] = value; } }
            public string EnergyParam1 { get { return Get<string>("EnergyParam1"); } set { this["EnergyParam1"] = value; } }
            public string EnergyParam2 { get { return Get<string>("EnergyParam2"); } set { this["EnergyParam2"] = value; } }
            public string UValue { get { return Get<string>("UValue"); } set { this["UValue"] = value; } }
            public string GValue { get { return Get<string>("GValue"); } set { this["GValue"] = value; } }
            public string GlassFactor { get { return Get<string>("GlassFactor"); } set { this["GlassFactor"] = value; } }
            /// <summary>
            /// Null when AreaID matches no area; FixDB deletes openings in that state.
            /// </summary>
            public AreasRow AreasRow { get { return Parent<AreasRow>("Areas_Openings"); } set { SetParent("Areas_Openings", value); } }
            public RoomBooksRow RoomBooksRow { get { return Parent<RoomBooksRow>("RoomBooks_Openings"); } set { SetParent("RoomBooks_Openings", value); } }
            public AreaTypesRow AreaTypesRow { get { return Parent<AreaTypesRow>("AreaTypes_Openings"); } set { SetParent("AreaTypes_Openings", value); } }
            public SetsRow SetsRow { get { return Parent<SetsRow>("Sets_Openings"); } set { SetParent("Sets_Openings", value); } }
            public GeoPropertiesRow GeoPropertiesRow { get { return Parent<GeoPropertiesRow>("GeoProperties_Openings"); } set { SetParent("GeoProperties_Openings", value); } }
        }

        /// <summary>
        /// GeoProperties: geometry stored as text columns and shared through GeoPropertyID by
        /// rooms, areas and openings. Triangs3D holds text in the form built by SerializeArrayList.
        /// Deleted defaults to false; BuildingPartID has no default.
        /// </summary>
        public class GeoPropertiesDataTable : TypedTable<GeoPropertiesRow>
        {
            public GeoPropertiesDataTable()
                : base("GeoProperties", "GeoPropertyID", true)
            {
                AddColumn("Color", typeof(int), null);
                AddColumn("Profile", typeof(string), null);
                AddColumn("Polygon", typeof(string), null);
                AddColumn("Triangs3D", typeof(string), null);
                AddColumn("NormalVector", typeof(string), null);
                AddColumn("TransfromVector", typeof(string), null);
                AddColumn("ReferencePoint", typeof(string), null);
                AddColumn("StartPoint", typeof(string), null);
                AddColumn("BuildingPartID", typeof(int), null);
                AddColumn("Deleted", typeof(bool), false);
                AddColumn("Image2D", typeof(string), null);
                AddColumn("Image3D", typeof(string), null);
                AddColumn("Image2DTriRect", typeof(string), null);
            }

            public GeoPropertiesRow NewGeoPropertiesRow() { return (GeoPropertiesRow)NewRow(); }
            public void AddGeoPropertiesRow(GeoPropertiesRow row) { Rows.Add(row); }
            /// <summary>
            /// Removes only this row. FixDB calls it only after all three child arrays were empty,
            /// so no room, area or opening still points at the removed ID.
            /// </summary>
            public void RemoveGeoPropertiesRow(GeoPropertiesRow row) { Rows.Remove(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new GeoPropertiesRow(builder); }
        }

        public class GeoPropertiesRow : TypedRow
        {
            internal GeoPropertiesRow(DataRowBuilder rb) : base(rb) { }

            public int GeoPropertyID { get { return Get<int>("GeoPropertyID"); } set { this["GeoPropertyID"] = value; } }
            public int Color { get { return Get<int>("Color"); } set { this["Color"] = value; } }
            public string Profile { get { return Get<string>("Profile"); } set { this["Profile"] = value; } }
            public string Polygon { get { return Get<string>("Polygon"); } set { this["Polygon"] = value; } }
            public string Triangs3D { get { return Get<string>("Triangs3D"); } set { this["Triangs3D"] = value; } }
            public string NormalVector { get { return Get<string>("NormalVector"); } set { this["NormalVector"] = value; } }
            public string TransfromVector { get { return Get<string>("TransfromVector"); } set { this["TransfromVector"] = value; } }
            public string ReferencePoint { get { return Get<string>("ReferencePoint"); } set { this["ReferencePoint"] = value; } }
            public string StartPoint { get { return Get<string>("StartPoint"); } set { this["StartPoint"] = value; } }
            public int BuildingPartID { get { return Get<int>("BuildingPartID"); } set { this["BuildingPartID"] = value; } }
            public bool Deleted { get { return Get<bool>("Deleted"); } set { this["Deleted"] = value; } }
            public string Image2D { get { return Get<string>("Image2D"); } set { this["Image2D"] = value; } }
            public string Image3D { get { return Get<string>("Image3D"); } set { this["Image3D"] = value; } }
            public string Image2DTriRect { get { return Get<string>("Image2DTriRect"); } set { this["Image2DTriRect"] = value; } }
            /// <summary>
            /// Call these before the matching getter, which throws on DBNull.
            /// </summary>
            public bool IsBuildingPartIDNull() { return IsNull("BuildingPartID"); }
            public bool IsTransfromVectorNull() { return IsNull("TransfromVector"); }
            public bool IsImage2DNull() { return IsNull("Image2D"); }
            public bool IsImage3DNull() { return IsNull("Image3D"); }
            public bool IsImage2DTriRectNull() { return IsNull("Image2DTriRect"); }
            public BuildingPartsRow BuildingPartsRow { get { return Parent<BuildingPartsRow>("BuildingParts_GeoProperties"); } set { SetParent("BuildingParts_GeoProperties", value); } }
            /// <summary>
            /// Children through the three relations in which this row is parent. FixDB removes the
            /// row when all three arrays are empty.
            /// </summary>
            public AreasRow[] GetAreasRows() { return Children<AreasRow>("GeoProperties_Areas"); }
            public OpeningsRow[] GetOpeningsRows() { return Children<OpeningsRow>("GeoProperties_Openings"); }
            public RoomBooksRow[] GetRoomBooksRows() { return Children<RoomBooksRow>("GeoProperties_RoomBooks"); }
        }

        /// <summary>
        /// BuildingParts: Name, UID and XML text, keyed by an auto-numbered BuildingPartID that
        /// GeoProperties rows point at.
        /// </summary>
        public class BuildingPartsDataTable : TypedTable<BuildingPartsRow>
        {
            public BuildingPartsDataTable()
                : base("BuildingParts", "BuildingPartID", true)
            {
                AddColumn("Name", typeof(string), null);
                AddColumn("UID", typeof(string), null);
                AddColumn("XML", typeof(string), null);
            }

            public BuildingPartsRow NewBuildingPartsRow() { return (BuildingPartsRow)NewRow(); }
            public void AddBuildingPartsRow(BuildingPartsRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new BuildingPartsRow(builder); }
        }

        public class BuildingPartsRow : TypedRow
        {
            internal BuildingPartsRow(DataRowBuilder rb) : base(rb) { }

            /// <summary>
            /// No column here has a default, so each getter throws until its value is set.
            /// </summary>
            public int BuildingPartID { get { return Get<int>("BuildingPartID"); } set { this["BuildingPartID"] = value; } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public string UID { get { return Get<string>("UID"); } set { this["UID"] = value; } }
            public string XML { get { return Get<string>("XML"); } set { this["XML"] = value; } }
        }
    }
}
