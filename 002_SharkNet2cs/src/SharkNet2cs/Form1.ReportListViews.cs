/*
 * Builds the parameter lists for the parameter-sheet, metal and event reports, fills ListViews and
 * a ZedGraph point list from the metal and event tables, loads and saves the device list as a CSV
 * file, and adds rows to those tables. Each report has a private overload that starts from
 * AddTranslationParameters and adds product or ID fields, and a public overload that calls it and
 * then adds unit name, unit number and start/stop times. SetListViewSettings returns the group
 * that InsertNewListViewItem needs, so it must run first.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Globalization;
using System.Management;
using System.Data.Common;
using System.Data.SqlClient;
using Microsoft.Reporting.WinForms;
using ZedGraph;

namespace SharkNet2cs
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Starts from the Parameter-type translation parameters and always sets VersionSW. The ID
        /// and network fields are added only when NewParamSheet is true. Each "txt" entry is a
        /// caption that is filled only when its value is present, so an empty value gets no label
        /// in the report.
        /// </summary>
        private System.Collections.Generic.List<Microsoft.Reporting.WinForms.ReportParameter> GetParamSheetReportParameter(string version_string, string IdString, string IDString2,
            string IDString3, string DeviceNr, string IPAddress, string MACAddress, bool NewParamSheet = true)
        {
            List<Microsoft.Reporting.WinForms.ReportParameter> parameter = AddTranslationParameters(ReportTyp.Parameter, NewParamSheet);
            SetReportParameter(ref parameter, "VersionSW", version_string);
            if (NewParamSheet == true)
            {
                // DeviceNr takes priority over IdString. For example, DeviceNr "A12" and IDString2
                // "P7" give IDString "A12", the caption txtDeviceNr and the second caption
                // txtProjectNr. With an empty DeviceNr, IdString is used with the txtIDString
                // caption, and txtIDString2 stays empty.
                SetReportParameter(ref parameter, "IDString", DeviceNr != string.Empty ? DeviceNr : IdString);
                SetReportParameter(ref parameter, "txtIDString", DeviceNr != string.Empty && IDString2 != string.Empty ? ParameterReport.txtDeviceNr : ParameterReport.txtIDString);
                SetReportParameter(ref parameter, "IDString2", IDString2);
                SetReportParameter(ref parameter, "txtIDString2", DeviceNr != string.Empty && IDString2 != string.Empty ? ParameterReport.txtProjectNr : string.Empty);
                SetReportParameter(ref parameter, "IDString3", IDString3);
                SetReportParameter(ref parameter, "txtIDString3", IDString3 != string.Empty ? ParameterReport.txtModuleNr : string.Empty);
                // When a module number is present, the fourth slot and its caption get a single
                // space rather than an empty string.
                SetReportParameter(ref parameter, "IDString4", IDString3 != string.Empty ? " " : string.Empty);
                SetReportParameter(ref parameter, "txtIDString4", IDString3 != string.Empty ? " " : string.Empty);
                SetReportParameter(ref parameter, "IPAddress", IPAddress);
                // The IP and MAC captions both need both addresses to be non-empty. If only one
                // address is given, its value is still passed, but both captions are empty.
                SetReportParameter(ref parameter, "txtIPAddress", IPAddress != string.Empty && MACAddress != string.Empty ? ParameterReport.txtIPAddress : string.Empty);
                SetReportParameter(ref parameter, "MACAddress", MACAddress);
                SetReportParameter(ref parameter, "txtMACAddress", IPAddress != string.Empty && MACAddress != string.Empty ? ParameterReport.txtMACAddress : string.Empty);
            }
            return parameter;
        }
        /// <summary>
        /// Builds on the private overload and then appends the unit fields. UnitNr and the times
        /// are converted with ToString, so the current culture decides the date and time format.
        /// </summary>
        public System.Collections.Generic.List<Microsoft.Reporting.WinForms.ReportParameter> GetParamSheetReportParameter(string UnitName, int UnitNr,
            System.DateTime startTime, System.DateTime stopTime, string version_string, string IdString, string IDString2, string IDString3,
            string DeviceNr, string IPAddress, string MACAddress, bool NewParamSheet = true)
        {
            List<Microsoft.Reporting.WinForms.ReportParameter> parameter = GetParamSheetReportParameter(version_string, IdString, IDString2, IDString3, DeviceNr, IPAddress, MACAddress, NewParamSheet);
            SetReportParameter(ref parameter, "UnitName", UnitName);
            SetReportParameter(ref parameter, "UnitNr", UnitNr.ToString());
            SetReportParameter(ref parameter, "StartTime", startTime.ToString());
            SetReportParameter(ref parameter, "StopTime", stopTime.ToString());
            return parameter;
        }
        /// <summary>
        /// Uses the Metal translation parameters with the flag set to false. ProductTitle is the
        /// caption for ProductNr and is empty when no product number is given.
        /// </summary>
        private System.Collections.Generic.List<Microsoft.Reporting.WinForms.ReportParameter> GetMetalReportParameter(string ProductNr)
        {
            List<Microsoft.Reporting.WinForms.ReportParameter> parameter = AddTranslationParameters(ReportTyp.Metal, false);
            SetReportParameter(ref parameter, "ProductNr", ProductNr);
            SetReportParameter(ref parameter, "ProductTitle", ProductNr != string.Empty ? MetalReport.ProductTitle : string.Empty);
            return parameter;
        }
        public System.Collections.Generic.List<Microsoft.Reporting.WinForms.ReportParameter> GetMetalReportParameter(string UnitName, int UnitNr, System.DateTime startTime,
            System.DateTime stopTime, string ProductNr)
        {
            List<Microsoft.Reporting.WinForms.ReportParameter> parameter = GetMetalReportParameter(ProductNr);
            // The caption is empty for any positive unit number and is set to MetalReport.UnitNr
            // otherwise. For example, UnitNr 3 gives an empty caption, and 0 gives the caption
            // text.
            SetReportParameter(ref parameter, "txtUnitNr", UnitNr > 0 ? string.Empty : MetalReport.UnitNr);
            SetReportParameter(ref parameter, "UnitName", UnitName);
            SetReportParameter(ref parameter, "UnitNr", UnitNr.ToString());
            SetReportParameter(ref parameter, "StartTime", startTime.ToString());
            SetReportParameter(ref parameter, "StopTime", stopTime.ToString());
            return parameter;
        }

        /// <summary>
        /// Follows the same pattern as the metal report, but uses the UnitEvents translation
        /// parameters and the EventReport product caption.
        /// </summary>
        private System.Collections.Generic.List<Microsoft.Reporting.WinForms.ReportParameter> GetEventReportParameter(string ProductNr)
        {
            List<Microsoft.Reporting.WinForms.ReportParameter> parameter = AddTranslationParameters(ReportTyp.UnitEvents, false);
            SetReportParameter(ref parameter, "ProductNr", ProductNr);
            SetReportParameter(ref parameter, "ProductTitle", ProductNr != string.Empty ? EventReport.ProductTitle : string.Empty);
            return parameter;
        }
        public System.Collections.Generic.List<Microsoft.Reporting.WinForms.ReportParameter> GetEventReportParameter(string UnitName, int UnitNr,
            System.DateTime startTime, System.DateTime stopTime, string ProductNr)
        {
            List<Microsoft.Reporting.WinForms.ReportParameter> parameter = GetEventReportParameter(ProductNr);
            SetReportParameter(ref parameter, "UnitName", UnitName);
            SetReportParameter(ref parameter, "UnitNr", UnitNr.ToString());
            SetReportParameter(ref parameter, "StartTime", startTime.ToString());
            SetReportParameter(ref parameter, "StopTime", stopTime.ToString());
            return parameter;
        }

        /// <summary>
        /// Resets the ListView to a single empty group and returns it so callers can add items to
        /// it. The view must already have at least one column, because column 0 is resized to its
        /// header. The whole view's font becomes bold 11 pt.
        /// </summary>
        private ListViewGroup SetListViewSettings (ListView listView, string ListViewGroupName = "")
        {
            listView.Groups.Clear();
            listView.Items.Clear();
            listView.Columns[0].AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
            listView.Font = new Font(listView.Font.Name, 11, FontStyle.Bold);
            ListViewGroup listViewGroup = new ListViewGroup(ListViewGroupName ,HorizontalAlignment.Left);
            listView.Groups.Add(listViewGroup);
            return listViewGroup;
        }

        /// <summary>
        /// The item is added through group.ListView, so the group must already belong to a
        /// ListView, as it does after SetListViewSettings. Only the font style varies, and the size
        /// is fixed at 11.
        /// </summary>
        private void InsertNewListViewItem(ListViewGroup group, string Name = "", System.Drawing.FontStyle fontStyle = System.Drawing.FontStyle.Regular)
        {
            ListViewItem listViewItem = new ListViewItem(Name, group);
            listViewItem.Font = new Font(listViewItem.Font.Name, 11, fontStyle);
            group.ListView.Items.Add(listViewItem);
        }

        /// <summary>
        /// Sets each column to the larger of its header width and its content width. For example, a
        /// header that needs 80 px with content needing 50 px ends at 80, and content needing 120
        /// px stays at 120. An empty list keeps the header widths.
        /// </summary>
        private void SetListViewColumnMinWidth(ListView listView)
        {
            for (int i = 0; i < listView.Columns.Count; i++)
            {
                listView.Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
                // Refreshes the view so the header-sized width is applied before it is read as the
                // minimum.
                listView.Refresh();
                int oldWidth = listView.Columns[i].Width;
                if (listView.Items.Count > 0)
                    listView.Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);

                if (listView.Columns[i].Width < oldWidth)
                    listView.Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
            }
        }

        /// <summary>
        /// Adds one ListView row and one graph point for each metal row with a positive amplitude
        /// and a non-empty MetalCounter text. This keeps the list and the point list in step, with
        /// x as the XDate of the row's DateTime and y as its Amplitude. The ten strings follow the
        /// ListView column order, and the ID is last.
        /// </summary>
        private PointPairList FillPointListAndListView(ListView listView, SharkNetIIDataSet.MetalDataTable Metal)
        {
            PointPairList Values = new PointPairList();
            string[] metalItemTexts = new string[10];
            foreach (SharkNetIIDataSet.MetalRow item in Metal.Rows)
            {
                if (Convert.ToInt32(item["Amplitude"]) > 0)
                {
                    metalItemTexts[0] = item["DateTime"].ToString();
                    metalItemTexts[1] = item["Amplitude"].ToString();
                    // Phase is shown with two decimals in the culture named by the Language
                    // setting.
                    metalItemTexts[2] = string.Format(new CultureInfo(SharkNet2cs.Properties.Settings.Default.Language), "{0:N2}", item["Phase"]);
                    metalItemTexts[3] = item["UnitNr"].ToString();
                    metalItemTexts[4] = item["MetalCounter"].ToString();
                    // A missing ProductCounter becomes -1, which is then displayed as "N/A".
                    int ProductCounter = (item["ProductCounter"] != DBNull.Value) ? Convert.ToInt32(item["ProductCounter"]) : -1;
                    metalItemTexts[5] = ProductCounter >= 0 ? ProductCounter.ToString() : "N/A";
                    double MetalPos = (item["MetalPos"] != DBNull.Value) ? Convert.ToDouble(item["MetalPos"]) : 0;
                    // MetalPos is divided by 1000 and shown with three decimals. For example,
                    // 12345 becomes "12.345" in an English culture or "12,345" in a German one. A
                    // missing value shows as 0.
                    metalItemTexts[6] = string.Format(new CultureInfo(SharkNet2cs.Properties.Settings.Default.Language), "{0:N3}", MetalPos / 1000);
                    metalItemTexts[7] = (item["BoardID"] ?? "N/A").ToString();
                    metalItemTexts[8] = (item["BatchNr"] ?? "N/A").ToString();
                    metalItemTexts[9] = item.ID.ToString();

                    // A batch number of "-1" or an empty string is treated as missing.
                    if (metalItemTexts[8] == "-1" || metalItemTexts[8] == "") metalItemTexts[8] = "N/A";

                    if (metalItemTexts[4].Length != 0)
                    {
                        listView.Items.Add(new ListViewItem(metalItemTexts));
                        XDate x = new XDate(((DateTime)item["DateTime"]));
                        // The cast to int requires the Amplitude column to hold int values.
                        Values.Add((double)x, Convert.ToDouble((int)item["Amplitude"]));
                    }
                }
            }
            return Values;
        }

        /// <summary>
        /// Replaces the list contents with one three-column row per event, covering date, text and
        /// unit. Events with empty text are skipped.
        /// </summary>
        private void FillListView(ListView listView, SharkNetIIDataSet.EventsDataTable Events)
        {
            listView.Items.Clear();
            string[] eventItemTexts = new string[3];
            foreach (DataRow item in Events.Rows)
            {
                eventItemTexts[0] = item["DateTime"].ToString();
                eventItemTexts[1] = item["EventText"].ToString();
                eventItemTexts[2] = item["UnitNr"].ToString();
                if (eventItemTexts[1].Length != 0)
                {
                    listView.Items.Add(new ListViewItem(eventItemTexts));
                }
            }
        }

        /// <summary>
        /// Creates a metal row with only the date, unit, amplitude and phase set. Amplitude and
        /// Phase default to 0. The other columns keep the table's defaults, so the row shows up as
        /// missing product counter and position data.
        /// </summary>
        public void InsertNewMetalDataRow(SharkNetIIDataSet.MetalDataTable Metal, System.DateTime dateTime, int UnitNr, int Amplitude = 0, int Phase = 0)
        {
            var row = Metal.NewMetalRow();
            row["DateTime"] = dateTime;
            row["UnitNr"] = UnitNr;
            row["Amplitude"] = Amplitude;
            row["Phase"] = Phase;
            Metal.Rows.Add(row);
        }

        /// <summary>
        /// Loads a device list from a chosen CSV file, starting in the folder named by the
        /// SHARKNET2_LIGHT_DIRECTORY environment variable. Cancelling or an empty path does
        /// nothing.
        /// </summary>
        private void loadToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (OpenFileDialog d = new OpenFileDialog())
            {
                d.RestoreDirectory = true;
                d.InitialDirectory = System.Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\";
                d.Title = "";
                d.DefaultExt = "csv";
                d.Filter = "csv files (*.csv)|*.csv";

                if (d.ShowDialog() == DialogResult.OK)
                {
                    string Path = d.FileName;
                    if (Path != string.Empty)
                    {
                        // Only a file that passes CheckFile is loaded. The units are stopped
                        // before loading, and the loaded devices are written into dataGridView2
                        // and the tree view before the units are started again.
                        if (SNETDevices.CheckFile(Path))
                        {
                            stopAllUnits();
                            SNETDevices.Load(Path, SharkNETDevices.FileMode.TextFile);
                            SNETDevices.Save(SharkNETDevices.FileMode.TextFile, dataGridView2);
                            FillTreeView();
                            startAllUnits();
                        }
                        else
                        {
                            MessageBox.Show("Unable to load file.");
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes the current device list to the chosen CSV file in text mode. Unlike loading, it
        /// does not stop the units.
        /// </summary>
        private void saveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog d = new SaveFileDialog())
            {
                d.RestoreDirectory = true;
                d.InitialDirectory = System.Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "\\";
                d.Title = "";
                d.DefaultExt = "csv";
                d.Filter = "csv files (*.csv)|*.csv";

                if (d.ShowDialog() == DialogResult.OK)
                {
                    string Path = d.FileName;
                    if (Path != string.Empty)
                    {
                        SNETDevices.Save(Path, SharkNETDevices.FileMode.TextFile);
                    }
                }
            }
        }

        private void dataGridViewCW_CellValueNeeded(object sender, System.Windows.Forms.DataGridViewCellValueEventArgs e)
        {
        }

        private void contextMenuListView_Opening(object sender, CancelEventArgs e)
        {

        }

        private void panel4_Paint(object sender, PaintEventArgs e)
        {

        }

        private void buttonParaSave_Click_1(object sender, EventArgs e)
        {

        }

        private void pictureBox1_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Adds an event row holding only the date, unit and event code. EventText is not set here,
        /// so it keeps the table's default.
        /// </summary>
        public void InsertNewEventDataRow(SharkNetIIDataSet.EventsDataTable Events, System.DateTime dateTime, int UnitNr, int EventCode)
        {
            var row = Events.NewEventsRow();
            row["DateTime"] = dateTime;
            row["UnitNr"] = UnitNr;
            row["EventCode"] = EventCode;
            Events.Rows.Add(row);
        }

        #region Dispose

        /// <summary>
        /// Disposes the designer components only when called from Dispose rather than from the
        /// finalizer, then lets the base Form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion Dispose

    }
}
