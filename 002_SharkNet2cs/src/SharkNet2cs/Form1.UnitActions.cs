/*
 * Event handlers of the main window that turn mouse, keyboard and menu actions into commands for
 * the connected units, and that print, save and chart the reports. Most unit commands first turn
 * the unit number selected in the tree into a row index with getUnitTableRow and pass that row to
 * _coordinator, and they stay silent when no unit is selected or the program is locked.
 * Right-clicking a list row stores it in ListVItem, and the context menu items later consume it in
 * switchTabControl to move the time pickers and tree selection to that event. Backup, restore and
 * the all-units switch only write flags into Settings.Default; backup and restore then close the
 * application with the restart flags set, so the work happens after the restart. A change to the
 * amplitude filter restarts timerReportUpdate, which fires once and then rebuilds the reports.
 */
using Ionic.Zip;
using Microsoft.Reporting.WinForms;
using SharkNet2cs.Properties;
using SharkUnits;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics.Eventing.Reader;
using System.Drawing;
using System.Drawing.Text;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Runtime.Remoting.Contexts;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using ZedGraph;

namespace SharkNet2cs
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// A double-click inside the fixed rectangle x 424–456, y 156–223 of the screen image (the
        /// status hint calls it the Plus key) sends mIncPlusDec to the selected unit, but only
        /// while Ctrl is held, a unit is selected and the program is not locked. Without Ctrl it
        /// shows a yellow hint in the third status strip field and records when that hint appeared.
        /// </summary>
        private void pictureBoxS2Screen_DoubleClick(object sender, EventArgs e)
        {
            Point pt;
            int keyCode = 0;
            pt = pictureBoxS2Screen.PointToClient(Cursor.Position);
            if (pt.X >= 424 && pt.X <= 456 && pt.Y >= 156 && pt.Y <= 223)
            {
                if ((Control.ModifierKeys & Keys.Control) == Keys.Control)
                {
                    int unitId = getSelectedUnitNr();
                    if (unitId > 0 && !Settings.Default.ProgramLocked)
                    {
                        int rowIdx = getUnitTableRow(unitId);
                        keyCode = (int)MyMenuState.mIncPlusDec;
                        _coordinator.setKeyPressed(rowIdx, keyCode);
                    }
                }
                else
                {
                    statusStrip1.Items[2].Text = "CTRL Doubleclick Plus for +/-";
                    statusStrip1.Items[2].BackColor = Color.Yellow;
                    lastStatusNoteTime = DateTime.Now;
                }
            }
            // Focus goes back to the tab control so its KeyDown and KeyPress handlers get the next
            // keys. keyCode is still 0 whenever no command was sent, whether the click was outside
            // the rectangle, Ctrl was missing or no unit was selected. In each of those cases the
            // double-click is also handled as an ordinary click.
            tabControl1.Select();
            if (keyCode == 0) pictureBoxS2Screen_Click(sender, e); //keyCode == 0 : simulate a normal mouseclick
        }

        /// <summary>
        /// lastControlAllUnits holds the previous checkbox state, so restartShark2 is requested
        /// only on a change from unchecked to checked on a combi system. Unchecking never requests
        /// it. The new state is saved to the settings at once, and the yellow background marks the
        /// all-units mode as active.
        /// </summary>
        private void checkBoxAllUnits_CheckedChanged(object sender, EventArgs e)
        {
            if (Settings.Default.CombiSystem && !lastControlAllUnits && checkBoxAllUnits.Checked)
            {
                restartShark2 = true;
            }
            Settings.Default.AllUnitsControl = checkBoxAllUnits.Checked;
            Settings.Default.Save();
            if (checkBoxAllUnits.Checked)
                checkBoxAllUnits.BackColor = Color.Yellow;
            else
                checkBoxAllUnits.BackColor = Color.Transparent;
            lastControlAllUnits = checkBoxAllUnits.Checked;
        }

        /// <summary>
        /// Centres the label by giving it a left margin of half the width left over beyond a
        /// 320-pixel block. For example, a 500-pixel strip gives a margin of (500 − 320) / 2 = 90.
        /// A strip narrower than 320 pixels gets a margin of 0 instead of a negative one.
        /// </summary>
        private void toolStrip2Buttons_SizeChanged(object sender, EventArgs e)
        {
            int lMargin = (toolStrip2Buttons.Size.Width - 320) / 2;
            if (lMargin < 0) lMargin = 0;
            toolStripLabel1.Margin = new Padding(lMargin, 1, 0, 2);
        }

        /// <summary>
        /// The tool strip and menu entries below reuse existing button and menu handlers, so their
        /// behaviour changes together with those handlers. Note that button 7 is routed to
        /// button4_Click.
        /// </summary>
        private void toolStripButton5_Click(object sender, EventArgs e)
            => button5_Click(sender, e);

        private void toolStripButton6_Click(object sender, EventArgs e)
            => button6_Click(sender, e);

        private void toolStripButton7_Click(object sender, EventArgs e)
            => button4_Click(sender, e);

        private void toolStripButton8_Click(object sender, EventArgs e)
            => configureToolStripMenuItem_Click_1(sender, e);

        private void optionsNewUnitToolStripMenuItem_Click(object sender, EventArgs e)
            => addNewUnitToolStripMenuItem_Click(sender, e);

        /// <summary>
        /// Prints the metal report. The save button is disabled while the print dialog is open, and
        /// the finally block turns it back on even if printing throws.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            try
            {
                button2.Enabled = false;
                metalReportViewer.PrintDialog();
            }
            finally
            {
                button2.Enabled = true;
            }
        }

        /// <summary>
        /// In WinForms, a column width of -2 sizes each column to fit its header text, and the last
        /// column is stretched to fill the remaining width.
        /// </summary>
        private void ResizeListViewColumns(ListView lv)
        {
            foreach (ColumnHeader ch in lv.Columns)
            {
                ch.Width = -2;
            }
        }

        private void listView2_Resize(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Saves the metal report and disables the print button while the save dialog is open. A
        /// warning is shown only when saveReport returns false.
        /// </summary>
        private void button2_Click_1(object sender, EventArgs e)
        {
            try
            {
                button1.Enabled = false;
                if (!saveReport(metalReportViewer))
                {
                    MessageBox.Show(Resources.DocumentNotSaved, Resources.SaveReport, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
            }
            finally
            {
                button1.Enabled = true;
            }
        }

        /// <summary>
        /// Asks for a target file and renders the given viewer's local report to PDF or Excel. The
        /// method returns false only when an exception is thrown. A cancelled dialog still returns
        /// true, so the callers show no warning for it.
        /// </summary>
        private bool saveReport(ReportViewer report)
        {
            byte[] bytes;
            Warning[] warnings;
            string[] streamids;
            string mimeType;
            string encoding;
            string extension;

            try
            {
                // A viewer named "metalReportViewer" gives a file name such as
                // METAL_20240131_142500; every other viewer gets the EVENTS_ prefix with the same
                // timestamp format.
                string fName = (report.Name == "metalReportViewer") ? "METAL_" + DateTime.Now.ToString("yyyyMMdd_HHmmss") : "EVENTS_" + DateTime.Now.ToString("yyyyMMdd_HHmmss");
                SaveFileDialog sfd = new SaveFileDialog();
                sfd.FileName = fName;
                sfd.OverwritePrompt = true;
                sfd.Filter = "PDF-File (*.pdf)|*.pdf|Excel Worksheets (*.xls)|*.xls";
                // The environment variable is joined directly to "Logs", so its value needs a
                // trailing path separator for the dialog to open in a Logs subfolder.
                sfd.InitialDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
                sfd.RestoreDirectory = true;

                if (sfd.ShowDialog() == DialogResult.OK && sfd.CheckPathExists && !sfd.CheckFileExists)
                {
                    // The first filter entry (FilterIndex 1) is PDF; any other index renders
                    // Excel.
                    string renderFormat = (sfd.FilterIndex == 1) ? "PDF" : "Excel";
                    bytes = report.LocalReport.Render(renderFormat, null, out mimeType, out encoding, out extension, out streamids, out warnings);

                    using FileStream fs = new FileStream(sfd.FileName, FileMode.Create);
                    fs.Write(bytes, 0, bytes.Length);
                    fs.Close();
                }
            }
            catch
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Redraws a ZedGraph control as a scatter of red circles with vertical error bars, both
        /// built from the same point list. The X axis is a date axis that spans exactly the start
        /// and end pickers. Each date picker supplies the day and its matching time picker supplies
        /// the time of day, so the two controls together form one timestamp.
        /// </summary>
        private void fillDiagramm(ZedGraph.ZedGraphControl zGControl, PointPairList pointlist)
        {
            ZedGraph.GraphPane myPane = zGControl.GraphPane;
            myPane.CurveList.Clear();
            myPane.Legend.IsVisible = false;
            myPane.Title.Text = Resources.AmplitudeMetalGraph;
            myPane.XAxis.Title.Text = "";
            myPane.YAxis.Title.Text = "mV";
            myPane.XAxis.Type = ZedGraph.AxisType.Date;
            // The tick labels follow the current thread culture's short date pattern plus its long
            // time pattern.
            myPane.XAxis.Scale.Format = Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern;
            myPane.XAxis.Scale.MinorUnit = ZedGraph.DateUnit.Minute;
            myPane.XAxis.Scale.MajorUnit = ZedGraph.DateUnit.Minute;
            // The steps count the unit, minutes: one hour and one day.
            myPane.XAxis.Scale.MinorStep = 60;
            myPane.XAxis.Scale.MajorStep = 1440;
            myPane.XAxis.Scale.Min = new ZedGraph.XDate(datePickerStart.Value.Year, datePickerStart.Value.Month, datePickerStart.Value.Day, timePickerStart.Value.Hour, timePickerStart.Value.Minute, timePickerStart.Value.Second);
            myPane.XAxis.Scale.Max = new ZedGraph.XDate(datePickerEnd.Value.Year, datePickerEnd.Value.Month, datePickerEnd.Value.Day, timePickerEnd.Value.Hour, timePickerEnd.Value.Minute, timePickerEnd.Value.Second);
            // The Y range is automatic with ticks every 50 mV and labels every 100 mV. The X range
            // is fixed by the pickers instead.
            myPane.YAxis.Scale.MinAuto = true;
            myPane.YAxis.Scale.MaxAuto = true;
            myPane.YAxis.Scale.MinorStep = 50;
            myPane.YAxis.Scale.MajorStep = 100;

            // The error bar item draws the bars only, with no symbol. The circles come from a
            // second curve that uses the same points with its connecting line hidden.
            ZedGraph.ErrorBarItem myErrorBar = myPane.AddErrorBar("", pointlist, Color.Red);
            myErrorBar.Bar.PenWidth = 2;
            myErrorBar.Bar.Symbol.Type = ZedGraph.SymbolType.None;
            ZedGraph.LineItem myCurve = myPane.AddCurve("", pointlist, Color.Red);
            myCurve.Line.IsVisible = false;
            myCurve.Symbol.Type = ZedGraph.SymbolType.Circle;
            myCurve.Symbol.Fill = new ZedGraph.Fill(Color.Red, Color.Red, Color.Red);
            myCurve.Symbol.Size = 10;
            // AxisChange recalculates the automatic Y scale for the new curves, and it must run
            // before Refresh so the new data is drawn within the right range.
            zGControl.AxisChange();
            zGControl.Refresh();
        }

        /// <summary>
        /// Splits the list width into Columns.Count + 1 shares. Column 1 gets 2.5 shares, column 2
        /// half a share and every other column one share, and each column also loses an equal part
        /// of a 20-pixel reserve. With 4 columns and a width of 500, the reserve per column is 5,
        /// so column 1 gets 250 − 5 = 245, column 2 gets 50 − 5 = 45, and columns 0 and 3 get 100 −
        /// 5 = 95 each. The total is 480, which leaves room for the border.
        /// </summary>
        private void listView3_Resize(object sender, EventArgs e)
        {
            int widthReserve = 20 / listView3.Columns.Count;
            foreach (ColumnHeader ch in listView3.Columns)
            {
                switch (ch.Index)
                {
                    case 1:
                        ch.Width = (listView3.Width * 5 / ((listView3.Columns.Count + 1) * 2)) - widthReserve;
                        break;
                    case 2:
                        ch.Width = (listView3.Width / ((listView3.Columns.Count + 1) * 2)) - widthReserve;
                        break;
                    default:
                        ch.Width = listView3.Width / (listView3.Columns.Count + 1) - widthReserve;
                        break;
                }
            }
        }

        /// <summary>
        /// Same pattern as button1_Click, applied to the event report: the event save button is
        /// disabled while the print dialog is open.
        /// </summary>
        private void button10_Click(object sender, EventArgs e)
        {
            try
            {
                button9.Enabled = false;
                eventReportViewer.PrintDialog();
            }
            finally
            {
                button9.Enabled = true;
            }
        }

        /// <summary>
        /// Same pattern as button2_Click_1, applied to the event report.
        /// </summary>
        private void button9_Click(object sender, EventArgs e)
        {
            try
            {
                button10.Enabled = false;
                if (!saveReport(eventReportViewer))
                {
                    MessageBox.Show(Resources.DocumentNotSaved, Resources.SaveReport, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
            }
            finally
            {
                button10.Enabled = true;
            }
        }

        /// <summary>
        /// A right-click on a selected row keeps that row in ListVItem for the context menu, and
        /// the menu opens at the click point converted to screen coordinates. A click with no
        /// selection does nothing and leaves any earlier ListVItem in place.
        /// </summary>
        private void listView2_MouseClick(object sender, MouseEventArgs e)
        {
            if ((sender as ListView).SelectedItems.Count != 0 && e.Button == MouseButtons.Right)
            {
                ListVItem = (sender as ListView).SelectedItems[0];
                Point pos = (sender as ListView).PointToScreen(new Point(e.X, e.Y));
                contextMenuListView.Show(pos);
            }
        }

        /// <summary>
        /// In combi reporting mode, column 8 of the selected row gives the board mode and column 3
        /// gives the unit ID. The report is built and its tab shown only when column 8 parses to a
        /// value above 0. TryParse writes 0 on failure, so the -1 start value never survives. When
        /// combi reporting is off, the stored unit ID is reset to 0.
        /// </summary>
        private void listView2_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            if (Settings.Default.CombiTUReporting)
            {
                if ((sender as ListView).SelectedItems.Count != 0)
                {
                    int cMode = -1;
                    int.TryParse(listView2.SelectedItems[0].SubItems[8].Text, out cMode);
                    if (cMode > 0)
                    {
                        int.TryParse(listView2.SelectedItems[0].SubItems[3].Text, out CombiTUSelectedUnitID);
                        UpdateCombiTUReport(cMode);
                        tabControl1.SelectedTab = tabPage15;
                    }
                }
            }
            else
            {
                CombiTUSelectedUnitID = 0;
            }
        }

        private void UpdateCombiTUReport(int boardID)
        {


        }

        /// <summary>
        /// Both context menu items run the same jump to the row's event and differ only in which
        /// tab index they open.
        /// </summary>
        private void toolStripMenuItem1_Click(object sender, EventArgs e)
        {
            switchTabControl(3);

        }

        private void toolStripMenuItem2_Click(object sender, EventArgs e)
        {
            switchTabControl(4);
        }

        /// <summary>
        /// Moves the report time window and the tree selection to the event of the right-clicked
        /// row, then opens the given tab. It needs both a stored list row and a selected tree node;
        /// rows from any list other than listView2 or listView3 are ignored.
        /// </summary>
        private void switchTabControl(int TabControlIndex)
        {
            if (ListVItem != null)
            {
                TreeNode uNode = treeView1.SelectedNode;
                if (uNode != null)
                {
                    int unitId = 0;
                    // The unit number sits in column 4 in listView2 but in column 2 in listView3.
                    // The event time is taken from the row's first column text.
                    if (ListVItem.ListView == listView2) unitId = Convert.ToInt16(ListVItem.SubItems[4].Text);
                    else if (ListVItem.ListView == listView3) unitId = Convert.ToInt16(ListVItem.SubItems[2].Text);
                    else return;
                    // The flag stays set while the pickers and the tree selection change and is
                    // cleared before the tab switch.
                    reportUpdateInProgress = true;
                    DateTime eDate = Convert.ToDateTime(ListVItem.Text);
                    // markerDateTime keeps the end of the time window as it was before the jump,
                    // so it must be captured before the pickers are changed.
                    markerDateTime = new DateTime(datePickerEnd.Value.Year, datePickerEnd.Value.Month, datePickerEnd.Value.Day, timePickerEnd.Value.Hour, timePickerEnd.Value.Minute, timePickerEnd.Value.Second);
                    // With automatic time enabled, adjustDateTimePickers places the window around
                    // the event time. Otherwise only the end pickers move to the event time and
                    // the start stays where it was.
                    if (Settings.Default.AutoTimeEnable) adjustDateTimePickers(eDate);
                    else
                    {
                        datePickerEnd.Value = eDate;
                        timePickerEnd.Value = eDate;
                    }
                    // The row is consumed here, so a later menu action without a new right-click
                    // does nothing.
                    ListVItem = null;
                    // When no single unit is selected, markerUnitId takes the selected node's tag;
                    // otherwise it is set to -1.
                    if (getSelectedUnitNr() == 0) markerUnitId = Convert.ToInt16(uNode.Tag);
                    else markerUnitId = -1;
                    setNodeByUnitId(uNode, unitId);
                    reportUpdateInProgress = false;
                    tabControl1.SelectedIndex = TabControlIndex;
                }
            }
        }

        private void listView3_MouseClick(object sender, MouseEventArgs e)
        {
            if ((sender as ListView).SelectedItems.Count != 0 && e.Button == MouseButtons.Right)
            {
                ListVItem = (sender as ListView).SelectedItems[0];
                Point pos = (sender as ListView).PointToScreen(new Point(e.X, e.Y));
                contextMenuListView.Show(pos);
            }
        }

        /// <summary>
        /// Selects the tree node whose tag equals UnitId, searching only the direct children of the
        /// top-level ancestor of the given node. If the node already matches, the selection is left
        /// alone. If no child matches, the top-level node itself ends up selected.
        /// </summary>
        private void setNodeByUnitId(TreeNode node, int UnitId)
        {
            if (Convert.ToInt16(node.Tag) != UnitId)
            {
                while (node.Level > 0) node = node.Parent;
                foreach (TreeNode childNode in node.Nodes)
                {
                    if (Convert.ToInt16(childNode.Tag) == UnitId)
                    {
                        node = childNode;
                        break;
                    }
                }
                treeView1.SelectedNode = node;
            }
        }

        private void listView2_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Returns the header texts of listView2 in column order. A list without columns gives an
        /// empty list.
        /// </summary>
        public List<string> GetListView2Column()
        {
            List<string> returnValue = new List<string>();
            for (int i = 0; i < listView2.Columns.Count; i++)
            {
                returnValue.Add(listView2.Columns[i].Text);
            }
            return returnValue;
        }

        private void listView3_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Sends a firmware image from an .ldr file to the units, but only after the password
        /// dialog (opened in mode 4 for the selected unit) reports a validated password.
        /// </summary>
        private void updateShark2ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            PasswordDialog pwd = new PasswordDialog(this, 4, getSelectedUnitNr());
            if (pwd.ShowDialog() == DialogResult.OK)
            {
                if (pwd.pwdValidated)
                {
                    string filePath = string.Empty;
                    OpenFileDialog openFileDialog1 = new OpenFileDialog();
                    openFileDialog1.Filter = "ldr file (*.ldr)|*.ldr";
                    openFileDialog1.RestoreDirectory = true;
                    openFileDialog1.InitialDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY");
                    openFileDialog1.Multiselect = false;

                    if (openFileDialog1.ShowDialog() == DialogResult.OK)
                    {
                        filePath = openFileDialog1.FileName;
                        try
                        {
                            using FileStream fs = File.OpenRead(filePath);
                            // The whole file is read into ldrImage, and a Crc16 checksum over all
                            // of its bytes is passed with it to each update start.
                            ldrImage = new byte[fs.Length];
                            fs.Read(ldrImage, 0, ldrImage.Length);
                            fs.Close();
                            Crc16 ccitt16 = new Crc16();
                            ushort ldrCrc = ccitt16.ComputeChecksum(ldrImage);
                            int unitCounter = 0;
                            int unitId = getSelectedUnitNr();

                            // A unit chosen both in the tree and in the password dialog gets the
                            // update alone; otherwise every known device is tried, only units
                            // that accepted it are counted, and the update window tracks them all.
                            if (unitId > 0 && pwd.selectedUnit > 0)
                            {
                                int rowIdx = getUnitTableRow(unitId);
                                if (_coordinator.startFirmwareUpdate(rowIdx, ldrImage, ldrCrc)) unitCounter++;
                            }
                            else
                            {
                                unitId = 0;
                                for (int i = 0; i < SNETDevices.Count; i++)
                                {
                                    int snId = SNETDevices[i].UnitNr;
                                    int rowIdx = getUnitTableRow(snId);
                                    if (_coordinator.startFirmwareUpdate(rowIdx, ldrImage, ldrCrc)) unitCounter++;
                                }
                            }
                            // The update window opens only when at least one unit accepted the
                            // image. The window title names the single unit or says that all units
                            // are updated, and unitId 0 tells the window to track all of them.
                            if (unitCounter > 0)
                            {
                                myUpdateForm = new UpdateForm();
                                myUpdateForm.Text = unitId > 0 ? string.Format(Resources.FirmwareUpdateSingle, unitId) : Resources.FirmwareUpdateAll;
                                myUpdateForm.sharkNetNr = unitId;
                                updateDelayTicks = 120;     // the flash bar runs even when the transfer ends within a tick
                                myUpdateForm.Show();
                            }
                            else
                            {
                                MessageBox.Show(Resources.UpdateNotStarted, Resources.FirmwareUpdate, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            }
                        }
                        catch (Exception err)
                        {
                            // A failure while reading the file or starting the updates is only
                            // logged; no message box is shown.
                            LogMessageToFile("updateShark2ToolStripMenuItem_Click() : " + err.Message);
                        }

                    }
                }
                else
                {
                    MessageBox.Show(Resources.InvalidPassword, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            pwd = null;
        }

        /// <summary>
        /// Both buttons rebuild the reports right away through the same call.
        /// </summary>
        private void button4_Click_1(object sender, EventArgs e)
        {
            updateReports(true);
        }

        private void button5_Click_1(object sender, EventArgs e)
        {
            updateReports(true);
        }

        /// <summary>
        /// Shows, as a tooltip, the time that the pointer's X position stands for inside
        /// noteRectangle, mapping the rectangle's width linearly onto the picker window. With a
        /// window from 08:00 to 10:00 and a rectangle 200 pixels wide, an offset of 50 gives 08:00
        /// + 50 × 2 h / 200 = 08:30. The Y position only decides whether the pointer is inside the
        /// rectangle.
        /// </summary>
        private void pictureBoxSchedule_MouseMove(object sender, MouseEventArgs e)
        {
            // Move events at the same position as the previous one are skipped, so the tooltip is
            // not rebuilt and shown again without need.
            if (e.X != lastPicMoveX || e.Y != lastPicMoveY)
            {
                lastPicMoveX = e.X;
                lastPicMoveY = e.Y;
                DateTime timeStart = new DateTime(datePickerStart.Value.Year, datePickerStart.Value.Month, datePickerStart.Value.Day, timePickerStart.Value.Hour, timePickerStart.Value.Minute, timePickerStart.Value.Second);
                DateTime timeEnd = new DateTime(datePickerEnd.Value.Year, datePickerEnd.Value.Month, datePickerEnd.Value.Day, timePickerEnd.Value.Hour, timePickerEnd.Value.Minute, timePickerEnd.Value.Second);
                long delta = timeEnd.Ticks - timeStart.Ticks;
                if (e.X >= noteRectangle.Left && e.X <= noteRectangle.Right && e.Y >= noteRectangle.Top && e.Y <= noteRectangle.Bottom)
                {
                    int offsetX = e.X - noteRectangle.Left;
                    long result = timeStart.Ticks + (offsetX * delta / (noteRectangle.Right - noteRectangle.Left));
                    DateTime r = new DateTime(result);
                    string s = r.ToString();
                    // The tooltip sits 8 pixels right of and 16 pixels above the pointer. Near the
                    // top edge its Y position is clamped to 0.
                    int x = e.X + 8;
                    int y = e.Y - 16;
                    if (y < 0) y = 0;
                    toolTipButtons.Show(s, pictureBoxSchedule, new Point(x, y));
                }
                else toolTipButtons.Hide(pictureBoxSchedule);
            }
        }

        private void pictureBoxSchedule_MouseLeave(object sender, EventArgs e)
        {
            toolTipButtons.Hide(pictureBoxSchedule);
        }

        /// <summary>
        /// A synthetic move event at the current cursor position makes the tooltip appear on entry,
        /// without waiting for the first real move.
        /// </summary>
        private void pictureBoxSchedule_MouseEnter(object sender, EventArgs e)
        {
            Point pos = pictureBoxSchedule.PointToClient(Cursor.Position);
            pictureBoxSchedule_MouseMove(sender, new MouseEventArgs(MouseButtons.None, 0, pos.X, pos.Y, 0));
        }

        /// <summary>
        /// Leaving either list removes every tooltip that was set on toolTipProduct.
        /// </summary>
        private void listView2_MouseLeave(object sender, EventArgs e)
        {
            toolTipProduct.RemoveAll();
        }

        private void listView3_MouseLeave(object sender, EventArgs e)
        {
            toolTipProduct.RemoveAll();
        }

        private void timerIFSPrint_Tick(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Rebuilds the parameter report for a unit type. Shark1 Ethernet and RS485 units use the
        /// Parameter report with ParameterDataSet; every other type uses the parameter sheet report
        /// with SharkNetIIDataSet. Each data source name must match the dataset name inside its
        /// embedded report definition. Reset runs first so that the previous report definition and
        /// its data sources are dropped before the new ones are attached.
        /// </summary>
        private void ChangeParameterReport(int UnitType)
        {
            paraReportViewer.Reset();
            ReportDataSource ds = new ReportDataSource();
            if (UnitType == UnitConfiguration.UNIT_TYPE_SHARK1_ETHERNET || UnitType == UnitConfiguration.UNIT_TYPE_SHARK1_RS485)
            {
                ds.Name = "SharkNetIIDataSet_Parameter";
                ds.Value = ParameterBindingSource;
            }
            else
            {
                ds.Name = "ParamSheetDataSet1";
                ds.Value = paramSheetBindingSource;

            }
            paraReportViewer.LocalReport.DataSources.Clear();
            paraReportViewer.LocalReport.DataSources.Add(ds);
            if (UnitType == UnitConfiguration.UNIT_TYPE_SHARK1_ETHERNET || UnitType == UnitConfiguration.UNIT_TYPE_SHARK1_RS485) // Master / SlaveW
            {
                paraReportViewer.LocalReport.ReportEmbeddedResource = "SharkNet2cs.ParameterReport-en.rdlc";
                ParameterBindingSource.DataSource = ParameterDataSet;
            }
            else
            {
                paraReportViewer.LocalReport.ReportEmbeddedResource = "SharkNet2cs.ParSheetReport-en.rdlc";
                paramSheetBindingSource.DataSource = SharkNetIIDataSet;
            }
        }

        /// <summary>
        /// True only for a string that consists wholly of one or more digits. An empty string, a
        /// sign or a decimal point gives false.
        /// </summary>
        private bool IsNumeric(string txt)
        {
            Regex rg = new Regex(@"^\d+$");
            Match mt = rg.Match(txt);
            return mt.Success;
        }

        private void AutoPrintAllReports(DateTime startTime, DateTime stopTime)
        {
        }

        /// <summary>
        /// Each reset acts on the selected unit only; with no unit selected (unit number 0) nothing
        /// is sent. The all-units variants below need no selection.
        /// </summary>
        private void resetMetalCounterToolStripMenuItem_Click(object sender, EventArgs e)
        {
            int unitId = getSelectedUnitNr();
            if (unitId > 0)
            {
                int rowIdx = getUnitTableRow(unitId);
                _coordinator.ResetMetalCounter(rowIdx);
            }

        }

        private void resetProductCounterToolStripMenuItem_Click(object sender, EventArgs e)
        {
            int unitId = getSelectedUnitNr();
            if (unitId > 0)
            {
                int rowIdx = getUnitTableRow(unitId);
                _coordinator.ResetProductCounter(rowIdx);
            }
        }

        private void resetAllMetalCountersToolStripMenuItem_Click(object sender, EventArgs e)
        {
            _coordinator.ResetMetalCounterAllUnits();
        }

        private void resetAllProductCountersToolStripMenuItem_Click(object sender, EventArgs e)
        {
            _coordinator.ResetProductCounterAllUnits();
        }

        /// <summary>
        /// After the user confirms, the backup request is saved to the settings before
        /// Application.Exit, so it is still on disk when the application starts again.
        /// forcedAppClose and bRestartApplication are set before the exit so the close path can see
        /// them.
        /// </summary>
        private void backupToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                if (MessageBox.Show(Resources.RestartBackupDB, Resources.ApplicationCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) == DialogResult.OK)
                {
                    Settings.Default.BackupDatabase = true;
                    Settings.Default.Save();
                    forcedAppClose = true;
                    bRestartApplication = true;
                    Application.Exit();

                }
            }
            catch (Exception err)
            {
                MessageBox.Show(err.Message, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void SaveUnitsXml()
        {
        }

        private void CopyUnitsXml()
        {
        }

        private void newToolStripMenuItem_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Accepts a backup zip only if it holds both a .mdf and a .ldf entry whose names end with
        /// the expected database file names, wherever they sit in the archive. The zip path is
        /// saved to the settings and the application restarts; the restore itself is not done in
        /// this handler.
        /// </summary>
        private void restoreToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            try
            {
                OpenFileDialog openFileDialog1 = new OpenFileDialog();
                openFileDialog1.Filter = "zip file (*.zip)|*.zip";
                openFileDialog1.RestoreDirectory = true;
                openFileDialog1.InitialDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Backup";
                openFileDialog1.Multiselect = false;

                if (openFileDialog1.ShowDialog() == DialogResult.OK)
                {
                    string filePath = openFileDialog1.FileName;
                    bool mdfIn = false;
                    bool logIn = false;

                    // The archive is opened only to read its entry names and is closed again
                    // before the confirmation dialog appears.
                    using (ZipFile zip = ZipFile.Read(filePath))
                    {
                        foreach (ZipEntry entry in zip)
                        {
                            if (!logIn) logIn = entry.FileName.EndsWith("SharkNetII_log.ldf");
                            if (!mdfIn) mdfIn = entry.FileName.EndsWith("SharkNetII.mdf");
                        }
                    }
                    if (mdfIn & logIn)
                    {
                        if (MessageBox.Show(Resources.RestartRestoreDB, Resources.ApplicationCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) == DialogResult.OK)
                        {
                            Settings.Default.RestoreZipName = openFileDialog1.FileName;
                            Settings.Default.Save();
                            forcedAppClose = true;
                            bRestartApplication = true;
                            Application.Exit();

                        }
                    }
                    else
                    {
                        MessageBox.Show(string.Format(Resources.BadZipDB, filePath), Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
            }
            catch (Exception err)
            {
                MessageBox.Show(err.Message, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Saves the new amplitude filter and restarts the report timer. Each step of the control
        /// restarts the full interval, so the reports are rebuilt once after the value stops
        /// changing rather than on every step. Print and save are re-enabled only if the current
        /// metal report can print.
        /// </summary>
        private void numericUpFilterAmpMV_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                button1.Enabled = false;
                button2.Enabled = false;
                Settings.Default.FilterMetalAmplitude = Convert.ToInt32(numericUpFilterAmpMV.Value);
                Settings.Default.Save();
                timerReportUpdate.Enabled = false;
                timerReportUpdate.Enabled = true; //https://www.codeproject.com/Tips/1011820/Restart-Timer-Interval-from-the-Start
            }
            finally
            {
                button1.Enabled = metalReportViewer.CurrentStatus.CanPrint;
                button2.Enabled = metalReportViewer.CurrentStatus.CanPrint;
            }
        }

        /// <summary>
        /// The timer switches itself off before updating, so it runs as a one-shot until the filter
        /// changes again.
        /// </summary>
        private void timerReportUpdate_Tick(object sender, EventArgs e)
        {
            timerReportUpdate.Enabled = false;
            updateReports(true);
        }

        /// <summary>
        /// On the remote screen tab, letters, digits, underscore, space, +, - and / are sent to the
        /// selected unit in upper case, with bit 16 set. For example, 'a' becomes 'A' = 0x41 and is
        /// sent as 0x10041. Other characters are dropped.
        /// </summary>
        private void tabControl1_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (tabControl1.SelectedTab.Name == "tabPage7")
            {
                int unitId = getSelectedUnitNr();
                if (unitId > 0 && !Settings.Default.ProgramLocked)
                {
                    int rowIdx = getUnitTableRow(unitId);
                    string globalKeys = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789_ +-/";
                    char kc = char.ToUpper(e.KeyChar);
                    if (globalKeys.Contains(kc)) _coordinator.setKeyPressed(rowIdx, (Convert.ToInt32(kc) | 0x10000));
                }
            }
        }

        // Mono takes a menu's mnemonic letter (File, Options, About) without Alt; on the remote screen the letters
        // belong to the unit (tabControl1_KeyPress).
        protected override bool ProcessMnemonic(char charCode)
        {
            // Returning false reports the mnemonic as unhandled, so without Alt the character goes
            // on to tabControl1_KeyPress. With Alt held, or on any other tab, the menus get it as
            // usual.
            if (tabControl1.Focused && tabControl1.SelectedTab == tabPage7 && (ModifierKeys & Keys.Alt) == 0)
                return false;
            return base.ProcessMnemonic(charCode);
        }

        /// <summary>
        /// Sends navigation and function keys to the selected unit while the remote screen tab is
        /// shown. Up and Right share one command, and so do Down and Left. Delete sends the same
        /// command as a Ctrl double-click on the Plus key. F1 to F4 send single bits, from 0x10
        /// down to 0x02. e.Handled is set only for keys that were mapped to a command.
        /// </summary>
        private void tabControl1_KeyDown(object sender, KeyEventArgs e)
        {
            if (tabControl1.SelectedTab.Name == "tabPage7")
            {
                int unitId = getSelectedUnitNr();
                if (unitId > 0 && !Settings.Default.ProgramLocked)
                {
                    int rowIdx = getUnitTableRow(unitId);
                    switch (e.KeyCode)
                    {
                        case Keys.Enter:
                            _coordinator.setKeyPressed(rowIdx, 0x8000); e.Handled = true;
                            break;
                        case Keys.Escape:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mNone); e.Handled = true;
                            break;
                        case Keys.F5:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mResetRef); e.Handled = true;
                            break;
                        case Keys.Up:
                        case Keys.Right:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mNext); e.Handled = true;
                            break;
                        case Keys.Down:
                        case Keys.Left:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mCheckNext); e.Handled = true;
                            break;
                        case Keys.PageUp:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mIncrement); e.Handled = true;
                            break;
                        case Keys.PageDown:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mDecrement); e.Handled = true;
                            break;
                        case Keys.Delete:
                            _coordinator.setKeyPressed(rowIdx, (int)MyMenuState.mIncPlusDec); e.Handled = true;
                            break;
                        case Keys.F1:
                            _coordinator.setKeyPressed(rowIdx, 0x10); e.Handled = true;
                            break;
                        case Keys.F2:
                            _coordinator.setKeyPressed(rowIdx, 0x08); e.Handled = true;
                            break;
                        case Keys.F3:
                            _coordinator.setKeyPressed(rowIdx, 0x04); e.Handled = true;
                            break;
                        case Keys.F4:
                            _coordinator.setKeyPressed(rowIdx, 0x02); e.Handled = true;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Draws the teach area as a smoothed closed curve from 128 values unpacked from the unit's
        /// old parameter sheet. Any exception while building the graph is logged and the previous
        /// drawing stays cleared.
        /// </summary>
        private void updateTeachAreaGraph(ZedGraph.ZedGraphControl zgc)
        {
            try
            {
                ZedGraph.GraphPane myPane = zgc.GraphPane;
                myPane.GraphObjList.Clear();
                myPane.CurveList.Clear();

                myPane.Legend.IsVisible = false;
                myPane.Title.Text = "Teach Area";
                myPane.XAxis.Title.Text = "mV @ TOL. X = 1.0";
                myPane.YAxis.Title.Text = "mV @ TOL. Y = 1.0";

                int[] taList = new int[128];

                ZedGraph.RadarPointList pointList = new ZedGraph.RadarPointList();

                int oldMagXY = 0;
                int unitId = getSelectedUnitNr();
                int rowIdx = getUnitTableRow(unitId);
                for (int idx = 0; idx < _coordinator.GetOldParameterSheetData(rowIdx).Count; idx++)
                {
                    OldParameterData p = _coordinator.GetOldParameterSheetData(rowIdx)[idx];
                    int index = p.ParaIndex;

                    if (index == 1036) // magnetisationXorY
                    {
                        oldMagXY = p.ParaValue;
                    }
                    // Parameters 1088 to 1151 each pack two 16-bit values: the low half goes to an
                    // even slot and the high half to the next odd slot. For example, index 1090
                    // with value 0x00C80064 fills slot 4 with 100 and slot 5 with 200. A value of
                    // 0 or below is replaced by the most recent value of parameter 1036, copied
                    // into both halves. This works only if 1036 comes earlier in the list; entries
                    // before it use 0.
                    if (index >= 1088 && index < 1152)
                    {
                        int tai = (index - 1088) * 2;
                        int taValue = p.ParaValue;
                        if (taValue <= 0) taValue = oldMagXY | (oldMagXY << 16);
                        taList[tai] = taValue & 0xffff;
                        taList[tai + 1] = taValue >> 16;
                    }
                }

                // The slots are read backwards with an offset of 95. i = 127 reads slot 94, i = 33
                // reads slot 0 and i = 0 reads slot 95. This sets which slot lands on the first
                // angle of the radar list and the direction in which the curve runs around it.
                // Each value becomes a radius at evenly spaced angles.
                for (int i = 127; i >= 0; i--)
                {
                    int j = taList[(i + 95) & 127];
                    pointList.Add(j, 1);
                }
                ZedGraph.LineItem myCurve = myPane.AddCurve("Data", pointList, Color.Navy, ZedGraph.SymbolType.Circle);
                myCurve.Line.IsSmooth = true;
                myCurve.Line.SmoothTension = 0.6F;
                myCurve.Line.Width = 2F;
                zgc.AxisChange();
                zgc.Refresh();
            }
            catch (Exception err)
            {
                LogMessageToFile("updateTeachAreaGraph() : " + err.Message);
            }

        }
    }
}
