using System;
using SharkUnits;

namespace SharkNet2cs
{
    /// <summary>
    /// Metal labels of the combi system per board ID. The label report file, the roll length and the printing are
    /// the combi-label job's (issue 7); until then these calls only log what was asked.
    /// </summary>
    public class LabelPrint
    {
        public static void CreateLabelReportFileByBoardID(int boardID, Coordinator coordinator)
        {
            Form1.LogMessageToFile("LabelPrint.CreateLabelReportFileByBoardID(" + boardID + ")");
        }

        public static void InsertRollLength(int boardID, Coordinator coordinator)
        {
            Form1.LogMessageToFile("LabelPrint.InsertRollLength(" + boardID + ")");
        }

        public void PrintMetalLabelByBoardID(int unitNr, int boardID, object printLock)
        {
            lock (printLock)
            {
                Form1.LogMessageToFile("LabelPrint.PrintMetalLabelByBoardID(" + unitNr + ", " + boardID + ")");
            }
        }
    }
}
