using System.ComponentModel;
using System.Data;

namespace SharkNet2cs
{
    /// <summary>
    /// DataSet that Form1's designer binds the parameter sheet to; its one table has the
    /// columns of SharkNetIIDataSet.ParamSheet.
    /// </summary>
    [DesignerCategory("code")]
    public partial class paramSheetDataSet : DataSet
    {
        public paramSheetDataSet()
        {
            DataSetName = "paramSheetDataSet";
            Tables.Add(ParamSheet = new SharkNetIIDataSet.ParamSheetDataTable());
        }

        public SharkNetIIDataSet.ParamSheetDataTable ParamSheet { get; private set; }
    }
}

namespace SharkNet2cs.paramSheetDataSetTableAdapters
{
    // Only declared by Form1's designer.
    [DesignerCategory("code")] public partial class ParamSheetTableAdapter : System.ComponentModel.Component { public bool ClearBeforeFill { get; set; } = true; }
}
