using System;
using System.Collections.Generic;

namespace SharkNet2cs
{
    /// <summary>
    /// The parameter sheet (0x0700-0x0702) of a unit: the active set plus a staging buffer, as
    /// OldParameterSheetData. TransferBuf swaps the buffer in under objLock and numbers the set;
    /// FillDataTable reads under the same lock.
    /// </summary>
    public class ParameterSheetData
    {
        private List<ParameterData> ParamList = new List<ParameterData>();
        private List<ParameterData> bufferParamList = new List<ParameterData>();
        private object objLock = new object();

        /// <summary>Set by TransferBuf; the reader clears it.</summary>
        public bool NewData { get; set; }

        /// <summary>Number of sets taken over so far; stamped on the elements of the active set.</summary>
        public int SetID { get; private set; }

        public int Count { get { return ParamList.Count; } }
        public ParameterData this[int index]
        {
            get { return ParamList[index]; }
        }

        public void ClearBuf()
        {
            bufferParamList.Clear();
        }

        public void AddBuf(DateTime datetime, int MenuNr, string MenuName, string MenuPath, int ParaNr, string ParaName, string ParaValue, int UnitNr, int OrderID)
        {
            bufferParamList.Add(new ParameterData(datetime, MenuNr, MenuName, MenuPath, ParaNr, ParaName, ParaValue, UnitNr, OrderID));
        }

        /// <summary>An empty buffer leaves the current set and NewData untouched.</summary>
        public void TransferBuf()
        {
            lock (objLock)
            {
                if (bufferParamList.Count > 0)
                {
                    SetID++;
                    for (int i = 0; i < bufferParamList.Count; i++)
                    {
                        bufferParamList[i].ID = i + 1;
                        bufferParamList[i].SetID = SetID;
                    }
                    ParamList = bufferParamList;
                    bufferParamList = new List<ParameterData>();
                    NewData = true;
                }
            }
        }

        /// <summary>Rebuilds the table from scratch, one row per element, columns named as ParameterData's properties.</summary>
        public void FillDataTable(ref SharkNetIIDataSet.ParamSheetDataTable paramSheetDataTable)
        {
            lock (objLock)
            {
                paramSheetDataTable.Clear();
                foreach (ParameterData p in ParamList)
                {
                    SharkNetIIDataSet.ParamSheetRow row = paramSheetDataTable.NewParamSheetRow();
                    row.ID = p.ID;
                    row.DateTime = p.DateTime;
                    row.MenuNr = p.MenuNr;
                    row.MenuName = p.MenuName;
                    row.MenuPath = p.MenuPath;
                    row.ParaNr = p.ParaNr;
                    row.ParaName = p.ParaName;
                    row.ParaValue = p.ParaValue;
                    row.UnitNr = p.UnitNr;
                    row.OrderID = p.OrderID;
                    row.SetID = p.SetID;
                    paramSheetDataTable.AddParamSheetRow(row);
                }
            }
        }
    }
}
