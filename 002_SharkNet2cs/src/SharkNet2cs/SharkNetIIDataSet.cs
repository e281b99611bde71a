/*
 * Declares an in-memory DataSet of five typed tables. Each table is built from a list of column
 * names and types handed to a generic base, and each has a row class whose properties read and
 * write those columns by name. MetalTableAdapter fills the Metal table from SQL Server: each
 * public FillBy method appends an AND clause and its parameters to one SELECT. A shared Fill
 * builds the command, clears the table if asked and runs a SqlDataAdapter. The other adapter
 * classes are empty components.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;

namespace SharkNet2cs
{
    /// <summary>
    /// Typed DataSet of the SHARKNET2 database, written by hand: only the tables and columns the
    /// program uses (Metal, Events, Parameter, ParamSheet, XrayWidePositions).
    /// </summary>
    [DesignerCategory("code")]
    public partial class SharkNetIIDataSet : DataSet
    {
        /// <summary>
        /// Each table is created, stored in its property and added to Tables in one step, so the
        /// property and the collection hold the same object. The five table names differ, as they
        /// must, since Tables refuses a second table with a name already present.
        /// </summary>
        public SharkNetIIDataSet()
        {
            DataSetName = "SharkNetIIDataSet";
            Tables.Add(Metal = new MetalDataTable());
            Tables.Add(Events = new EventsDataTable());
            Tables.Add(Parameter = new ParameterDataTable());
            Tables.Add(ParamSheet = new ParamSheetDataTable());
            Tables.Add(XrayWidePositions = new XrayWidePositionsDataTable());
        }

        /// <summary>
        /// The setters are private and used only in the constructor, so each property always names
        /// the table held in Tables.
        /// </summary>
        public MetalDataTable Metal { get; private set; }
        /// <summary>
        /// new hides the protected Events handler list that DataSet inherits from
        /// MarshalByValueComponent. Inside this class, Events now names the table.
        /// </summary>
        public new EventsDataTable Events { get; private set; }
        public ParameterDataTable Parameter { get; private set; }
        public ParamSheetDataTable ParamSheet { get; private set; }
        public XrayWidePositionsDataTable XrayWidePositions { get; private set; }

        public partial class MetalDataTable : TypedTable<MetalRow>
        {
            /// <summary>
            /// The base takes the table name, then alternating column names and types. These eleven
            /// names are the columns SelectMetal reads, so Fill puts each result column into the
            /// column declared here.
            /// </summary>
            public MetalDataTable() : base("Metal",
                "ID", typeof(int), "DateTime", typeof(DateTime), "UnitNr", typeof(int), "Amplitude", typeof(int),
                "Phase", typeof(double), "MetalPos", typeof(int), "MetalCounter", typeof(int), "SetID", typeof(int),
                "ProductCounter", typeof(int), "BoardID", typeof(int), "BatchNr", typeof(int))
            {
                DataColumn id = Columns["ID"];
                id.AutoIncrement = true;
                // A seed of -1 and a step of -1 make IDs count down. The first row added locally
                // gets -1, the next -2.
                id.AutoIncrementSeed = -1;
                id.AutoIncrementStep = -1;
                id.AllowDBNull = false;
                // With ID as the primary key, a fill with ClearBeforeFill false updates a row
                // whose ID is already present instead of adding it a second time. Adding two rows
                // with one ID throws.
                PrimaryKey = new[] { id };
            }

            /// <summary>
            /// NewRow builds the row through NewRowFromBuilder below, which is why the cast to
            /// MetalRow holds. The row is not yet in the table.
            /// </summary>
            public MetalRow NewMetalRow() { return (MetalRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new MetalRow(builder); }
        }

        public partial class MetalRow : TypedRow
        {
            internal MetalRow(DataRowBuilder rb) : base(rb) { }

            /// <summary>
            /// Getters go through the base's Get&lt;T&gt; by column name and setters through the
            /// DataRow indexer. A renamed column must change in the table constructor and in both
            /// accessors.
            /// </summary>
            public int ID { get { return Get<int>("ID"); } set { this["ID"] = value; } }
            public DateTime DateTime { get { return Get<DateTime>("DateTime"); } set { this["DateTime"] = value; } }
            public int UnitNr { get { return Get<int>("UnitNr"); } set { this["UnitNr"] = value; } }
            public int Amplitude { get { return Get<int>("Amplitude"); } set { this["Amplitude"] = value; } }
            public double Phase { get { return Get<double>("Phase"); } set { this["Phase"] = value; } }
            public int MetalPos { get { return Get<int>("MetalPos"); } set { this["MetalPos"] = value; } }
            public int MetalCounter { get { return Get<int>("MetalCounter"); } set { this["MetalCounter"] = value; } }
            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }
            public int ProductCounter { get { return Get<int>("ProductCounter"); } set { this["ProductCounter"] = value; } }
            public int BoardID { get { return Get<int>("BoardID"); } set { this["BoardID"] = value; } }
            public int BatchNr { get { return Get<int>("BatchNr"); } set { this["BatchNr"] = value; } }

            /// <summary>
            /// Null tests exist for seven of the eleven columns. ID, DateTime, UnitNr and SetID
            /// have none here.
            /// </summary>
            public bool IsAmplitudeNull() { return IsNull("Amplitude"); }
            public bool IsPhaseNull() { return IsNull("Phase"); }
            public bool IsMetalPosNull() { return IsNull("MetalPos"); }
            public bool IsMetalCounterNull() { return IsNull("MetalCounter"); }
            public bool IsProductCounterNull() { return IsNull("ProductCounter"); }
            public bool IsBoardIDNull() { return IsNull("BoardID"); }
            public bool IsBatchNrNull() { return IsNull("BatchNr"); }
        }

        public partial class EventsDataTable : TypedTable<EventsRow>
        {
            /// <summary>
            /// Unlike Metal, this table has no primary key and no auto-increment, so identical rows
            /// can stand side by side.
            /// </summary>
            public EventsDataTable() : base("Events",
                "DateTime", typeof(DateTime), "UnitNr", typeof(int), "EventCode", typeof(int), "EventText", typeof(string))
            { }

            public EventsRow NewEventsRow() { return (EventsRow)NewRow(); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new EventsRow(builder); }
        }

        public partial class EventsRow : TypedRow
        {
            internal EventsRow(DataRowBuilder rb) : base(rb) { }

            public DateTime DateTime { get { return Get<DateTime>("DateTime"); } set { this["DateTime"] = value; } }
            public int UnitNr { get { return Get<int>("UnitNr"); } set { this["UnitNr"] = value; } }
            public int EventCode { get { return Get<int>("EventCode"); } set { this["EventCode"] = value; } }
            public string EventText { get { return Get<string>("EventText"); } set { this["EventText"] = value; } }
        }

        /// <summary>Old-format parameter sheet rows (OldParameterSheetData.FillDataTable).</summary>
        public partial class ParameterDataTable : TypedTable<ParameterRow>
        {
            /// <summary>
            /// This table has no primary key, so rows may repeat SetID and ParaIndex. ParaValue is
            /// an int here, with text kept in ValueString.
            /// </summary>
            public ParameterDataTable() : base("Parameter",
                "SetID", typeof(int), "ParaIndex", typeof(int), "ParaValue", typeof(int),
                "NameString", typeof(string), "ValueString", typeof(string), "CounterID", typeof(int))
            { }

            public ParameterRow NewParameterRow() { return (ParameterRow)NewRow(); }
            /// <summary>
            /// Rows.Add attaches a row made by NewParameterRow. A row that already belongs to a
            /// table is refused with an exception.
            /// </summary>
            public void AddParameterRow(ParameterRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ParameterRow(builder); }
        }

        public partial class ParameterRow : TypedRow
        {
            internal ParameterRow(DataRowBuilder rb) : base(rb) { }

            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }
            public int ParaIndex { get { return Get<int>("ParaIndex"); } set { this["ParaIndex"] = value; } }
            public int ParaValue { get { return Get<int>("ParaValue"); } set { this["ParaValue"] = value; } }
            public string NameString { get { return Get<string>("NameString"); } set { this["NameString"] = value; } }
            public string ValueString { get { return Get<string>("ValueString"); } set { this["ValueString"] = value; } }
            public int CounterID { get { return Get<int>("CounterID"); } set { this["CounterID"] = value; } }
        }

        /// <summary>New-format parameter sheet rows (ParameterSheetData.FillDataTable), one per ParameterData.</summary>
        public partial class ParamSheetDataTable : TypedTable<ParamSheetRow>
        {
            /// <summary>
            /// Its ParaValue column holds a string, where the old Parameter table keeps an int.
            /// </summary>
            public ParamSheetDataTable() : base("ParamSheet",
                "ID", typeof(int), "DateTime", typeof(DateTime), "MenuNr", typeof(int), "MenuName", typeof(string),
                "MenuPath", typeof(string), "ParaNr", typeof(int), "ParaName", typeof(string), "ParaValue", typeof(string),
                "UnitNr", typeof(int), "OrderID", typeof(int), "SetID", typeof(int))
            { }

            public ParamSheetRow NewParamSheetRow() { return (ParamSheetRow)NewRow(); }
            public void AddParamSheetRow(ParamSheetRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ParamSheetRow(builder); }
        }

        public partial class ParamSheetRow : TypedRow
        {
            internal ParamSheetRow(DataRowBuilder rb) : base(rb) { }

            public int ID { get { return Get<int>("ID"); } set { this["ID"] = value; } }
            public DateTime DateTime { get { return Get<DateTime>("DateTime"); } set { this["DateTime"] = value; } }
            public int MenuNr { get { return Get<int>("MenuNr"); } set { this["MenuNr"] = value; } }
            public string MenuName { get { return Get<string>("MenuName"); } set { this["MenuName"] = value; } }
            public string MenuPath { get { return Get<string>("MenuPath"); } set { this["MenuPath"] = value; } }
            public int ParaNr { get { return Get<int>("ParaNr"); } set { this["ParaNr"] = value; } }
            public string ParaName { get { return Get<string>("ParaName"); } set { this["ParaName"] = value; } }
            public string ParaValue { get { return Get<string>("ParaValue"); } set { this["ParaValue"] = value; } }
            public int UnitNr { get { return Get<int>("UnitNr"); } set { this["UnitNr"] = value; } }
            public int OrderID { get { return Get<int>("OrderID"); } set { this["OrderID"] = value; } }
            public int SetID { get { return Get<int>("SetID"); } set { this["SetID"] = value; } }

            /// <summary>
            /// ParaNr is the only column of this row with a null test.
            /// </summary>
            public bool IsParaNrNull() { return IsNull("ParaNr"); }
        }

        /// <summary>Contamination positions drawn on the wide X-ray board (Form1.XrayContamination.cs).</summary>
        public partial class XrayWidePositionsDataTable : TypedTable<XrayWidePositionsRow>
        {
            /// <summary>
            /// Six columns: an X and Y pair in each of two units, plus the image path and the image
            /// name. Unlike the other tables, no typed NewRow or Add method is declared.
            /// </summary>
            public XrayWidePositionsDataTable() : base("XrayWidePositions",
                "PositionXmm", typeof(int), "PositionYmm", typeof(int), "PositionXImg", typeof(int), "PositionYImg", typeof(int),
                "ImagePath", typeof(string), "ImageName", typeof(string))
            { }

            /// <summary>
            /// Every row this table creates, including rows a DataAdapter fills, is built as an
            /// XrayWidePositionsRow.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new XrayWidePositionsRow(builder); }
        }

        public partial class XrayWidePositionsRow : TypedRow
        {
            internal XrayWidePositionsRow(DataRowBuilder rb) : base(rb) { }
        }
    }
}

namespace SharkNet2cs.SharkNetIIDataSetTableAdapters
{
    /// <summary>
    /// Fills SharkNetIIDataSet.Metal from the SHARKNET2 database (connection string setting
    /// SHARKNET2ConnectionString). Each query keeps the rows whose Amplitude is at least
    /// minAmplitude, with both range ends included, ordered by ID.
    /// </summary>
    [DesignerCategory("code")]
    public partial class MetalTableAdapter : Component
    {
        /// <summary>
        /// Every query starts from this SELECT and its Amplitude floor. The FillBy methods add
        /// conditions with AND, and Fill appends ORDER BY ID.
        /// </summary>
        private const string SelectMetal =
            "SELECT ID, DateTime, UnitNr, Amplitude, Phase, MetalPos, MetalCounter, SetID, ProductCounter, BoardID, BatchNr FROM dbo.Metal WHERE Amplitude >= @MinAmplitude";

        /// <summary>
        /// With the default of true, each fill replaces the table's rows. Set to false, a fill adds
        /// to them, and Metal's primary key merges any row whose ID is already present.
        /// </summary>
        public bool ClearBeforeFill { get; set; } = true;

        /// <summary>
        /// Read from the settings when the adapter is created. A later change to the setting
        /// reaches an existing adapter only if this property is set again.
        /// </summary>
        public string ConnectionString { get; set; } = Properties.Settings.Default.SHARKNET2ConnectionString;

        public int FillByMetalID(SharkNetIIDataSet.MetalDataTable dataTable, int startID, int endID, int minAmplitude)
        {
            // Example: startID 100, endID 105 and minAmplitude 20 keep the rows with IDs 100 to
            // 105 whose Amplitude is at least 20, both ends included.
            return Fill(dataTable, " AND ID >= @StartID AND ID <= @EndID", "@StartID", startID, "@EndID", endID, "@MinAmplitude", minAmplitude);
        }

        public int FillByUnitNrAndMetalId(SharkNetIIDataSet.MetalDataTable dataTable, int unitNr, int startID, int endID, int minAmplitude)
        {
            // The same ID range, narrowed to one unit. unitNr is compared as given, so 0 matches
            // only rows whose UnitNr is 0, unlike FillByBoardID.
            return Fill(dataTable, " AND UnitNr = @UnitNr AND ID >= @StartID AND ID <= @EndID", "@UnitNr", unitNr, "@StartID", startID, "@EndID", endID, "@MinAmplitude", minAmplitude);
        }

        public int FillByTime(SharkNetIIDataSet.MetalDataTable dataTable, DateTime startTime, DateTime endTime, int minAmplitude)
        {
            // Both times are included, so a row stamped exactly at endTime is kept. AddWithValue
            // sends both values as the SQL DateTime type.
            return Fill(dataTable, " AND DateTime >= @StartTime AND DateTime <= @EndTime", "@StartTime", startTime, "@EndTime", endTime, "@MinAmplitude", minAmplitude);
        }

        public int FillByUnitNrAndTime(SharkNetIIDataSet.MetalDataTable dataTable, int unitNr, DateTime startTime, DateTime endTime, int minAmplitude)
        {
            // The time range of FillByTime, narrowed to one unit.
            return Fill(dataTable, " AND UnitNr = @UnitNr AND DateTime >= @StartTime AND DateTime <= @EndTime", "@UnitNr", unitNr, "@StartTime", startTime, "@EndTime", endTime, "@MinAmplitude", minAmplitude);
        }

        /// <summary>The metal events of one board (combi labels); unitNr 0 takes every unit.</summary>
        public int FillByBoardID(SharkNetIIDataSet.MetalDataTable dataTable, int unitNr, int boardID, int minAmplitude)
        {
            // Example: unitNr 0 and boardID 7 make @UnitNr = 0 true, so rows on board 7 from every
            // unit are kept. unitNr 3 keeps only unit 3's rows on that board.
            return Fill(dataTable, " AND BoardID = @BoardID AND (@UnitNr = 0 OR UnitNr = @UnitNr)", "@BoardID", boardID, "@UnitNr", unitNr, "@MinAmplitude", minAmplitude);
        }

        private int Fill(SharkNetIIDataSet.MetalDataTable dataTable, string where, params object[] nameValuePairs)
        {
            // The connection is not opened here. SqlDataAdapter.Fill opens a closed connection for
            // the query and closes it again afterwards.
            SqlConnection connection = new SqlConnection(ConnectionString);
            // Only fixed SQL text is joined into the command. Every value goes in as a parameter,
            // named in the where text and added below.
            SqlCommand command = new SqlCommand(SelectMetal + where + " ORDER BY ID", connection);
            // nameValuePairs alternates a parameter name and its value, so its length must be
            // even. An odd length makes nameValuePairs[i + 1] throw IndexOutOfRangeException, and
            // a name that is not a string fails the cast.
            for (int i = 0; i < nameValuePairs.Length; i += 2)
            {
                command.Parameters.AddWithValue((string)nameValuePairs[i], nameValuePairs[i + 1]);
            }
            // Clearing comes before the query runs, so if the query throws, the table is left
            // empty.
            if (ClearBeforeFill)
            {
                dataTable.Clear();
            }
            // Returns the number of rows the DataAdapter added to or refreshed in the table.
            return new SqlDataAdapter { SelectCommand = command }.Fill(dataTable);
        }
    }

    // The adapters below are only declared by Form1's designer; the program fills nothing through them.
    [DesignerCategory("code")] public partial class UnitsTableAdapter : Component { }
    [DesignerCategory("code")] public partial class EventsTableAdapter : Component { }
    [DesignerCategory("code")] public partial class ParameterTableAdapter : Component { }
    [DesignerCategory("code")] public partial class ParaUpdateTableAdapter : Component { }
    [DesignerCategory("code")] public partial class ProductCountTableAdapter : Component { }
    [DesignerCategory("code")] public partial class ParamSheetTableAdapter : Component { }
    [DesignerCategory("code")] public partial class MetalEventTableAdapter : Component { }
    [DesignerCategory("code")] public partial class ProductNameTableAdapter : Component { }
    [DesignerCategory("code")] public partial class MetalStatisticsTableAdapter : Component { }
    [DesignerCategory("code")] public partial class EventsPVSStatisticsTableAdapter : Component { }
    [DesignerCategory("code")] public partial class EventStandbyStatisticsTableAdapter : Component { }
    [DesignerCategory("code")] public partial class MetalProductStatisticsTableAdapter : Component { }
    [DesignerCategory("code")] public partial class ProductInfoTableAdapter : Component { }
    [DesignerCategory("code")] public partial class UnitStateTableAdapter : Component { }
    [DesignerCategory("code")] public partial class UnitOpStateTableAdapter : Component { }
    [DesignerCategory("code")] public partial class TableAdapterManager : Component { }
}
