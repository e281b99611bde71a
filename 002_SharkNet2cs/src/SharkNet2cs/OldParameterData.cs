/*
 * Holds one legacy parameter record: an index with an integer value, a name and a value string, a
 * counter id and two timestamps. OldParameterSheetData builds these records from its buffer, text
 * files or binary files and copies them into dataset rows.
 */
using System;
using System.Windows.Forms;

namespace SharkNet2cs
{
    public class OldParameterData
    {
        public int SetID { get; set;}
        public int ParaIndex { get; set; }
        public int ParaValue { get; set; }
        public string NameString { get; set; }
        public string ValueString { get; set; }
        public int CounterID { get; set; }
        public DateTime TimeStamp { get; set; }
        public DateTime DateTime { get; set; }

        /// <summary>
        /// SetID is not a parameter and always starts at 0; callers can set it afterwards through
        /// the property.
        /// </summary>
        public OldParameterData(int ParaIndex, int ParaValue, string NameString, string ValueString, int CounterID, DateTime TimeStamp, DateTime DateTime)
        {
            this.SetID = 0;
            this.ParaIndex = ParaIndex;
            this.ParaValue = ParaValue;
            this.NameString = NameString;
            this.ValueString = ValueString;
            this.CounterID = CounterID;
            this.TimeStamp = TimeStamp;
            this.DateTime = DateTime;
        }
    }
}
