/*
 * Drives the main form's periodic work and the handlers for its unit list, report time range,
 * report refresh and unit start and stop. On each tick, timer1_Tick restarts failed unit threads,
 * refreshes reports when new parameter data arrives, syncs unit clocks, coordinates combi systems
 * and board IDs, tracks update progress and steps a direct-print state machine. The handlers share
 * this form's state with the tick: the _coordinator, the SNETDevices table, the application
 * settings and flags such as bXRAYselected, bCWselected, printIFSdirect and
 * LastSelectedTabPageName. SaveParameterSheet builds one unit's parameter report and writes it as
 * PDF and Word files.
 */
namespace SharkNet2cs
{
    using Microsoft.Reporting.WinForms;
    using Microsoft.Win32;
    using SharkUnits;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Printing;
    using System.Globalization;
    using System.IO;
    using System.IO.Ports;
    using System.Linq;
    using System.Management;
    using System.Net;
    using System.Net.NetworkInformation;
    using System.Net.Sockets;
    using System.Runtime.CompilerServices;
    using System.Security.Cryptography;
    using System.Threading;
    using System.Windows.Forms;
    using System.Windows.Forms.DataVisualization.Charting;
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Does all periodic work in one pass. An exception at any step ends the pass and is only
        /// logged, so the later steps in this method are skipped for that tick and run again on the
        /// next one.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            try
            {
                this.SetTreeViewBitmaps(false);
                int count = this.SNETDevices.Count;
                for (int i = 0; i < count; i++)
                {
                    // A unit is a reconnect candidate when its config exists, its worker thread
                    // reported an error, it has been reconnected at most 5 times and no reconnect
                    // is pending. Once ReconnectCount exceeds 5, this loop no longer restarts the
                    // unit.
                    if (((this._coordinator.UnitConfig[i] != null) && this._coordinator.UnitConfig[i].ThreadError) && ((this._coordinator.UnitConfig[i].ReconnectCount <= 5) && !this.StartReconnect))
                    {
                        // The flag is set before the active and thread checks and is cleared only
                        // after StartUnit has been called. While it stays true, no other unit
                        // passes the check above.
                        this.StartReconnect = true;
                        // Bit 0 of UnitActive marks an active unit; inactive units are not
                        // restarted even when their thread reported an error.
                        if (((this.SNETDevices[i].UnitActive & 1) != 0) && ((i >= 0) && (i < Coordinator.MAX_UNITS)))
                        {
                            // The unit is restarted only when no thread object exists or the old
                            // thread has ended, so a running thread is never replaced.
                            if ((this._coordinator.UnitThreads[i] == null) || (!this._coordinator.UnitThreads[i].IsAlive))
                            {
                                // The error state is reset before StartUnit so the new thread
                                // begins with status -1 and no error. The reconnect time and count
                                // are recorded for the limit checked above.
                                this._coordinator.UnitThreads[i] = null;
                                this._coordinator.UnitConfig[i].status = -1;
                                this._coordinator.UnitConfig[i].ThreadError = false;
                                this._coordinator.UnitConfig[i].ReconnectDateTime = DateTime.Now;
                                this._coordinator.UnitConfig[i].ReconnectCount++;
                                this._coordinator.StartUnit(i);
                                this.StartReconnect = false;
                            }
                        }
                    }
                }
                // The selected unit number is mapped to its table row, and that row indexes the
                // coordinator's parameter sheet data.
                int selectedUnitNr = this.getSelectedUnitNr();
                int newUnitTableRow = this.getUnitTableRow(selectedUnitNr);
                // Both the current and the old parameter sheet must exist; if either is null, no
                // refresh is attempted this tick.
                if ((this._coordinator.GetParameterSheetData(newUnitTableRow) != null) && (this._coordinator.GetOldParameterSheetData(newUnitTableRow) != null))
                {
                    if (this._coordinator.GetParameterSheetData(newUnitTableRow).NewData || this._coordinator.GetOldParameterSheetData(newUnitTableRow).NewData)
                    {
                        // Both NewData flags are cleared whenever either was set, so the same data
                        // triggers at most one refresh.
                        if (this._coordinator.GetParameterSheetData(newUnitTableRow).NewData)
                        {
                            this._coordinator.GetParameterSheetData(newUnitTableRow).NewData = false;
                        }
                        if (this._coordinator.GetOldParameterSheetData(newUnitTableRow).NewData)
                        {
                            this._coordinator.GetOldParameterSheetData(newUnitTableRow).NewData = false;
                        }
                        // The refresh happens only while tabPage4 is shown. The flags are cleared
                        // either way, so data that arrives while another tab is shown does not
                        // cause a refresh later.
                        if (this.tabControl1.SelectedTab == this.tabPage4)
                        {
                            this.updateReports(false);
                        }
                    }
                }
                // SharkTV is redrawn on every tick while tabPage7 is the selected tab.
                if ((this.tabControl1.SelectedTab != null) && (this.tabControl1.SelectedTab.Name == "tabPage7"))
                {
                    this.updateSharkTV();
                }
                // Runs when cyclic sync is on and nextTimeSync has passed, or at once when
                // SyncTimeNow is set, even with cyclic sync off.
                if ((Properties.Settings.Default.SyncTimeCyclically || Properties.Settings.Default.SyncTimeNow) && ((DateTime.Now > this.nextTimeSync) || Properties.Settings.Default.SyncTimeNow))
                {
                    this._coordinator.SyncTimeAllUnits();
                    // The next cyclic sync is pushed TIME_SYNC_HOURS ahead. SyncTimeNow is a
                    // one-shot request, so it is cleared and saved to keep it from firing again on
                    // the next tick or after a restart.
                    this.nextTimeSync = DateTime.Now.AddHours(TIME_SYNC_HOURS);
                    Properties.Settings.Default.SyncTimeNow = false;
                    Properties.Settings.Default.Save();
                }
                int activeUnitNr = this.getSelectedUnitNr();
                // With combi control of all units, the selected unit's row is the source whose
                // user level, teach, freeze and active parameter changes are checked across all
                // units.
                if (Properties.Settings.Default.CombiSystem && Properties.Settings.Default.AllUnitsControl)
                {
                    // A selected unit number of 0 or less means no unit is selected, so these
                    // checks are skipped but the restart and board ID handling below still run.
                    if (activeUnitNr > 0)
                    {
                        int ConfigIndex = this.getUnitTableRow(activeUnitNr);
                        this._coordinator.CheckUserLevelChangeAllUnits(ConfigIndex);
                        this._coordinator.CheckTeachAllUnits(ConfigIndex);
                        this._coordinator.CheckFreezeAllUnits(ConfigIndex);
                        int parNr, parValue;
                        this._coordinator.CheckActiveParameterChange(ConfigIndex, out parNr, out parValue);
                    }
                    // restartShark2 is a one-shot request: RestartAllUnits runs once and the flag
                    // is cleared right after.
                    if (this.restartShark2)
                    {
                        this._coordinator.RestartAllUnits();
                        this.restartShark2 = false;
                    }
                    int newBoardID = this._coordinator.GetMaxBoardIDAllUnits();
                    // BoardID only ever increases. After a raise, syncBoardIDTicks holds off
                    // pushing it to all units for 10 ticks. The label
                    // and roll length use the previous board id, newBoardID - 1.
                    if (newBoardID > Properties.Settings.Default.BoardID)
                    {
                        Properties.Settings.Default.BoardID = newBoardID;
                        Properties.Settings.Default.Save();
                        this.syncBoardIDTicks = 10;
                        if (Properties.Settings.Default.CombiSystem)
                        {
                            if (Properties.Settings.Default.AutoPrintMetalLabel)
                            {
                                // The label report is created only when AutoPrintMetalLabel is
                                // set, while the roll length is inserted on every raise.
                                LabelPrint.CreateLabelReportFileByBoardID(newBoardID - 1, this._coordinator);
                            }
                            LabelPrint.InsertRollLength(newBoardID - 1, this._coordinator);
                        }
                    }
                    // The counter is decremented in the same tick it is set. Example: a raise sets
                    // 10 and this line takes it to 9; the tenth tick, counting the raise tick,
                    // takes it to 0 and pushes the ID. After that the > 0 guard keeps it from
                    // pushing again until the next raise.
                    if ((this.syncBoardIDTicks > 0) && ((this.syncBoardIDTicks = this.syncBoardIDTicks - 1) <= 0))
                    {
                        this._coordinator.SetBoardIDAllUnits(Properties.Settings.Default.BoardID);
                    }
                }
                // Without all-units control in a combi system, pending parallel actions are reset
                // on every tick.
                if (Properties.Settings.Default.CombiSystem && !Properties.Settings.Default.AllUnitsControl)
                {
                    this._coordinator.ResetParallelActions();
                }
                // While the update form is open, the update menu item stays disabled so a second
                // update cannot be started from it.
                if (this.myUpdateForm.Visible)
                {
                    this.updateShark2ToolStripMenuItem.Enabled = false;
                    int unitNr = -1;
                    // A positive sharkNetNr on the update form names the unit directly. Otherwise
                    // the first row is used that is a Shark2 Ethernet unit, is active, has a
                    // connection and has an open port.
                    if (this.myUpdateForm.sharkNetNr > 0)
                    {
                        unitNr = this.getUnitTableRow(this.myUpdateForm.sharkNetNr);
                    }
                    else
                    {
                        int deviceIndex = 0;
                        while (deviceIndex < this.SNETDevices.Count)
                        {
                            if (((this.SNETDevices[deviceIndex].UnitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) && ((this.SNETDevices[deviceIndex].UnitActive & 1) != 0)) && (this._coordinator.SharkUnitConnection(deviceIndex) && this._coordinator.SharkUnitPortIsOpen(deviceIndex)))
                            {
                                unitNr = deviceIndex;
                                break;
                            }
                            deviceIndex++;
                        }
                    }
                    // -2 means that no unit row was found; GetUpdatePercent is called only for a
                    // found row.
                    int updatePercent = -2;
                    if (unitNr > -1)
                    {
                        updatePercent = this._coordinator.GetUpdatePercent(unitNr);
                    }
                    // The form closes when the unit is not updating, the percent is 0..99 or -2,
                    // and updateDelayTicks is exactly 0x77. That is the value left right after a
                    // tick that set 120 and post-decremented it. Example: percent 37 sets 120,
                    // which becomes 119; if on the next tick the unit no longer reports updating,
                    // the form closes.
                    if (!((unitNr != -1) && this._coordinator.GetSharkUnitUpdating(unitNr)) && (((updatePercent < 100) && (updatePercent >= 0)) || (updatePercent == -2)) && (this.updateDelayTicks == 0x77))
                    {
                        this.myUpdateForm.SetProgressTransfer(100);
                        this.myUpdateForm.SetProgressFlash(100);
                        this.myUpdateForm.Close();
                    }
                    else
                    {
                        // A percent in 0..100 updates the transfer bar and restarts the flash
                        // delay at 120 ticks. A percent of 100 is not below 100, so it keeps the
                        // form open through this branch.
                        if ((updatePercent >= 0) && (updatePercent <= 100))
                        {
                            this.myUpdateForm.SetProgressTransfer(updatePercent);
                            this.updateDelayTicks = 120;
                        }
                        // The post-decrement drives the flash bar. Example: 120 becomes 119 and
                        // shows (120-119)*100/120 = 0 percent; when 1 becomes 0 it shows
                        // 120*100/120 = 100 percent. Below 0 the bar is no longer changed.
                        if (this.updateDelayTicks-- > 0)
                        {
                            this.myUpdateForm.SetProgressFlash(((120 - this.updateDelayTicks) * 100) / 120);
                        }
                    }
                }
                else
                {
                    // With the update form closed, the menu item follows the ProgramLocked
                    // setting.
                    this.updateShark2ToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
                }
                this.timerLoops++;
                // lastMouseMoveTime is advanced only when the cursor actually moved since the last
                // tick.
                if ((Cursor.Position.X != this.lastCursorPos.X) || (Cursor.Position.Y != this.lastCursorPos.Y))
                {
                    this.lastCursorPos.X = Cursor.Position.X;
                    this.lastCursorPos.Y = Cursor.Position.Y;
                    this.lastMouseMoveTime = DateTime.Now;
                }

                // The status note in the third status strip item is cleared 15 seconds after
                // lastStatusNoteTime.
                if (DateTime.Now > this.lastStatusNoteTime.AddSeconds(15.0))
                {
                    this.statusStrip1.Items[2].Text = "";
                    this.statusStrip1.Items[2].BackColor = SystemColors.Control;
                }
                // Automatic time mode is switched back on one hour after it was last turned off;
                // checkBoxTime_CheckedChanged records that time. Viewer mode is excluded.
                if ((DateTime.Now > Properties.Settings.Default.LastAutoTimeDisabled.AddHours(1.0)) && !this.IsSharkNetViewer)
                {
                    this.checkBoxTime.Checked = true;
                }
                // These display updates run on 3 of every 4 ticks and are skipped when the two low
                // bits of timerLoops are zero (for example 4, 8 and 12).
                if ((this.timerLoops & 3) != 0)
                {
                    // The X-ray display is not updated while a direct print is in progress, that
                    // is while printIFSdirect is not 0.
                    if (this.bXRAYselected && (this.printIFSdirect == 0))
                    {
                        this.UpdateXRAYDisplay();
                    }
                    this.ShowUnitLog();
                    if ((this.tabControl1.SelectedTab != null) && (this.tabControl1.SelectedTab.Name == "tabPage1"))
                    {
                        this.adjustDateTimePickers(DateTime.Now);
                        if (this.SNETDevices.Count > 0)
                        {
                            this.pictureBoxSchedule.Refresh();
                        }
                    }
                    else if ((this.tabControl1.SelectedTab != null) && (this.tabControl1.SelectedTab.Name == "tabPage5"))
                    {
                        this.SetGridCounters();
                    }
                    // The last-active time is written and saved on each of these ticks.
                    Properties.Settings.Default.SharknetLastActive = DateTime.Now;
                    Properties.Settings.Default.Save();
                }
                // Direct printing runs as a state machine. State 2 prints the IFS report once and
                // moves to 3. States from 3 upward count ticks until
                // 10, then print the wide X-ray report for unit types
                // 20 and 0x17, or return to tabPage1 for others, and reset to 0.
                if (this.printIFSdirect == 2)
                {
                    // The state moves to 3 before printing, so a print that throws is logged and
                    // not retried on later ticks.
                    this.printIFSdirect = 3;
                    if (!this.bXRAYselected)
                    {
                        DirectReportPrinter printer = new DirectReportPrinter();
                        printer.doPrint(this.IFSreportViewer.LocalReport, false);
                        printer.Dispose();
                    }
                    else if ((this.selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE) && (this.selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_XPB_DATABASE))
                    {
                        // X-ray units of the G160 and XPB database types print nothing in this
                        // state; they print the wide report once the state reaches 10.
                        DirectReportPrinter printer = new DirectReportPrinter();
                        printer.doPrint(this.xrayIFSreportViewer.LocalReport, false);
                        printer.Dispose();
                    }
                }
                else if (this.printIFSdirect >= 3)
                {
                    // The count starts at 3 and reaches 10 on the seventh tick after the tick that
                    // printed.
                    this.printIFSdirect++;
                    if (this.printIFSdirect >= 10)
                    {
                        if ((this.selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE) || (this.selectedUnitType == UnitConfiguration.UNIT_TYPE_XRAY_XPB_DATABASE))
                        {
                            DirectReportPrinter printer = new DirectReportPrinter();
                            printer.doPrint(this.reportViewerWideXray.LocalReport, true);
                            printer.Dispose();
                        }
                        else
                        {
                            // For unit types other than the G160 and XPB database types, the view
                            // returns to tabPage1 once the count is done.
                            this.tabControl1.SelectedTab = this.tabPage1;
                        }
                        this.printIFSdirect = 0;
                    }
                }
            }
            catch (Exception exc)
            {
                LogMessageToFile("timer1_Tick() : " + exc.Message);
            }
        }
        private void InsertParameterEntry(string UnitNr, string Menu_Nr, string Menu_Name, string Para_Nr, string Para_Name, string Para_Value, string orderID, int SetID)
        { }
        /// <summary>
        /// Builds the unit's parameter report in paraReportViewer and saves it to the "parameter
        /// sheets" folder as PDF and Word files. The report language, culture, software version and
        /// numbers come from the coordinator's parameter sheet data. Any failure is logged and
        /// stops the save.
        /// </summary>
        private void SaveParameterSheet(string DeviceNr, string ProjectNr, int SetID, int sharkNetNr, DateTime startTime, DateTime stopTime)
        {
            try
            {
                // Each entry holds a language name as it appears in the unit's parameter value, a
                // code used in the file name, and the culture used for the report.
                List<string[]> list = new List<string[]> { 
                    new string[] { "ENGLISH", "EN", "en-US" }, new string[] { "DEUTSCH", "DE", "de-DE" }, new string[] { "简体中文", "ZH-CN", "en-US" }, new string[] { "ไทย", "TH", "en-US" }, new string[] { "ESPAÑOL", "ES", "en-US" }, new string[] { "Русский", "RU", "ru-RU" }, new string[] { "Français", "FR", "fr-FR" }, new string[] { "polski", "PL", "en-US" }, new string[] { "תירבע", "HE", "en-US" }, new string[] { "Türkce", "TR", "en-US" }, 
                    new string[] { "Dutch", "NL", "en-US" }, new string[] { "SWEDISH", "SV", "en-US" }, new string[] { "Korean", "KO", "en-US" }, new string[] { "CESKY", "CS", "en-US" }, new string[] { "ITALIANO", "IT", "en-US" }, new string[] { "LIETUVIŲ", "LT", "en-US" }, new string[] { "HUNGARIAN", "HU", "en-US" }, new string[] { "繁體中文", "ZH-TW", "en-US" }, new string[] { "SUOMI", "FI", "en-US" }, new string[] { "SLOVENSKÝ", "SK", "en-US" }, 
                    new string[] { "український", "UK", "en-US" }, new string[] { "ΕΛΛΗΝΙΚΑ", "EL", "en-US" }, new string[] { "PORTUGUÊS", "PT", "en-US" }, new string[] { "Malaysian", "MS", "en-US" }
                 };
                // Defaults stay in effect when the parameter row is missing or its value matches
                // no name in the table.
                string toCulture = "en-US";
                int unitTableRow = this.getUnitTableRow(sharkNetNr);
                ReportViewerParameter localParameterViewer = new ReportViewerParameterNew(this);
                (localParameterViewer as ReportViewerParameterNew).IDString = this.order_id_string;
                // The viewer's empty table is filled from the coordinator's sheet data when such
                // data exists; otherwise the lookups below run on whatever rows the table already
                // holds.
                SharkNetIIDataSet.ParamSheetDataTable dataTable = (SharkNetIIDataSet.ParamSheetDataTable)localParameterViewer.GetDataTable();
                if (this._coordinator.GetParameterSheetData(unitTableRow) != null)
                {
                    this._coordinator.GetParameterSheetData(unitTableRow).FillDataTable(ref dataTable);
                }
                // Finds the first row with parameter number 0x6f, skipping rows without a number.
                // Its trimmed value is matched against the first column of the table by exact,
                // case-sensitive comparison.
                SharkNetIIDataSet.ParamSheetRow row = Enumerable.ToList<SharkNetIIDataSet.ParamSheetRow>(dataTable).Find(delegate (SharkNetIIDataSet.ParamSheetRow x) {
                    return !x.IsParaNrNull() && (x.ParaNr == 0x6f);
                });
                string languageName = "ENGLISH";
                string languageCode = "EN";
                if (row != null)
                {
                    languageName = row.ParaValue.Trim();
                    string[] languageEntry = list.Find(delegate (string[] x) {
                        return x[0] == languageName;
                    });
                    // On no match, the code and culture stay at EN and en-US.
                    if (languageEntry != null)
                    {
                        languageCode = languageEntry[1];
                        toCulture = languageEntry[2];
                    }
                }
                string versionSoftware = this._coordinator.GetVersionSoftware(unitTableRow);
                // When the coordinator has no version, the value of parameter 0xf4 with "(S2A)"
                // removed is used instead, if anything is left after trimming.
                if (versionSoftware == "N/A")
                {
                    string paramVersion = this.GetParamValue(dataTable, 0xf4).Replace("(S2A)", "").Trim();
                    if (paramVersion != string.Empty)
                    {
                        versionSoftware = paramVersion;
                    }
                }
                // The COM port of the unit is mapped to an IP address, and that address is used to
                // ask for the MAC address.
                string digiPortIPAddress = this.GetDigiPortIPAddress(this._coordinator.GetCOMport(unitTableRow));
                (localParameterViewer as ReportViewerParameterNew).IPAddress = this.GetDigiPortIPAddress(this._coordinator.GetCOMport(unitTableRow));
                (localParameterViewer as ReportViewerParameterNew).MACAddress = this.RequestMACAddress(digiPortIPAddress);
                (localParameterViewer as ReportViewerParameterNew).DeviceNr = this.GetParamValue(dataTable, (this.StrVersionToInt(versionSoftware) < 0x1050106) ? 0xf8 : 0x3b4).Trim();
                (localParameterViewer as ReportViewerParameterNew).ProjectNr = this.GetParamValue(dataTable, 0xdd).Trim();
                (localParameterViewer as ReportViewerParameterNew).ModulNr = this.GetParamValue(dataTable, 0xee).Trim();
                // The version chooses the parameter that supplies DeviceNr: StrVersionToInt values
                // below 0x1050106 read 0xf8, and others read 0x3b4.
                localParameterViewer.Culture = toCulture;
                localParameterViewer.VersionSW = versionSoftware;
                localParameterViewer.UnitNr = sharkNetNr;
                localParameterViewer.UnitName = this.SNETDevices.GetUnitName(sharkNetNr);
                localParameterViewer.StartTime = startTime;
                localParameterViewer.StopTime = stopTime;
                localParameterViewer.ReportViewer = this.paraReportViewer;
                // The report must be created before the save calls, since both save the created
                // report.
                localParameterViewer.CreateReport(false);
                // The environment variable is used as a prefix exactly as it is, with no separator
                // added before "parameter sheets". If it is not set, the null concatenates to
                // nothing and the path is relative.
                string path = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + @"parameter sheets";
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                // The file name uses the method's DeviceNr and ProjectNr arguments, not the values
                // read from the table. It has the pattern DeviceNr_ProjectNr_yyyyMMdd_HHmm_Code,
                // using the stop time and the language code found above.
                string fileName = DeviceNr + "_" + ProjectNr + "_" + stopTime.ToString("yyyyMMdd_HHmm_") + languageCode;
                localParameterViewer.SavePDF(path + @"\" + fileName + ".pdf");
                localParameterViewer.SaveWord(path + @"\" + fileName + ".docx");
            }
            catch (Exception exception)
            {
                LogMessageToFile("SaveParameterSheet() : " + exception.Message);
            }
        }
        /// <summary>
        /// Packs a version string into one int, a byte per field: character 0 and characters 2 and
        /// 3 as digits, and character 4 as a letter where 'a' is 1. Character 1 is skipped.
        /// Example: "1.51a" gives 0x01000000 + 0x050000 + 0x0100 + 1 = 0x1050101. Strings shorter
        /// than 5 characters give 0, so "N/A" sorts below any real version.
        /// </summary>
        public int StrVersionToInt(string version)
        {
            return ((version.Length >= 5) ? ((((version[0] - '0') << 0x18) + ((version[2] - '0') << 0x10)) + ((version[3] - '0') << 8)) + (version[4] - '`') : 0);
        }
        private void addNewUnitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // New units are refused once the table holds Coordinator.MAX_UNITS entries.
                if (this.SNETDevices.Count < Coordinator.MAX_UNITS)
                {
                    UnitConfigForm form = new UnitConfigForm(this, false, this.IsSharkNetViewer);
                    form.ShowDialog();
                    // The tree is rebuilt after the dialog closes, whatever its result.
                    this.FillTreeView();
                }
                else
                {
                    MessageBox.Show(SharkNet2cs.Properties.Resources.NoMoreUnitsCanBeAdded, SharkNet2cs.Properties.Resources.UnitsAddBoxCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(SharkNet2cs.Properties.Resources.UnitsDeleteBoxNotPossible + "\n" + exception.Message, SharkNet2cs.Properties.Resources.UnitsAddBoxCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                LogMessageToFile("addNewUnitToolStripMenuItem_Click()" + exception.Message);
            }
        }
        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                int selectedUnitNr = this.getSelectedUnitNr();
                // Unit numbers above 0 name a real unit, and nothing is removed unless the user
                // confirms with OK.
                if ((selectedUnitNr > 0) && (MessageBox.Show(SharkNet2cs.Properties.Resources.UnitsDeleteBox, SharkNet2cs.Properties.Resources.UnitsDeleteBoxCaption, MessageBoxButtons.OKCancel) == DialogResult.OK))
                {
                    // If any unit was active, all units are stopped before the table changes and
                    // started again afterwards.
                    bool unitsWereActive = this.numActiveUnits > 0;
                    if (unitsWereActive)
                    {
                        this.stopAllUnits();
                    }
                    // The table is saved to its text file and read back into dataGridView2, so the
                    // grid and the tree show the stored state.
                    this.SNETDevices.RemoveUnit(selectedUnitNr);
                    this.SNETDevices.Save(SharkNETDevices.FileMode.TextFile, null);
                    this.SNETDevices.Load(SharkNETDevices.FileMode.TextFile, this.dataGridView2);
                    this.FillTreeView();
                    if (unitsWereActive)
                    {
                        this.startAllUnits();
                    }
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(SharkNet2cs.Properties.Resources.UnitsDeleteBoxNotPossible + "\n" + exception.Message, SharkNet2cs.Properties.Resources.UnitsDeleteBoxCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                LogMessageToFile("deleteToolStripMenuItem_Click(): " + exception.Message);
            }
        }
        private void exitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }
        /// <summary>
        /// Sets the unit family flags, rebuilds the tab set and the parameter report for the
        /// selected tree node, then refreshes the reports and date pickers. afterSelectEventCount
        /// is 0 only on the first call, which forces the first tab build.
        /// </summary>
        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
       
            try
            {
                int selectedUnitNr = this.getSelectedUnitNr();
                // The combi TU selection and its report are reset on every selection change.
                this.CombiTUSelectedUnitID = 0;
                this.reportViewerCombiTU.Clear();
                if (selectedUnitNr > 0)
                {
                    int unitTableRow = this.getUnitTableRow(selectedUnitNr);
                    this.selectedUnitType = this.SNETDevices[unitTableRow].UnitType;
                    this.ChangeParameterReport(this.selectedUnitType);
                    // Unit types of 20 and above are X-ray units, 10
                    // up to 19 are checkweighers, and lower types are metal detectors. Tabs are
                    // rebuilt only when the unit family changes or on the first selection, tracked
                    // by afterSelectEventCount, so switching between units of one family keeps the
                    // current tab.
                    if (this.selectedUnitType >= UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
                    {
                        if (!(this.bXRAYselected && (this.afterSelectEventCount != 0)))
                        {
                            this.tabControl1.TabPages.Clear();
                            if (!this.IsSharkNetViewer)
                            {
                                this.tabControl1.TabPages.Add(this.tabPage5);
                            }
                            // X-ray units of the XIA and XPB database types get no tabPage4.
                            if ((this.selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_XIA_DATABASE) && (this.selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_XPB_DATABASE))
                            {
                                this.tabControl1.TabPages.Add(this.tabPage4);
                            }
                        }
                        // For types other than 20 and 0x17 the picture box is hidden and the event
                        // list takes over its row; for those two it is shown above the list again.
                        if ((this.selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE) && (this.selectedUnitType != UnitConfiguration.UNIT_TYPE_XRAY_XPB_DATABASE))
                        {
                            this.pictureBox5.Visible = false;
                            this.tableLayoutPanel11.SetRow(this.listViewXrayEvents, 1);
                            this.tableLayoutPanel11.SetRowSpan(this.listViewXrayEvents, 2);

                        }
                        else
                        {
                            this.pictureBox5.Visible = true;
                            this.tableLayoutPanel11.SetRow(this.listViewXrayEvents, 2);
                            this.tableLayoutPanel11.SetRowSpan(this.listViewXrayEvents, 1);
                        }
                        this.bXRAYselected = true;
                        this.bCWselected = false;
                        // The database name and image folder of the selected X-ray unit are kept
                        // for the X-ray views.
                        this.selectedXrayDB = this.SNETDevices[unitTableRow].DatabaseName.Trim();
                        this.selectedImageDirectory = this.SNETDevices[unitTableRow].ImageDirectory.Trim();
                    }
                    else if (this.selectedUnitType >= UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET)
                    {
                        // Checkweighers get only tabPage5, and no tab at all in viewer mode.
                        if (!(this.bCWselected && (this.afterSelectEventCount != 0)))
                        {
                            this.tabControl1.TabPages.Clear();
                            if (!this.IsSharkNetViewer)
                            {
                                this.tabControl1.TabPages.Add(this.tabPage5);
                            }
                        }
                        this.bCWselected = true;
                        this.bXRAYselected = false;
                        this.displayAssignedProducts(selectedUnitNr);
                    }
                    else
                    {
                        // For metal detectors the tabs are rebuilt only when coming from another
                        // family or on the first selection.
                        if ((this.bCWselected || this.bXRAYselected) || (this.afterSelectEventCount == 0))
                        {
                            this.tabControl1.TabPages.Clear();
                            if (!this.IsSharkNetViewer)
                            {
                                this.tabControl1.TabPages.Add(this.tabPage5);
                                this.tabControl1.TabPages.Add(this.tabPage7);
                            }
                            this.tabControl1.TabPages.Add(this.tabPage4);
                        }
                        this.bCWselected = false;
                        this.bXRAYselected = false;
                    }
                }
                else
                {
                    // With no unit selected, the metal tab set is built, plus tabPage15 when combi
                    // TU reporting is enabled in a combi system.
                    if (((this.bCWselected || this.bXRAYselected) || (this.afterSelectEventCount == 0)))
                    {
                        this.tabControl1.TabPages.Clear();
                        if (!this.IsSharkNetViewer)
                        {
                            this.tabControl1.TabPages.Add(this.tabPage5);
                            this.tabControl1.TabPages.Add(this.tabPage7);
                        }
                        this.tabControl1.TabPages.Add(this.tabPage4);
                        if (Properties.Settings.Default.CombiSystem && Properties.Settings.Default.CombiTUReporting)
                        {
                            this.tabControl1.TabPages.Add(this.tabPage15);
                        }
                    }
                    this.bCWselected = false;
                    this.bXRAYselected = false;
                    // selectedUnitType 0 marks that no unit is selected.
                    this.selectedUnitType = 0;
                }
                this.screenRequestType = 2;
                // Clearing LastSelectedTabPageName before updateReports is the same step every
                // refresh in this file takes.
                this.LastSelectedTabPageName = string.Empty;
                this.updateReports(false);
                if (!this.IsSharkNetViewer)
                {
                    this.SetTreeViewBitmaps(true);
                }
                this.adjustDateTimePickers(DateTime.Now);
                // In a combi system, selecting a unit clears that unit's recorded parameter
                // changes.
                if (Properties.Settings.Default.CombiSystem && (selectedUnitNr > 0))
                {
                    int unitTableRow = this.getUnitTableRow(selectedUnitNr);
                    this._coordinator.clearParameterChanges(unitTableRow);
                }
                // Incremented last, so the tab checks above still see 0 during the first
                // selection.
                this.afterSelectEventCount++;
            }
            catch (Exception exception)
            {
                LogMessageToFile("treeView1_AfterSelect() : " + exception.Message);
            }
        }
        /// <summary>
        /// Makes the thread's current and UI cultures use the date patterns, time patterns and
        /// AM/PM designators of the installed UI culture, while keeping their other settings, and
        /// applies the long time pattern to both time pickers.
        /// </summary>
        public void switchTimeFormat()
        {
            try
            {
                // The cultures are cloned because CultureInfo.Clone returns a writable copy, while
                // the current culture instances may be read-only.
                CultureInfo currentUICulture = (CultureInfo)CultureInfo.CurrentUICulture.Clone();
                CultureInfo currentCulture = (CultureInfo)CultureInfo.CurrentCulture.Clone();
                CultureInfo installedUICulture = CultureInfo.InstalledUICulture;
                currentUICulture.DateTimeFormat.ShortTimePattern = installedUICulture.DateTimeFormat.ShortTimePattern;
                currentUICulture.DateTimeFormat.LongTimePattern = installedUICulture.DateTimeFormat.LongTimePattern;
                currentUICulture.DateTimeFormat.ShortDatePattern = installedUICulture.DateTimeFormat.ShortDatePattern;
                currentUICulture.DateTimeFormat.LongDatePattern = installedUICulture.DateTimeFormat.LongDatePattern;
                currentUICulture.DateTimeFormat.AMDesignator = installedUICulture.DateTimeFormat.AMDesignator;
                currentUICulture.DateTimeFormat.PMDesignator = installedUICulture.DateTimeFormat.PMDesignator;
                currentCulture.DateTimeFormat.ShortTimePattern = installedUICulture.DateTimeFormat.ShortTimePattern;
                currentCulture.DateTimeFormat.LongTimePattern = installedUICulture.DateTimeFormat.LongTimePattern;
                currentCulture.DateTimeFormat.ShortDatePattern = installedUICulture.DateTimeFormat.ShortDatePattern;
                currentCulture.DateTimeFormat.LongDatePattern = installedUICulture.DateTimeFormat.LongDatePattern;
                currentCulture.DateTimeFormat.AMDesignator = installedUICulture.DateTimeFormat.AMDesignator;
                currentCulture.DateTimeFormat.PMDesignator = installedUICulture.DateTimeFormat.PMDesignator;
                // Only the calling thread's cultures are replaced.
                Thread.CurrentThread.CurrentCulture = currentCulture;
                Thread.CurrentThread.CurrentUICulture = currentUICulture;
                this.timePickerStart.Format = DateTimePickerFormat.Custom;
                this.timePickerStart.CustomFormat = installedUICulture.DateTimeFormat.LongTimePattern;
                this.timePickerEnd.Format = DateTimePickerFormat.Custom;
                this.timePickerEnd.CustomFormat = installedUICulture.DateTimeFormat.LongTimePattern;
            }
            catch (Exception exception)
            {
                LogMessageToFile("switchTimeFormat() : " + exception.Message);
            }
        }
        /// <summary>
        /// Joins the date from each date picker with the time from its time picker and returns true
        /// when the end is equal to or later than the start. Example: start 10:00 and end 10:00 on
        /// the same day gives true.
        /// </summary>
        private bool checkDateTimePickerValue()
        {
            DateTime time = new DateTime(this.datePickerStart.Value.Year, this.datePickerStart.Value.Month, this.datePickerStart.Value.Day, this.timePickerStart.Value.Hour, this.timePickerStart.Value.Minute, this.timePickerStart.Value.Second);
            return (new DateTime(this.datePickerEnd.Value.Year, this.datePickerEnd.Value.Month, this.datePickerEnd.Value.Day, this.timePickerEnd.Value.Hour, this.timePickerEnd.Value.Minute, this.timePickerEnd.Value.Second).CompareTo(time) >= 0);
        }
        /// <summary>
        /// In automatic time mode the reports refresh at once. In manual mode a valid range
        /// refreshes them, and an invalid range defers the check to timerDateTimePicker, which gets
        /// the sender in its Tag.
        /// </summary>
        private void datePickerStart_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (!Properties.Settings.Default.AutoTimeEnable)
                {
                    // bDateTimeAdjustOnce is set when automatic time mode is turned off and is
                    // shared by both date pickers, so only the first date change afterwards sets
                    // the time to 12:00:00 on the new day.
                    if (this.bDateTimeAdjustOnce)
                    {
                        // Assigning timePickerStart.Value raises its ValueChanged handler when the
                        // value changes, so a refresh can run before this handler's own range
                        // check.
                        this.timePickerStart.Value = new DateTime(this.datePickerStart.Value.Year, this.datePickerStart.Value.Month, this.datePickerStart.Value.Day, 12, 0, 0);
                        this.MetalTimeUnitConversion(this.timePickerStart.Value, false);
                        this.bDateTimeAdjustOnce = false;
                    }
                    if (this.checkDateTimePickerValue())
                    {
                        this.timerDateTimePicker.Stop();
                        this.LastSelectedTabPageName = string.Empty;
                        this.updateReports(false);
                    }
                    else
                    {
                        // The timer is stopped before it is started, so each invalid change
                        // restarts its interval.
                        this.timerDateTimePicker.Stop();
                        this.timerDateTimePicker.Tag = sender;
                        this.timerDateTimePicker.Start();
                    }
                }
                else
                {
                    this.LastSelectedTabPageName = string.Empty;
                    this.updateReports(false);
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("datePickerStart_ValueChanged(): " + exception.Message);
            }
        }
        /// <summary>
        /// Refreshes on a valid range; otherwise it defers through timerDateTimePicker in the same
        /// way as the date handlers, with no automatic mode check.
        /// </summary>
        private void timePickerStart_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.checkDateTimePickerValue())
                {
                    this.timerDateTimePicker.Stop();
                    this.LastSelectedTabPageName = string.Empty;
                    this.updateReports(false);
                }
                else
                {
                    this.timerDateTimePicker.Stop();
                    this.timerDateTimePicker.Tag = sender;
                    this.timerDateTimePicker.Start();
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("timePickerStart_ValueChanged(): " + exception.Message);
            }
        }
        /// <summary>
        /// Mirrors datePickerStart_ValueChanged for the end of the range; the one-time noon
        /// adjustment passes true to MetalTimeUnitConversion.
        /// </summary>
        private void datePickerEnd_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (!Properties.Settings.Default.AutoTimeEnable)
                {
                    if (this.bDateTimeAdjustOnce)
                    {
                        this.timePickerEnd.Value = new DateTime(this.datePickerEnd.Value.Year, this.datePickerEnd.Value.Month, this.datePickerEnd.Value.Day, 12, 0, 0);
                        this.MetalTimeUnitConversion(this.timePickerEnd.Value, true);
                        this.bDateTimeAdjustOnce = false;
                    }
                    if (this.checkDateTimePickerValue())
                    {
                        this.timerDateTimePicker.Stop();
                        this.LastSelectedTabPageName = string.Empty;
                        this.updateReports(false);
                    }
                    else
                    {
                        this.timerDateTimePicker.Stop();
                        this.timerDateTimePicker.Tag = sender;
                        this.timerDateTimePicker.Start();
                    }
                }
                else
                {
                    this.LastSelectedTabPageName = string.Empty;
                    this.updateReports(false);
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("datePickerEnd_ValueChanged(): " + exception.Message);
            }
        }
        /// <summary>
        /// Mirrors timePickerStart_ValueChanged for the end time.
        /// </summary>
        private void timePickerEnd_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (this.checkDateTimePickerValue())
                {
                    this.timerDateTimePicker.Stop();
                    this.LastSelectedTabPageName = string.Empty;
                    this.updateReports(false);
                }
                else
                {
                    this.timerDateTimePicker.Stop();
                    this.timerDateTimePicker.Tag = sender;
                    this.timerDateTimePicker.Start();
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("timePickerEnd_ValueChanged() : " + exception.Message);
            }
        }
        /// <summary>
        /// The interval is always saved, but the reports are refreshed only in automatic time mode.
        /// </summary>
        private void numericUpDownTime_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                Properties.Settings.Default.MetalTimeInterval = this.numericUpDownTime.Value;
                Properties.Settings.Default.Save();
                if (Properties.Settings.Default.AutoTimeEnable)
                {
                    this.LastSelectedTabPageName = string.Empty;
                    this.updateReports(true);
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("numericUpDownTime_ValueChanged() : " + exception.Message);
            }
        }
        private void checkBoxTime_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Unchecking records the time that timer1_Tick uses to turn automatic mode back on
                // after one hour.
                if (!this.checkBoxTime.Checked)
                {
                    Properties.Settings.Default.LastAutoTimeDisabled = DateTime.Now;
                }
                Properties.Settings.Default.AutoTimeEnable = this.checkBoxTime.Checked;
                Properties.Settings.Default.Save();
                // Turning automatic mode off arms the one-time noon adjustment in the date picker
                // handlers.
                this.bDateTimeAdjustOnce = !this.checkBoxTime.Checked;
                this.LastSelectedTabPageName = string.Empty;
                this.updateReports(true);
            }
            catch (Exception exception)
            {
                LogMessageToFile("checkBoxTime_CheckedChanged(): " + exception.Message);
            }
        }
        private void reportViewerEvents_Load(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Each viewer's refresh request is routed to updateReports(true). Cancel is not set, so
        /// the viewer's own refresh is not stopped.
        /// </summary>
        private void metalReportViewer_ReportRefresh(object sender, CancelEventArgs e)
        {
            try
            {
                this.updateReports(true);
            }
            catch (Exception exception)
            {
                LogMessageToFile("metalReportViewer_ReportRefresh() : " + exception.Message);
            }
        }
        private void eventReportViewer_ReportRefresh(object sender, CancelEventArgs e)
        {
            try
            {
                this.updateReports(true);
            }
            catch (Exception exception)
            {
                LogMessageToFile("eventReportViewer_ReportRefresh() : " + exception.Message);
            }
        }
        private void paraReportViewer_ReportRefresh(object sender, CancelEventArgs e)
        {
            try
            {
                this.updateReports(true);
            }
            catch (Exception exception)
            {
                LogMessageToFile("paraReportViewer_ReportRefresh() : " + exception.Message);
            }
        }
        private void aboutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                AboutBox box = new AboutBox(this, this.IsSharkNetViewer);
                box.ShowDialog();
            }
            catch (Exception exception)
            {
                LogMessageToFile("aboutToolStripMenuItem_Click(): " + exception.Message);
            }
        }
        /// <summary>
        /// Adds a software mode event entry for each active unit, using the unit's table row as its
        /// index.
        /// </summary>
        private void startStopSoftwareModeEntry(int softwareMode)
        {
            try
            {
                int count = this.SNETDevices.Count;
                for (int i = 0; i < count; i++)
                {
                    if ((this.SNETDevices[i].UnitActive & 1) != 0)
                    {
                        this._coordinator.AddSoftwareModeUnitEventEntry(softwareMode, i);
                    }
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("startStopSoftwareMode() :" + exception.Message);
            }
        }
        /// <summary>
        /// Starts every active unit by its UnitNr; does nothing in viewer mode. A failed start is
        /// logged once for the whole run, not per unit.
        /// </summary>
        private void startAllUnits()
        {
            try
            {
                if (!this.IsSharkNetViewer)
                {
                    bool allStarted = true;
                    int count = this.SNETDevices.Count;
                    for (int i = 0; i < count; i++)
                    {
                        if ((this.SNETDevices[i].UnitActive & 1) != 0)
                        {
                            int unitNr = this.SNETDevices[i].UnitNr;
                            // startSingleUnit is called before the && so that every active unit is
                            // still tried after an earlier one failed.
                            allStarted = this.startSingleUnit(unitNr) && allStarted;
                        }
                    }
                    if (!allStarted)
                    {
                        LogMessageToFile("startAllUnits() :" + SharkNet2cs.Properties.Resources.NotAllUnitsCouldBeStarted);
                    }
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("startAllUnits() :" + exception.Message);
            }
        }
        /// <summary>
        /// Stops all units before starting them, so the menu item acts as a restart.
        /// </summary>
        private void startAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                this.stopAllUnits();
                this.startAllUnits();
            }
            catch (Exception exception)
            {
                LogMessageToFile("startAllToolStripMenuItem_Click() : " + exception.Message);
            }
        }
        /// <summary>
        /// Calls StopUnit for every table row, active or not.
        /// </summary>
        private void stopAllUnits()
        {
            try
            {
                int count = this.SNETDevices.Count;
                for (int i = 0; i < count; i++)
                {
                    this._coordinator.StopUnit(i);
                }
            }
            catch (Exception exception)
            {
                LogMessageToFile("stopAllUnits() : " + exception.Message);
            }
        }
        private void stopAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                this.stopAllUnits();
            }
            catch (Exception exception)
            {
                LogMessageToFile("stopAllToolStripMenuItem_Click() : " + exception.Message);
            }
        }
        /// <summary>
        /// Adds "LIGHT" to the product name in a text. Example: "SharkNet 2 Report" becomes
        /// "SharkNet 2 LIGHT Report", and "SHARKNET 2" becomes "SHARKNET 2 LIGHT".
        /// </summary>
        private string ReplaceSHARKNET2String(string Text)
        {
            // Text that already holds the LIGHT name in any letter case is returned unchanged, so
            // applying this twice does not add a second LIGHT.
            if (Text.ToUpper().Contains("SHARKNET 2 LIGHT"))
            {
                return Text;
            }
            // The upper-case form is checked before the mixed-case one. Other spellings, such as
            // all lower case, pass through the last replacement unchanged.
            if (Text.Contains("SHARKNET 2"))
            {
                return Text.Replace("SHARKNET 2", "SHARKNET 2 LIGHT");
            }
            return Text.Replace("SharkNet 2", "SharkNet 2 LIGHT");
        }
    }
}
