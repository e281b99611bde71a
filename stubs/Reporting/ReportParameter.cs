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
        public ReportParameter() { Values = new StringCollection(); }
        public ReportParameter(string name) : this() { Name = name; }
        public ReportParameter(string name, string value) : this(name) { Values.Add(value); }
        public ReportParameter(string name, string[] values) : this(name) { Values.AddRange(values); }

        public string Name { get; set; }
        public StringCollection Values { get; private set; }
    }

    public class ReportDataSource
    {
        public ReportDataSource() { }
        public ReportDataSource(string name) { Name = name; }
        public ReportDataSource(string name, object dataSourceValue) { Name = name; Value = dataSourceValue; }

        public string Name { get; set; }
        public object Value { get; set; }
    }

    public sealed class ReportDataSourceCollection : Collection<ReportDataSource>
    {
        public ReportDataSource this[string name]
        {
            get { foreach (ReportDataSource ds in this) if (ds.Name == name) return ds; return null; }
        }
    }

    public enum Severity { Error, Warning }

    public sealed class Warning
    {
        public Warning(string code, string message, Severity severity) { Code = code; Message = message; Severity = severity; }
        public string Code { get; private set; }
        public string Message { get; private set; }
        public Severity Severity { get; private set; }
    }

    public sealed class RenderingCompleteEventArgs : EventArgs
    {
        public RenderingCompleteEventArgs(Warning[] warnings, string[] streamIds, Exception exception)
        {
            Warnings = warnings; StreamIds = streamIds; Exception = exception;
        }
        public Warning[] Warnings { get; private set; }
        public string[] StreamIds { get; private set; }
        public Exception Exception { get; private set; }
    }

    public delegate void RenderingCompleteEventHandler(object sender, RenderingCompleteEventArgs e);

    public sealed class ReportViewerStatus
    {
        internal ReportViewerStatus(bool canPrint) { CanPrint = canPrint; }
        public bool CanPrint { get; private set; }
    }
}
