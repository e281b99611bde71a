using System;
using System.Collections.Generic;
using System.Data;
using Microsoft.Reporting.WinForms;

namespace SharkNet2cs
{
    /// <summary>
    /// Puts one unit's parameter sheet into a report viewer: the caller fills GetDataTable() and sets the unit's
    /// details, CreateReport loads the report definition with that table and the parameters Form1 builds, and
    /// SavePDF/SaveWord hand on to Form1's ReportSavePDF/ReportSaveWORD.
    /// </summary>
    public abstract class ReportViewerParameter
    {
        protected readonly Form1 form;
        private DataTable table;

        protected ReportViewerParameter(Form1 form)
        {
            this.form = form;
        }

        public string VersionSW { get; set; }
        public int UnitNr { get; set; }
        public string UnitName { get; set; }
        public DateTime StartTime { get; set; }
        public DateTime StopTime { get; set; }
        public ReportViewer ReportViewer { get; set; }
        /// <summary>The report's culture (the CultureInfo parameter); empty keeps Form1's.</summary>
        public string Culture { get; set; }

        protected abstract string ReportResource { get; }
        protected abstract string DataSourceName { get; }
        protected abstract DataTable NewTable();
        protected abstract List<ReportParameter> Parameters();

        /// <summary>The table the report shows; the same object on every call.</summary>
        public DataTable GetDataTable()
        {
            if (table == null)
                table = NewTable();
            return table;
        }

        public void CreateReport(bool refresh)
        {
            List<ReportParameter> parameters = Parameters();
            if (!string.IsNullOrEmpty(Culture))
            {
                ReportParameter culture = parameters.Find(p => p.Name == "CultureInfo");
                if (culture != null && culture.Values.Count > 0)
                    culture.Values[0] = Culture;
            }
            ReportViewer.Reset();
            ReportViewer.LocalReport.ReportEmbeddedResource = ReportResource;
            ReportViewer.LocalReport.DataSources.Add(new ReportDataSource(DataSourceName, GetDataTable()));
            ReportViewer.LocalReport.SetParameters(parameters);
            if (refresh)
                ReportViewer.RefreshReport();
        }

        public void SavePDF(string path)
        {
            form.ReportSavePDF(ReportViewer, path);
        }

        public void SaveWord(string path)
        {
            form.ReportSaveWORD(ReportViewer, path);
        }
    }
}
