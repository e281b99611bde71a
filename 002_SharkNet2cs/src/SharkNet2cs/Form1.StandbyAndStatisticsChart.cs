/*
 * Gathers several Form1 helpers. It keeps the machine awake and lets it sleep again, using a power
 * request where power availability requests are supported and the thread execution state
 * otherwise; SuppressStandby and EnableStandby share the static currentPowerRequest handle and are
 * meant to be called in that order. It turns mouse positions on the statistics chart into product
 * numbers for a tooltip or a product filter, and spaces the axis labels when the chart is resized.
 * It records user activity in lastMouseMoveTime from scrolling and clicks, and tracks report
 * rendering state. The rest are lookups: a MAC address over ARP, a Digi port's IP address from the
 * registry, and values from typed data tables and report parameter lists.
 */
using Ionic.Zip;
using Microsoft.Reporting.WinForms;
using Microsoft.Win32;
using RichTextBoxPrintCtrl;
using SharkNet2cs.Properties;
using SharkUnits;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Management;
using System.Net;
using System.Net.NetworkInformation;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.Text.RegularExpressions;
using System.Diagnostics;

namespace SharkNet2cs
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Sequential layout lets the struct be marshalled to PowerCreateRequest; the reason string
        /// is passed as a pointer to a wide-character string.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        [DebuggerDisplay("{Flags} {Version} {SimpleReasonString}")]
        internal struct POWER_REQUEST_CONTEXT
        {
            public uint Version;
            public uint Flags;
            [MarshalAs(UnmanagedType.LPWStr)]
            public string SimpleReasonString;
        }

        /// <summary>
        /// Values follow the order of the Win32 power request types; only
        /// PowerRequestSystemRequired is used in this file.
        /// </summary>
        internal enum PowerRequestType
        {
            PowerRequestDisplayRequired = 0,
            PowerRequestSystemRequired = 1,
            PowerRequestAwayModeRequired = 2,
            PowerRequestExecutionRequired = 3
        }

        ///<remarks>
        ///Prevents a computer from entering system sleep when a critical operation, such as a DVD burn or
        ///a large download is in progress.
        ///If this function succeeds, you must call EnableStandby after your critical operation has
        ///finished.</remarks>
        private static void SuppressStandby()
        {
            // With power requests, any earlier request is cleared and closed first, so at most one
            // handle is held in currentPowerRequest at a time.
            if (PowerAvailabilityRequestsSupported())
            {
                if (currentPowerRequest != IntPtr.Zero)
                {
                    PowerClearRequest(currentPowerRequest, PowerRequestType.PowerRequestSystemRequired);
                    CloseHandle(currentPowerRequest);
                    currentPowerRequest = IntPtr.Zero;
                }

                POWER_REQUEST_CONTEXT Context = new POWER_REQUEST_CONTEXT();
                Context.Flags = POWER_REQUEST_CONTEXT_SIMPLE_STRING;
                Context.Version = POWER_REQUEST_CONTEXT_VERSION;
                Context.SimpleReasonString = "Standby suppressed by SharkNet2.exe";
                currentPowerRequest = PowerCreateRequest(ref Context);

                // A Win32Exception is thrown only when the last error is nonzero, so a failure
                // that reports error 0 passes silently.
                if (currentPowerRequest == IntPtr.Zero)
                {
                    int lastError = Marshal.GetLastWin32Error();
                    if (lastError != 0)
                    {
                        throw new Win32Exception(lastError);
                    }
                }

                // If setting the request fails, the handle is closed and dropped, so EnableStandby
                // will not try to clear it later.
                if (!PowerSetRequest(currentPowerRequest, PowerRequestType.PowerRequestSystemRequired))
                {
                    CloseHandle(currentPowerRequest);
                    currentPowerRequest = IntPtr.Zero;
                    int lastError = Marshal.GetLastWin32Error();
                    if (lastError != 0)
                    {
                        throw new Win32Exception(lastError);
                    }
                }
            }
            else
            {
                // ES_CONTINUOUS makes the system-required state last until the next
                // SetThreadExecutionState call, which is the ES_CONTINUOUS-only call in
                // EnableStandby. A return of 0 means the call failed.
                if (SetThreadExecutionState(ES_CONTINUOUS | ES_SYSTEM_REQUIRED) == 0)
                {
                    int lastError = Marshal.GetLastWin32Error();
                    if (lastError != 0)
                    {
                        throw new Win32Exception(lastError);
                    }
                }
            }
        }

        ///<remarks>
        ///Restores standby on a computer. This function must only be used to reverse the effect of a
        ///previous successful call to SuppressStandby.</remarks>
        private static void EnableStandby()
        {
            if (PowerAvailabilityRequestsSupported())
            {
                if (currentPowerRequest != IntPtr.Zero)
                {
                    // The handle is closed and set to zero whether or not the clear succeeds, so a
                    // second call does nothing.
                    if (!PowerClearRequest(currentPowerRequest, PowerRequestType.PowerRequestSystemRequired))
                    {
                        CloseHandle(currentPowerRequest);
                        currentPowerRequest = IntPtr.Zero;
                        int lastError = Marshal.GetLastWin32Error();
                        if (lastError != 0)
                        {
                            throw new Win32Exception(lastError);
                        }
                    }
                    else
                    {
                        CloseHandle(currentPowerRequest);
                        currentPowerRequest = IntPtr.Zero;
                    }
                }
            }
            else
            {
                // Passing ES_CONTINUOUS alone clears the system-required flag set by
                // SuppressStandby.
                if (SetThreadExecutionState(ES_CONTINUOUS) == 0)
                {
                    int lastError = Marshal.GetLastWin32Error();
                    if (lastError != 0)
                    {
                        throw new Win32Exception(lastError);
                    }
                }
            }
        }

        private void chart1_DoubleClick(object sender, EventArgs e)
        {
            Point mousePointSC = chart1.PointToClient(Control.MousePosition);

            int activeIndex;
            // Chart points sit at X values 1, 2, 3 and so on, so adding 0.5, truncating and
            // subtracting 1 gives the zero-based index of the nearest point. For example, an axis
            // value of 3.4 gives (int)3.9 = 3, which is index 2.
            activeIndex = (int)(chart1.ChartAreas[0].AxisX.PixelPositionToValue(mousePointSC.X) + 0.5) - 1;


            if (activeIndex >= 0 && activeIndex < chart1.Series[0].Points.Count)
            {
                string xLabel = chart1.Series[0].Points[activeIndex].AxisLabel;
                int productNr = 0;

                // The axis label holds the product number. A label that is not an integer, or a
                // position outside the points, gives -1, and nothing is changed.
                if (int.TryParse(xLabel, out productNr))
                {
                    activeIndex = productNr;
                }
                else
                {
                    activeIndex = -1;
                }
            }
            else
            {
                activeIndex = -1;
            }

            // Only product numbers 0 to 255 set the filter.
            if (activeIndex >= 0 &&
                activeIndex <= 255)
            {
                checkBoxStatisticsProdFilter.Checked = true;
                numericUpDownStatisticsProdFilter.Value = activeIndex;
                dateTimePickerStatisticsProdFilter.Value = datePickerEnd.Value;
                DateTime end = timePickerEnd.Value;
                // The filter time is the end time rounded down to the hour plus one hour, so 14:37
                // becomes 15:00.
                dateTimePickerStatisticsProdFilterTime.Value = new DateTime(end.Year,end.Month,end.Day,end.Hour,0,0).AddHours(1);

                tabControl1.SelectedTab = tabPage16;
            }

        }

        private void listView2_ColumnWidthChanging(object sender, ColumnWidthChangingEventArgs e)
        {
            // A column of width 0 is hidden, and the resize is cancelled so the user can't widen
            // it. A visible column dragged to 0 is cancelled instead, so it can't be hidden by
            // dragging.
            if(listView2.Columns[e.ColumnIndex].Width == 0)
            {
                e.NewWidth = 0;
                e.Cancel = true;
            }
            else
            {
                if (e.NewWidth == 0)
                {
                    e.NewWidth = 1;
                    e.Cancel = true;
                }
            }
        }

        private void timerDBOpSys_Tick(object sender, EventArgs e)
        {
        }

        private void timerDBCountOpSys_Tick(object sender, EventArgs e)
        {
        }

        private void dateTimePickerStatisticsProdFilter_Validating(object sender, CancelEventArgs e)
        {

        }

        private void chart1_Click(object sender, EventArgs e)
        {

        }

        private void label16_Click(object sender, EventArgs e)
        {

        }

        private void switchToExternalDatabaseToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        private void openDatabaseToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        private void labelMetal_Click(object sender, EventArgs e)
        {

        }

        private void buttonReprintMetalLabels_Click(object sender, EventArgs e)
        {
            LabelPrint labelprint = new LabelPrint();
            // Prints the metal label for the selected unit and the board ID in the numeric field,
            // passing the shared label print lock object held by _coordinator.
            labelprint.PrintMetalLabelByBoardID(getSelectedUnitNr(),(int)numericUpDownBoardIDMetal.Value,_coordinator.globalLabelPrintLock);
        }

        private void label5_Click(object sender, EventArgs e)
        {

        }

        private void chart1_SizeChanged(object sender, EventArgs e)
        {
            // The axis scale is recalculated first so that the view minimum and maximum reflect
            // the new size before they are read.
            chart1.ChartAreas[1].RecalculateAxesScale();

            // ValueToPosition returns a relative position in percent of the chart, so
            // widthTotalValues is the share of the width that the visible range covers.
            double coordinatePositionFrom = chart1.ChartAreas[1].AxisX.ValueToPosition(chart1.ChartAreas[1].AxisX.ScaleView.ViewMaximum);
            double coordinatePositionTo = chart1.ChartAreas[1].AxisX.ValueToPosition(chart1.ChartAreas[1].AxisX.ScaleView.ViewMinimum);
            double widthTotalValues = coordinatePositionFrom - coordinatePositionTo;

            // widthValues is the percent of width per point. For example, a span of 80 over 10
            // points gives 8, which is at most 10.035, so every third label is shown. With no
            // points the division gives infinity or NaN, both of which fail the comparisons and
            // leave the interval at 1.
            double widthValues = widthTotalValues / chart1.Series[1].Points.Count();
            int labelInterval = 1;

            if (widthValues != double.NaN)
            {
                if (widthValues <= 10.035)
                {
                    labelInterval = 3;
                }
                else
                {
                    if (widthValues <= 12.010)
                    {
                        labelInterval = 2;
                    }
                }

            }
            // The same interval is set on all three chart areas so their X labels stay aligned.
            chart1.ChartAreas[0].AxisX.LabelStyle.Interval = labelInterval;
            chart1.ChartAreas[1].AxisX.LabelStyle.Interval = labelInterval;
            chart1.ChartAreas[2].AxisX.LabelStyle.Interval = labelInterval;

        }

        private void chart1_MouseMove(object sender, MouseEventArgs e)
        {
            Point mousePointSC = chart1.PointToClient(Control.MousePosition);

            int activeIndex;
            // Same nearest-point calculation as in chart1_DoubleClick.
            activeIndex = (int)(chart1.ChartAreas[0].AxisX.PixelPositionToValue(mousePointSC.X) + 0.5) - 1;

            double productValue = -1;
            double metalValue = -1;
            double ejectionRate = -1;
            if (activeIndex >= 0 && activeIndex < chart1.Series[0].Points.Count)
            {
                string xLabel = chart1.Series[0].Points[activeIndex].AxisLabel;
                int productNr = 0;
                // Y values are read only while a debugger is attached, so outside a debugger the
                // tooltip shows just the product number. Series 1 and 2 must have at least as many
                // points as series 0 for these reads.
                if (Debugger.IsAttached)
                {
                    productValue = chart1.Series[0].Points[activeIndex].YValues[0];
                    metalValue = chart1.Series[1].Points[activeIndex].YValues[0];
                    ejectionRate = chart1.Series[2].Points[activeIndex].YValues[0];
                }
                if (int.TryParse(xLabel, out productNr))
                {
                    activeIndex = productNr;
                }
                else
                {
                    activeIndex = -1;
                }
            }
            else
            {
                activeIndex = -1;
                productValue = -1;
                metalValue = -1;
                ejectionRate = -1;
            }

            // The tooltip is shown only on tabPage17. Counts still at the -1 sentinel are left out
            // of the text.
            if (activeIndex != -1 && tabControl1.SelectedTab == tabPage17)
            {
                string productinfo = productValue != -1 ? "\r\nProduct Count: " + productValue.ToString() : string.Empty;
                string metalInfo = metalValue != -1 ? "\r\nMetal Count: " + metalValue.ToString() : string.Empty;
                string ejInfo = ejectionRate != -1 ? "\r\nEjection Rate: " + ejectionRate.ToString() : string.Empty;

                toolTip1.ShowAlways = true;
                toolTip1.InitialDelay = 10;
                toolTip1.Show("Product Nr. " + activeIndex.ToString() + productinfo + metalInfo + ejInfo, chart1, mousePointSC.X + 10, mousePointSC.Y + 20);
            }
            else
            {
                toolTip1.Hide(chart1);
            }
        }

        private void chart1_MouseLeave(object sender, EventArgs e)
        {
            toolTip1.Hide(chart1);
        }

        string RequestMACAddress(string IP)
        {
            try
            {
                int intAddr = 0;
                string[] splitadress = IP.Split(new Char[] { '.' });
                for (int i = 0; i < splitadress.GetLength(0); i++)
                {
                    intAddr += Convert.ToInt32(splitadress[i]) << (8 * i);
                }

                long macAddr = 0;
                int macAddrLen = 6;

                SendARP(intAddr, 0, ref macAddr, ref macAddrLen);

                // SendARP fills macAddr with the first MAC byte lowest, so the 12 hex digits are
                // split into pairs and each pair is put in front. "665544332211" becomes
                // "11:22:33:44:55:66".
                string returnValue = macAddr.ToString("X12");
                string retVal = "";

                foreach (Match match in Regex.Matches(returnValue, "[0-9a-fA-F]{2}",
                                                       RegexOptions.IgnoreCase))
                {
                    retVal = match + (retVal == String.Empty ? "" : ":") + retVal;
                }

                return retVal;
            }
            catch
            {
                // Any exception, such as a non-numeric octet, gives an all-zero MAC string.
                return "00:00:00:00:00:00";
            }

        }

        private void reportViewer1_ReportRefresh(object sender, CancelEventArgs e)
        {
            try
            {

                // LastSelectedTabPageName is cleared before updateReports(true) runs. Errors are
                // logged and not rethrown, so a failed refresh does not reach the report viewer.
                LastSelectedTabPageName = string.Empty;

                updateReports(true);
            }
            catch (Exception exeP)
            {
                LogMessageToFile("reportViewer1_ReportRefresh() : " + exeP.Message);
            }
        }

        private void reportViewer1_RenderingBegin(object sender, CancelEventArgs e)
        {
            // reportUpdateInProgress stays true until RenderingComplete. lastReportRenderTime is
            // set ten minutes ahead, or one minute ahead under a debugger.
            reportUpdateInProgress = true;

            if (!Debugger.IsAttached)
                lastReportRenderTime = DateTime.Now.AddMinutes(10);
            else
                lastReportRenderTime = DateTime.Now.AddMinutes(1);
        }

        private void reportViewer1_RenderingComplete(object sender, RenderingCompleteEventArgs e)
        {
            reportUpdateInProgress = false;
        }

        private void IFSreportViewer_Scroll(object sender, ScrollEventArgs e)
        {
            // Scrolling the report counts as user activity, like the scroll polling in
            // timerMonitorScrolling_Tick.
            lastMouseMoveTime = DateTime.Now;
        }

        /// <summary>
        /// Depth-first search that tests each child before descending into it, and returns the
        /// first Panel found in that order or null if there is none. Controls derived from Panel,
        /// such as TableLayoutPanel and FlowLayoutPanel, also match, and a matched panel's own
        /// children are not searched.
        /// </summary>
        private Panel FindFirstPanel(Control c)
        {
            //until the controls are found or until all controls are traversed.
            for (int i = 0; i < c.Controls.Count; i++)
            {
                Control ctrl = c.Controls[i];
                if (ctrl is Panel)
                    //until the control is found.
                    return ctrl as Panel;

                if (ctrl.Controls.Count > 0)
                {
                    //recursive call if the control has child.
                    Control foundCtrl = FindFirstPanel(ctrl);
                    if (foundCtrl != null)
                        //until the control is found.
                        return foundCtrl as Panel;
                }
            }
            return null;
        }

        /// <summary>
        /// Polls the Y position of the first item in the list on the current tab. That position
        /// moves when the list scrolls, so a change counts as activity. For example, a last value
        /// of 40 and a current value of -60 update lastMouseMoveTime and store -60.
        /// </summary>
        private void timerMonitorScrolling_Tick(object sender, EventArgs e)
        {
            int currentScrollValue = 0;
            if (tabControl1.SelectedTab != null)
            {
                switch (tabControl1.SelectedTab.Name)
                {
                    case "tabPage2":
                        if (listView2.Items.Count > 0)
                            currentScrollValue = listView2.Items[0].Position.Y;
                        else
                        {
                            LastScrollValue = 0;
                            currentScrollValue = 0;
                        }

                        break;
                    case "tabPage3":
                        if (listView3.Items.Count > 0)
                            currentScrollValue = listView3.Items[0].Position.Y;
                        else
                        {
                            LastScrollValue = 0;
                            currentScrollValue = 0;
                        }
                        break;
                    // Other tabs and empty lists reset both values to 0, so switching back to a
                    // list tab starts from a fresh baseline.
                    default:
                        LastScrollValue = 0;
                        currentScrollValue = 0;
                        break;
                }
            }

            if (LastScrollValue != currentScrollValue)
            {
                lastMouseMoveTime = DateTime.Now;
                LastScrollValue = currentScrollValue;
            }
        }

        private void tabPage4_MouseClick(object sender, MouseEventArgs e)
        {
            lastMouseMoveTime = DateTime.Now;
        }

        private void toolStripLabel1_Click(object sender, EventArgs e)
        {

        }

        public string GetDigiPortIPAddress(string COMPort)
        {
            string returnIPAddress_str = "0.0.0.0";
            try
            {
                string basePath = @"SYSTEM\CurrentControlSet\";
                RegistryKey lm = Registry.LocalMachine;
                using RegistryKey baseKey = lm.OpenSubKey(basePath);

                //Settings for DigiPort Devices
                using RegistryKey enumKey = baseKey.OpenSubKey(@"Enum\DGRPPORT\");

                if (enumKey != null)
                {
                    string[] enumEntries = enumKey.GetSubKeyNames();
                    // Declared outside the loops so that a match found in the inner loop also ends
                    // the outer loop.
                    object owningMPSInstance = string.Empty;
                    for (int deviceNameIndex = 0; deviceNameIndex < enumEntries.GetLength(0); deviceNameIndex++)
                    {
                        using RegistryKey deviceKey = enumKey.OpenSubKey(enumEntries[deviceNameIndex] + @"\");
                        if (deviceKey == null)
                            break;
                        //get SubEntry Names

                        string[] deviceEntry = deviceKey.GetSubKeyNames();
                        for (int deviceNumberIndex = 0; deviceNumberIndex < deviceEntry.GetLength(0); deviceNumberIndex++)
                        {
                            using RegistryKey deviceConfigPath = deviceKey.OpenSubKey(deviceEntry[deviceNumberIndex] +
                                                                              @"\Device Parameters\");

                            if (deviceConfigPath != null)
                            {
                                object portName = deviceConfigPath.GetValue("PortName", string.Empty);

                                if (portName.Equals(COMPort))
                                {
                                    owningMPSInstance = deviceConfigPath.GetValue("OwningMPSInstanceId", string.Empty);
                                }

                                if (!owningMPSInstance.Equals(string.Empty))
                                    break;
                            }
                        }

                        if (!owningMPSInstance.Equals(string.Empty))
                            break;
                    }

                    if (!owningMPSInstance.Equals(string.Empty))
                    {
                        using RegistryKey devicePath = baseKey.OpenSubKey(@"Enum\" + owningMPSInstance);
                        if (devicePath != null)
                        {
                            object ClassGUIDKey = devicePath.GetValue("ClassGUID", string.Empty);

                            if (!ClassGUIDKey.Equals(string.Empty))
                            {
                                string[] deviceName = owningMPSInstance.ToString().Split('\\');
                                string regkeyName = deviceName[deviceName.GetLength(0) - 1];

                                using RegistryKey deviceRegClass = baseKey.OpenSubKey(@"Control\Class\" + ClassGUIDKey.ToString() + @"\" + regkeyName + @"\Parameters");

                                if (deviceRegClass != null)
                                {
                                    int intAddress = Convert.ToInt32(deviceRegClass.GetValue("IPAddress", "0"));
                                    returnIPAddress_str = String.Empty;
                                    for (int i = 3; i >= 0; i--)
                                    {
                                        returnIPAddress_str += (intAddress >> 8 * i & 255) + (i == 0 ? "" : ".");
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception exeP)
            {
                LogMessageToFile("GetDigiPortIPAddress() : " + exeP.Message);
            }
            return returnIPAddress_str;
        }

        public bool DBOpStateInsert(UInt32 _state, int _UnitNr)
        {
            return true;
        }

        public bool DBOpSysInsert(int _DisconnectedMinutes,
                                  int _ConnectedMinutes,
                                  int _StatusOKMinutes,
                                  int _StatusErrMinutes,
            int? _UnitNr)
        {
            return true;
        }

        public int DBOpSysUpdate(int _DisconnectedMinutes,
                                 int _ConnectedMinutes,
                                 int _StatusOKMinutes,
                                 int _StatusErrMinutes,
            int? _UnitNr)
        {
            return 0;
        }

        /// <summary>
        /// Holds only a set ID and is used to collect the distinct sets in GetListSetID.
        /// </summary>
        private class ProductNameBySetID
        {
            public int SetID;
        };

        /// <summary>
        /// Returns each non-null SetID once, in order of first appearance. Find scans the list for
        /// every row, so the work grows with rows times distinct sets.
        /// </summary>
        private List<ProductNameBySetID> GetListSetID(SharkNetIIDataSet.MetalDataTable Metal)
        {
            List<ProductNameBySetID> listprodName = new List<ProductNameBySetID>();

            foreach (DataRow metalRow in Metal.Rows)
            {
                if (metalRow["SetID"] != DBNull.Value)
                {
                    int setid = Convert.ToInt32(metalRow["SetID"]);
                    //add new sets
                    var foundEntry = listprodName.Find(x => x.SetID == setid);
                    if (foundEntry == null)
                    {
                        //add new
                        ProductNameBySetID newEntry = new ProductNameBySetID();
                        newEntry.SetID = setid;

                        listprodName.Add(newEntry);
                    }


                }
            }


            return listprodName;
        }

        public string GetParamValue(SharkNetIIDataSet.ParamSheetDataTable paramSheetdataTable, int ParaNr)
        {
            try
            {
                // Takes the first row whose ParaNr is not null and equals ParaNr. No match, or any
                // exception while searching or reading, gives an empty string.
                SharkNetIIDataSet.ParamSheetRow row = paramSheetdataTable.ToList().Find(x => !x.IsParaNrNull() && x.ParaNr == ParaNr);

                return row != null ? row.ParaValue : string.Empty;
            }
            catch
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Replaces only the first value of the parameter with an exactly matching name. A missing
        /// parameter, or one with no values, is not added, and false is returned.
        /// </summary>
        private bool SetReportParameter(ref List<ReportParameter> paraList, string ParameterName, string ParameterValue)
        {
            bool foundEntry = false;
            ReportParameter parameter = paraList.Find(x => x.Name == ParameterName);
            if (parameter != null && parameter.Values.Count > 0)
            {
                parameter.Values[0] = ParameterValue;
                foundEntry = true;
            }

            return foundEntry;
        }
    }
}
