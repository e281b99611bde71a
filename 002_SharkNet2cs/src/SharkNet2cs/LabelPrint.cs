using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using Microsoft.Reporting.WinForms;
using SharkNet2cs.SharkNetIIDataSetTableAdapters;
using SharkUnits;

namespace SharkNet2cs
{
    /// <summary>
    /// Metal labels of the combi system per board ID: when the board ID rises (Form1's timer1) the finished board's
    /// metal events go into its label report file Labels\Board_nnnnnn.pdf and are printed one label each
    /// (MetalLabel-en.rdlc through DirectReportPrinter.doLabelPrint), and its roll times go into Labels\RollLength.csv.
    /// </summary>
    public class LabelPrint
    {
        /// <summary>Label size in centimetres.</summary>
        public const double LABEL_WIDTH_CM = 10.0;
        public const double LABEL_HEIGHT_CM = 5.0;
        public const string ROLL_LENGTH_HEADER = "BoardID;Start;End;Minutes";

        public static string LabelDirectory
        {
            get { return Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Labels"; }
        }

        public static string LabelReportFileName(int boardID)
        {
            return LabelDirectory + "\\Board_" + boardID.ToString("D6") + ".pdf";
        }

        /// <summary>Writes the label report file of the board and prints its labels (called with automatic label printing on).</summary>
        public static void CreateLabelReportFileByBoardID(int boardID, Coordinator coordinator)
        {
            try
            {
                lock (coordinator.globalLabelPrintLock)
                {
                    SharkNetIIDataSet.MetalDataTable metal = GetMetal(0, boardID);
                    Directory.CreateDirectory(LabelDirectory);
                    LocalReport report = new LocalReport();
                    FillLabelReport(report, metal, boardID, Properties.Settings.Default.BoardIDNextDateTime, coordinator.GetMaxBoardIDNextRollDateTime());
                    File.WriteAllBytes(LabelReportFileName(boardID), report.Render("PDF"));
                    PrintLabels(metal, boardID);
                }
            }
            catch (Exception ex)
            {
                Form1.LogMessageToFile("LabelPrint.CreateLabelReportFileByBoardID(" + boardID + "): " + ex.Message);
            }
        }

        /// <summary>
        /// Records the finished board's roll: it ran from the previous board change (kept in the settings, also for
        /// the next start) to the latest one any unit reported, and its length in minutes.
        /// </summary>
        public static void InsertRollLength(int boardID, Coordinator coordinator)
        {
            try
            {
                DateTime start = Properties.Settings.Default.BoardIDNextDateTime;
                DateTime end = coordinator.GetMaxBoardIDNextRollDateTime();
                Properties.Settings.Default.BoardIDLastDateTime = start;
                Properties.Settings.Default.BoardIDNextDateTime = end;
                Properties.Settings.Default.Save();
                Directory.CreateDirectory(LabelDirectory);
                string file = LabelDirectory + "\\RollLength.csv";
                bool header = !File.Exists(file);
                using (StreamWriter sw = new StreamWriter(file, true))
                {
                    if (header) sw.WriteLine(ROLL_LENGTH_HEADER);
                    sw.WriteLine(RollLengthLine(boardID, start, end));
                }
            }
            catch (Exception ex)
            {
                Form1.LogMessageToFile("LabelPrint.InsertRollLength(" + boardID + "): " + ex.Message);
            }
        }

        /// <summary>A start on or before 2001-01-01 (the setting's default) is unknown, as before the first board change: the length stays empty.</summary>
        public static string RollLengthLine(int boardID, DateTime start, DateTime end)
        {
            string minutes = start > new DateTime(2001, 1, 1) && end >= start ? ((end - start).TotalMinutes).ToString("F1", CultureInfo.InvariantCulture) : "";
            return boardID + ";" + start.ToString("yyyy-MM-dd HH:mm:ss") + ";" + end.ToString("yyyy-MM-dd HH:mm:ss") + ";" + minutes;
        }

        /// <summary>"Reprint metal labels": the labels of the chosen board, of the selected unit only (0: all units).</summary>
        public void PrintMetalLabelByBoardID(int unitNr, int boardID, object printLock)
        {
            lock (printLock)
            {
                try
                {
                    PrintLabels(GetMetal(unitNr < 0 ? 0 : unitNr, boardID), boardID);
                }
                catch (Exception ex)
                {
                    Form1.LogMessageToFile("LabelPrint.PrintMetalLabelByBoardID(" + unitNr + ", " + boardID + "): " + ex.Message);
                }
            }
        }

        private static SharkNetIIDataSet.MetalDataTable GetMetal(int unitNr, int boardID)
        {
            SharkNetIIDataSet.MetalDataTable metal = new SharkNetIIDataSet().Metal;
            new MetalTableAdapter().FillByBoardID(metal, unitNr, boardID, 1);
            return metal;
        }

        private static void FillLabelReport(LocalReport report, System.Data.DataTable rows, int boardID, DateTime start, DateTime end)
        {
            report.ReportEmbeddedResource = "SharkNet2cs.MetalLabel-en.rdlc";
            report.DisplayName = "Board_" + boardID.ToString("D6");
            report.DataSources.Add(new ReportDataSource("Metal", rows));
            report.SetParameters(new List<ReportParameter> {
                new ReportParameter("BoardID", boardID.ToString()),
                new ReportParameter("Start", start.ToString()),
                new ReportParameter("End", end.ToString()) });
        }

        /// <summary>One label a metal event on the configured printer; returns the labels printed.</summary>
        public static int PrintLabels(SharkNetIIDataSet.MetalDataTable metal, int boardID)
        {
            int printed = 0;
            foreach (SharkNetIIDataSet.MetalRow row in metal)
            {
                SharkNetIIDataSet.MetalDataTable one = new SharkNetIIDataSet().Metal;
                one.ImportRow(row);
                using (ReportViewer viewer = new ReportViewer())
                using (DirectReportPrinter printer = new DirectReportPrinter())
                {
                    viewer.Name = "MetalLabel_" + row.ID;
                    FillLabelReport(viewer.LocalReport, one, boardID, row.DateTime, row.DateTime);
                    if (printer.doLabelPrint(viewer, Properties.Settings.Default.PrinterName, LABEL_WIDTH_CM, LABEL_HEIGHT_CM))
                        printed++;
                    else
                        Form1.LogMessageToFile("LabelPrint: metal label " + row.ID + " of board " + boardID + " not printed");
                }
            }
            return printed;
        }
    }
}
