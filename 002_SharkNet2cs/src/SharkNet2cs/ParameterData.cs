/*
 * Holds one parameter entry with its timestamp, menu number, name and path, parameter number, name
 * and string value, unit number, order id, and database-style ID and SetID.
 */
using System;

namespace SharkNet2cs
{
    public class ParameterData
    {
        public int ID {get;set;}
        public DateTime DateTime { get; set; }
        public int MenuNr { get; set; }
        public string MenuName { get; set; }
        public string MenuPath { get; set; }
        public int ParaNr { get; set; }
        public string ParaName { get; set; }
        public string ParaValue { get; set; }
        public int UnitNr { get; set; }
        public int OrderID { get; set; }
        public int SetID {get;set;}

        /// <summary>
        /// ID and SetID are not parameters and always start at 0, so callers set them after
        /// construction; the value is kept as a string rather than a number.
        /// </summary>
        public ParameterData(DateTime datetime, int MenuNr, string MenuName, string MenuPath, int ParaNr, string ParaName, string ParaValue, int UnitNr, int OrderID)
        {
            this.ID = 0;
            this.DateTime = datetime;
            this.MenuNr = MenuNr;
            this.MenuName = MenuName;
            this.MenuPath = MenuPath;
            this.ParaNr = ParaNr;
            this.ParaName = ParaName;
            this.ParaValue = ParaValue;
            this.UnitNr = UnitNr;
            this.OrderID = OrderID;
            this.SetID = 0;
        }
    }
}
