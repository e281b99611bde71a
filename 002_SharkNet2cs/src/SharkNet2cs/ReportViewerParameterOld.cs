/*
 * Gives the old parameter-sheet layout its report resource, its data source name and a fresh
 * Parameter table, while the base class loads the viewer and saves the files.
 */
using System.Collections.Generic;
using System.Data;
using Microsoft.Reporting.WinForms;

namespace SharkNet2cs
{
    /// <summary>A parameter sheet in the old layout (ParameterReport-en.rdlc, data source SharkNetIIDataSet_Parameter).</summary>
    public class ReportViewerParameterOld : ReportViewerParameter
    {
        public ReportViewerParameterOld(Form1 form) : base(form)
        {
        }

        protected override string ReportResource { get { return "SharkNet2cs.ParameterReport-en.rdlc"; } }
        protected override string DataSourceName { get { return "SharkNetIIDataSet_Parameter"; } }
        protected override DataTable NewTable() { return new SharkNetIIDataSet.ParameterDataTable(); }

        protected override List<ReportParameter> Parameters()
        {
            // This layout holds no device details, so all six strings Form1 takes are empty. The
            // last argument is false, where the new layout passes true.
            return form.GetParamSheetReportParameter(UnitName, UnitNr, StartTime, StopTime, VersionSW, string.Empty,
                string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, false);
        }
    }
}
