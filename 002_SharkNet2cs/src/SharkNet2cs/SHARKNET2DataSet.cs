using System.ComponentModel;
using System.Data;

namespace SharkNet2cs
{
    /// <summary>DataSet that Form1's designer declares; the program puts no table in it.</summary>
    [DesignerCategory("code")]
    public partial class SHARKNET2DataSet : DataSet
    {
        public SHARKNET2DataSet()
        {
            DataSetName = "SHARKNET2DataSet";
        }
    }
}
