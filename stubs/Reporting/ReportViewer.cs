// Stand-in for Microsoft.Reporting.WinForms.ReportViewer (not served here): a plain control that lists the local
// report's parameters and shows the rows of its first data source in a grid; RefreshReport raises RenderingBegin and
// RenderingComplete, the tool bar's buttons raise ReportRefresh and open the print dialog.
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    public class ReportViewer : UserControl
    {
        private readonly Label parameterLabel = new Label { Dock = DockStyle.Top, AutoSize = true };
        private readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, RowHeadersVisible = false };
        private List<string> printLines;
        private int printLine;

        public ReportViewer()
        {
            LocalReport = new LocalReport();
            CurrentStatus = new ReportViewerStatus(false);
            ToolStrip bar = new ToolStrip { Dock = DockStyle.Top };
            bar.Items.Add("Refresh", null, (s, e) =>
            {
                CancelEventArgs args = new CancelEventArgs();
                if (ReportRefresh != null) ReportRefresh(this, args);
                if (!args.Cancel) RefreshReport();
            });
            bar.Items.Add("Print", null, (s, e) => PrintDialog());
            Controls.Add(grid);
            Controls.Add(parameterLabel);
            Controls.Add(bar);
        }

        public LocalReport LocalReport { get; private set; }
        public ReportViewerStatus CurrentStatus { get; private set; }

        public event CancelEventHandler RenderingBegin;
        public event RenderingCompleteEventHandler RenderingComplete;
        public event CancelEventHandler ReportRefresh;
        public event EventHandler StatusChanged;

        /// <summary>
        /// The library's RefreshReport renders in the background and reports errors in the
        /// RenderingComplete arguments; this stub fills the label and grid before returning and
        /// swallows any exception, leaving only CanPrint false.
        /// </summary>
        public void RefreshReport()
        {
            CancelEventArgs begin = new CancelEventArgs();
            if (RenderingBegin != null) RenderingBegin(this, begin);
            if (begin.Cancel) return;
            Exception error = null;
            try
            {
                parameterLabel.Text = string.Join(Environment.NewLine, LocalReport.Parameters
                    .Where(p => p.Values.Count > 0 && !string.IsNullOrEmpty(p.Values[0])).Select(p => p.Name + ": " + p.Values[0]));
                // A copy, so that later changes of the data do not reach the grid from other threads.
                grid.DataSource = LocalReport.DataSources.Count > 0 ? LocalReport.ToTable(LocalReport.DataSources[0].Value).Copy() : null;
            }
            catch (Exception ex)
            {
                error = ex;
            }
            SetStatus(error == null);
            if (RenderingComplete != null) RenderingComplete(this, new RenderingCompleteEventArgs());
        }

        public DialogResult PrintDialog()
        {
            if (PrinterSettings.InstalledPrinters.Count == 0)
            {
                MessageBox.Show(this, "No printer is installed.", "Print", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return DialogResult.Cancel;
            }
            using (PrintDocument doc = new PrintDocument())
            using (PrintDialog dlg = new PrintDialog { Document = doc, UseEXDialog = true })
            {
                DialogResult result = dlg.ShowDialog(this);
                if (result != DialogResult.OK) return result;
                // Where the library prints the rendered report pages, this stub prints the lines
                // from TextLines in the control's font, with tabs widened to three spaces and as
                // many lines per page as fit the margins.
                printLines = LocalReport.TextLines();
                printLine = 0;
                doc.PrintPage += (s, e) =>
                {
                    float y = e.MarginBounds.Top;
                    while (printLine < printLines.Count && y + Font.Height <= e.MarginBounds.Bottom)
                    {
                        e.Graphics.DrawString(printLines[printLine++].Replace("\t", "   "), Font, Brushes.Black, e.MarginBounds.Left, y);
                        y += Font.Height;
                    }
                    e.HasMorePages = printLine < printLines.Count;
                };
                doc.Print();
                return result;
            }
        }

        /// <summary>Forgets the report definition, its data sources and parameters.</summary>
        public void Reset()
        {
            LocalReport = new LocalReport();
            Clear();
        }

        /// <summary>Empties the shown report.</summary>
        public void Clear()
        {
            grid.DataSource = null;
            parameterLabel.Text = "";
            SetStatus(false);
        }

        private void SetStatus(bool canPrint)
        {
            CurrentStatus = new ReportViewerStatus(canPrint);
            if (StatusChanged != null) StatusChanged(this, EventArgs.Empty);
        }
    }
}
