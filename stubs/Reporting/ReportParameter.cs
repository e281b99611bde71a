// Stand-in for Microsoft.Reporting.WinForms (not served here): report parameters, data sources, warnings and the
// rendering event arguments, with the members the program uses.
using System;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;

namespace Microsoft.Reporting.WinForms
{
    public class ReportParameter
    {
        public ReportParameter(string name, string value) { Name = name; Values = new StringCollection { value }; }

        public string Name { get; set; }
        public StringCollection Values { get; private set; }
    }

    public class ReportDataSource
    {
        public ReportDataSource() { }
        public ReportDataSource(string name, object dataSourceValue) { Name = name; Value = dataSourceValue; }

        public string Name { get; set; }
        public object Value { get; set; }
    }

    public sealed class ReportDataSourceCollection : Collection<ReportDataSource>
    {
    }

    public sealed class Warning
    {
    }

    /// <summary>
    /// Unlike the library's RenderingCompleteEventArgs, this stub carries no Exception or Warnings,
    /// so handlers learn of a failed render only through CurrentStatus.CanPrint.
    /// </summary>
    public sealed class RenderingCompleteEventArgs : EventArgs
    {
    }

    public delegate void RenderingCompleteEventHandler(object sender, RenderingCompleteEventArgs e);

    public sealed class ReportViewerStatus
    {
        internal ReportViewerStatus(bool canPrint) { CanPrint = canPrint; }
        public bool CanPrint { get; private set; }
    }
}
