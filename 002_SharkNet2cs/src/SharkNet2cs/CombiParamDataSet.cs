using System.ComponentModel;
using System.Data;

namespace SharkNet2cs
{
    /// <summary>
    /// Typed DataSet of the combi parameters that SharkUnits sends to every unit of a combi system
    /// (menu index and value per row), written by hand with the columns the program uses.
    /// </summary>
    [DesignerCategory("code")]
    public partial class CombiParamDataSet : DataSet
    {
        public CombiParamDataSet()
        {
            DataSetName = "CombiParamDataSet";
            Tables.Add(CombiParam = new CombiParamDataTable());
        }

        public CombiParamDataTable CombiParam { get; private set; }

        public partial class CombiParamDataTable : TypedTable<CombiParamRow>
        {
            public CombiParamDataTable() : base("CombiParam", "ParMenuIdx", typeof(int), "ParValue", typeof(int)) { }

            public CombiParamRow NewCombiParamRow() { return (CombiParamRow)NewRow(); }
            public void AddCombiParamRow(CombiParamRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new CombiParamRow(builder); }
        }

        public partial class CombiParamRow : TypedRow
        {
            internal CombiParamRow(DataRowBuilder rb) : base(rb) { }

            public int ParMenuIdx { get { return Get<int>("ParMenuIdx"); } set { this["ParMenuIdx"] = value; } }
            public int ParValue { get { return Get<int>("ParValue"); } set { this["ParValue"] = value; } }
        }
    }
}

namespace SharkNet2cs.CombiParamDataSetTableAdapters
{
    // Only declared by Form1's designer.
    [DesignerCategory("code")] public partial class CombiParamTableAdapter : System.ComponentModel.Component { }
}
