/*
 * Gives the new parameter-sheet layout its report resource, its data source name, a fresh
 * ParamSheet table and its report parameters, while the base class loads the viewer and saves the
 * files. Besides the unit details the base keeps, it holds six device strings that go to Form1's
 * GetParamSheetReportParameter.
 */
using System.Collections.Generic;
using System.Data;
using Microsoft.Reporting.WinForms;

namespace SharkNet2cs
{
    /// <summary>A parameter sheet in the new layout (ParSheetReport-en.rdlc, data source ParamSheetDataSet1).</summary>
    public class ReportViewerParameterNew : ReportViewerParameter
    {
        public ReportViewerParameterNew(Form1 form) : base(form)
        {
            // All six start empty, so a caller that sets none of them still passes empty strings
            // to Form1, not null.
            IDString = IPAddress = MACAddress = DeviceNr = ProjectNr = ModulNr = string.Empty;
        }

        public string IDString { get; set; }
        public string IPAddress { get; set; }
        public string MACAddress { get; set; }
        public string DeviceNr { get; set; }
        public string ProjectNr { get; set; }
        public string ModulNr { get; set; }

        protected override string ReportResource { get { return "SharkNet2cs.ParSheetReport-en.rdlc"; } }
        protected override string DataSourceName { get { return "ParamSheetDataSet1"; } }
        protected override DataTable NewTable() { return new SharkNetIIDataSet.ParamSheetDataTable(); }

        protected override List<ReportParameter> Parameters()
        {
            // The ?? guards cover a property set back to null after construction. The final
            // argument is true, where the old layout passes false.
            return form.GetParamSheetReportParameter(UnitName, UnitNr, StartTime, StopTime, VersionSW, IDString ?? string.Empty,
                ProjectNr ?? string.Empty, ModulNr ?? string.Empty, DeviceNr ?? string.Empty, IPAddress ?? string.Empty, MACAddress ?? string.Empty, true);
        }
    }
}
