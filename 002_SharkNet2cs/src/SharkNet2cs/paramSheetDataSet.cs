using System.ComponentModel;
using System.Data;

namespace SharkNet2cs
{
    /// <summary>DataSet that Form1's designer declares; nothing binds to it.</summary>
    [DesignerCategory("code")]
    public partial class paramSheetDataSet : DataSet
    {
    }
}

namespace SharkNet2cs.paramSheetDataSetTableAdapters
{
    // Only declared by Form1's designer.
    [DesignerCategory("code")] public partial class ParamSheetTableAdapter : System.ComponentModel.Component { }
}
