using System;
using System.ComponentModel;
using System.Data;

namespace SharkNet2cs
{
    /// <summary>
    /// Typed DataSet of the checkweigher data, written by hand: ProductWeights (one row per weighed
    /// product; its column order is the field order of the WeightData CSV files), Batches and
    /// ProductNames, with only the columns the program uses.
    /// </summary>
    [DesignerCategory("code")]
    public partial class CWDataSet : DataSet
    {
        public CWDataSet()
        {
            DataSetName = "CWDataSet";
            Tables.Add(ProductWeights = new ProductWeightsDataTable());
            Tables.Add(Batches = new BatchesDataTable());
            Tables.Add(ProductNames = new ProductNamesDataTable());
        }

        public ProductWeightsDataTable ProductWeights { get; private set; }
        public BatchesDataTable Batches { get; private set; }
        public ProductNamesDataTable ProductNames { get; private set; }

        public partial class ProductWeightsDataTable : TypedTable<ProductWeightsRow>
        {
            // WeightFileHandler reads the date from field 2 and every other field as a number.
            public ProductWeightsDataTable() : base("ProductWeights",
                "CountID", typeof(int), "BatchIndex", typeof(int), "DateTime", typeof(DateTime), "NumberProduct", typeof(int),
                "WeightProduct", typeof(double), "GradeProduct", typeof(int), "WeightPass", typeof(double),
                "WeightTU2", typeof(double), "WeightTU1", typeof(double), "WeightTO1", typeof(double), "WeightTO2", typeof(double),
                "WeightAvg", typeof(double), "CountPass", typeof(int), "CountUnder", typeof(int), "CountOver", typeof(int),
                "CountMetal", typeof(int), "CountInvalid", typeof(int), "CountTotal", typeof(int), "WeightTare", typeof(double))
            { }

            public ProductWeightsRow NewProductWeightsRow() { return (ProductWeightsRow)NewRow(); }
            public void AddProductWeightsRow(ProductWeightsRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ProductWeightsRow(builder); }
        }

        public partial class ProductWeightsRow : TypedRow
        {
            internal ProductWeightsRow(DataRowBuilder rb) : base(rb) { }

            public int CountID { get { return Get<int>("CountID"); } set { this["CountID"] = value; } }
            public int BatchIndex { get { return Get<int>("BatchIndex"); } set { this["BatchIndex"] = value; } }
            public DateTime DateTime { get { return Get<DateTime>("DateTime"); } set { this["DateTime"] = value; } }
            public int NumberProduct { get { return Get<int>("NumberProduct"); } set { this["NumberProduct"] = value; } }
            public double WeightProduct { get { return Get<double>("WeightProduct"); } set { this["WeightProduct"] = value; } }
            public int GradeProduct { get { return Get<int>("GradeProduct"); } set { this["GradeProduct"] = value; } }
            public double WeightPass { get { return Get<double>("WeightPass"); } set { this["WeightPass"] = value; } }
            public double WeightTU2 { get { return Get<double>("WeightTU2"); } set { this["WeightTU2"] = value; } }
            public double WeightTU1 { get { return Get<double>("WeightTU1"); } set { this["WeightTU1"] = value; } }
            public double WeightTO1 { get { return Get<double>("WeightTO1"); } set { this["WeightTO1"] = value; } }
            public double WeightTO2 { get { return Get<double>("WeightTO2"); } set { this["WeightTO2"] = value; } }
            public double WeightAvg { get { return Get<double>("WeightAvg"); } set { this["WeightAvg"] = value; } }
            public int CountPass { get { return Get<int>("CountPass"); } set { this["CountPass"] = value; } }
            public int CountUnder { get { return Get<int>("CountUnder"); } set { this["CountUnder"] = value; } }
            public int CountOver { get { return Get<int>("CountOver"); } set { this["CountOver"] = value; } }
            public int CountMetal { get { return Get<int>("CountMetal"); } set { this["CountMetal"] = value; } }
            public int CountInvalid { get { return Get<int>("CountInvalid"); } set { this["CountInvalid"] = value; } }
            public int CountTotal { get { return Get<int>("CountTotal"); } set { this["CountTotal"] = value; } }
            public double WeightTare { get { return Get<double>("WeightTare"); } set { this["WeightTare"] = value; } }
        }

        public partial class BatchesDataTable : TypedTable<BatchesRow>
        {
            public BatchesDataTable() : base("Batches",
                "BatchIndex", typeof(int), "BatchNumber", typeof(int), "DateTimeStart", typeof(DateTime), "DateTimeEnd", typeof(DateTime),
                "ProductNr", typeof(int), "BatchSize", typeof(int), "UnitNr", typeof(int), "ProductName", typeof(string))
            { }

            public BatchesRow NewBatchesRow() { return (BatchesRow)NewRow(); }
            public void AddBatchesRow(BatchesRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new BatchesRow(builder); }
        }

        public partial class BatchesRow : TypedRow
        {
            internal BatchesRow(DataRowBuilder rb) : base(rb) { }
        }

        public partial class ProductNamesDataTable : TypedTable<ProductNamesRow>
        {
            public ProductNamesDataTable() : base("ProductNames",
                "GroupID", typeof(int), "ProductCode", typeof(string), "ProductName", typeof(string))
            { }

            public ProductNamesRow NewProductNamesRow() { return (ProductNamesRow)NewRow(); }
            public void AddProductNamesRow(ProductNamesRow row) { Rows.Add(row); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new ProductNamesRow(builder); }
        }

        public partial class ProductNamesRow : TypedRow
        {
            internal ProductNamesRow(DataRowBuilder rb) : base(rb) { }
        }
    }
}

namespace SharkNet2cs.CWDataSetTableAdapters
{
    // Only declared by Form1's designer; the checkweigher data comes from the units and the CSV files.
    [DesignerCategory("code")] public partial class ProductWeightsTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class BatchesTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class ProductGroupsTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class ProductNamesTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class ProductMapTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class ProductViewTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class ProductListViewTableAdapter : System.ComponentModel.Component { }
    [DesignerCategory("code")] public partial class TableAdapterManager : System.ComponentModel.Component { }
}
