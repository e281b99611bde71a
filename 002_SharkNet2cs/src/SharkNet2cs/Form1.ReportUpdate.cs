/*
 * Keeps the main window's report views, time-range pickers and toolbar label in step with the
 * selected tab and unit. Tab selection, hiding the full-screen metal form and other callers all
 * funnel into updateReports, which can first reset the pickers through adjustDateTimePickers and
 * MetalTimeUnitConversion and then rebuilds the parameter sheet or the CW display. The
 * reportUpdateInProgress flag lets tabControl1_Selected change pickers and tree selection without
 * each change starting its own report update. Report labels, batch list rows and grid column
 * formats are filled from the form's data sets and settings.
 */
using Ionic.Zip;
using Microsoft.Reporting.WinForms;
using Microsoft.Win32;
using RichTextBoxPrintCtrl;
using SharkUnits;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Management;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using ZedGraph;

#nullable disable
namespace SharkNet2cs
{
  public partial class Form1 : System.Windows.Forms.Form
  {
    /// <summary>
    /// Adds the report label parameters for whichever report tab is selected, with a separate label
    /// set for tabPage2, tabPage3, tabPage4 and tabPage6. On any other tab nothing is added. If an
    /// exception occurs it is logged, and the list keeps whatever parameters were already added.
    /// </summary>
    private void AddTranslationParameters(List<ReportParameter> paraList)
    {
      try
      {
        if (this.tabControl1.SelectedTab.Name == "tabPage2")
        {
          // A unit number above zero means a single unit is selected. In that case the unit-number
          // column label is left blank.
          int selectedUnitNr = this.getSelectedUnitNr();
          paraList.Add(new ReportParameter("txtPrintDate", MetalReport.PrintDate));
          paraList.Add(new ReportParameter("txtMetalReport", MetalReport.MetalReportTitle));
          paraList.Add(new ReportParameter("txtSharknetUnit", MetalReport.SharknetUnitNr));
          paraList.Add(new ReportParameter("txtTotalEvents", MetalReport.TotalNumberMetalEvents));
          paraList.Add(new ReportParameter("txtTimeInterval", MetalReport.TimeInterval));
          paraList.Add(new ReportParameter("txtChartHeader", MetalReport.AmplitudeMetalEventsTitle));
          paraList.Add(new ReportParameter("txtDateTime", MetalReport.DateTime));
          paraList.Add(new ReportParameter("txtAmplitude", MetalReport.Amplitude));
          paraList.Add(new ReportParameter("txtPhase", MetalReport.Phase));
          paraList.Add(new ReportParameter("txtUnitNr", selectedUnitNr > 0 ? string.Empty : MetalReport.UnitNr));
          paraList.Add(new ReportParameter("txtMetalCounter", MetalReport.MetalCounter));
          // The position label is filled only when the CombiSystem setting is on. Otherwise it is
          // an empty string.
          paraList.Add(new ReportParameter("txtPosition", !Properties.Settings.Default.CombiSystem ? string.Empty : MetalReport.Position));
          paraList.Add(new ReportParameter("txtPage", MetalReport.Page));
          paraList.Add(new ReportParameter("txtMetalID", MetalReport.MetalID));
          paraList.Add(new ReportParameter("txtProductCounter", MetalReport.ProductCounter));
          // The metal report is formatted with the user's configured language. The parameter sheet
          // on tabPage4 below uses a fixed "en-US" culture instead.
          paraList.Add(new ReportParameter("CultureInfo", Properties.Settings.Default.Language));
          paraList.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
          paraList.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
          paraList.Add(new ReportParameter("txtBatch", MetalReport.Batch));
        }
        if (this.tabControl1.SelectedTab.Name == "tabPage3")
        {
          paraList.Add(new ReportParameter("txtPrintDate", EventReport.PrintDate));
          paraList.Add(new ReportParameter("txtEventReport", EventReport.EventReportTitle));
          paraList.Add(new ReportParameter("txtSharknetUnit", EventReport.SharknetUnitNr));
          paraList.Add(new ReportParameter("txtNumberEvents", EventReport.TotalNumberOfEvents));
          paraList.Add(new ReportParameter("txtTimeInterval", EventReport.TimeInterval));
          paraList.Add(new ReportParameter("txtDateTime", EventReport.DateTime));
          paraList.Add(new ReportParameter("txtEventText", EventReport.EventText));
          paraList.Add(new ReportParameter("txtUnitNr", EventReport.UnitNr));
          paraList.Add(new ReportParameter("txtPage", EventReport.Page));
          paraList.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
          paraList.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
        }
        // Parameter sheet labels. The unit row lookup returns -1 when the selected unit has no
        // table row.
        if (this.tabControl1.SelectedTab.Name == "tabPage4")
        {
          int selectedUnitNr = this.getSelectedUnitNr();
          int unitTableRow = this.getUnitTableRow(selectedUnitNr);
          if (unitTableRow != -1)
          {
            _ = SNETDevices[unitTableRow].UnitType;
          }
          paraList.Add(new ReportParameter("txtPrintDate", ParameterReport.PrintDate));
          paraList.Add(new ReportParameter("txtParameterSheet", ParameterReport.ParameterReportTitle));
          paraList.Add(new ReportParameter("txtSharknetUnit", ParameterReport.SharknetUnitNr));
          paraList.Add(new ReportParameter("txtSettingsAt", ParameterReport.ParameterSettingsTime));
          paraList.Add(new ReportParameter("txtSoftwareVersion", ParameterReport.SoftwareVersion));
          paraList.Add(new ReportParameter("txtParameterName", ParameterReport.ParameterName));
          paraList.Add(new ReportParameter("txtParameterValue", ParameterReport.ParameterValue));
          paraList.Add(new ReportParameter("txtPage", ParameterReport.Page));
          paraList.Add(new ReportParameter("txtAllUnits", ParameterReport.AllUnits));
          paraList.Add(new ReportParameter("CultureInfo", "en-US"));
          paraList.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
          paraList.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
        }
        if (this.tabControl1.SelectedTab.Name == "tabPage6")
        {
          paraList.Add(new ReportParameter("txtPrintDate", IFSReport.PrintDate));
          paraList.Add(new ReportParameter("txtIFSReport", IFSReport.IFSReportTitle));
          paraList.Add(new ReportParameter("txtMetalDetector", IFSReport.MetalDetector));
          paraList.Add(new ReportParameter("txtSharknetUnitNr", IFSReport.SharknetUnitNr));
          paraList.Add(new ReportParameter("txtMetalEvents", IFSReport.MetalEvents));
          paraList.Add(new ReportParameter("txtTotalPVSTests", IFSReport.TotalPVSTests));
          paraList.Add(new ReportParameter("txtSuccessfullPVSTests", IFSReport.SuccessfulPVSTests));
          paraList.Add(new ReportParameter("txtFailedPVSTests", IFSReport.FailedPVSTests));
          paraList.Add(new ReportParameter("txtTotalProducts", IFSReport.TotalNumberProducts));
          paraList.Add(new ReportParameter("txtTimeInterval", IFSReport.TimeInterval));
          paraList.Add(new ReportParameter("txtDateTime", IFSReport.DateTime));
          paraList.Add(new ReportParameter("txtEventText", IFSReport.EventText));
          paraList.Add(new ReportParameter("txtUnitNr", IFSReport.UnitNr));
          paraList.Add(new ReportParameter("txtPageNr", IFSReport.Page));
          paraList.Add(new ReportParameter("txtTimePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern));
          paraList.Add(new ReportParameter("txtDatePattern", Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern));
        }
      }
      catch (Exception ex)
      {
        LogMessageToFile("AddTranslationParameters() : " + ex.Message);
      }
    }

    /// <summary>
    /// Paints a fixed 50x50 ListView group background at (10,50) with a caption above it. Where the
    /// current visual style lacks that element, only a notice text is drawn.
    /// </summary>
    public void DrawVisualStyleElementListViewGroup1(PaintEventArgs e)
    {
      try
      {
        if (VisualStyleRenderer.IsElementDefined(VisualStyleElement.ListView.Group.Normal))
        {
          new VisualStyleRenderer(VisualStyleElement.ListView.Group.Normal).DrawBackground(e.Graphics, new Rectangle(10, 50, 50, 50));
          e.Graphics.DrawString("VisualStyleElement.ListView.Group.Normal", this.Font, Brushes.Black, new Point(10, 10));
        }
        else
          e.Graphics.DrawString("This element is not defined in the current visual style.", this.Font, Brushes.Black, new Point(10, 10));
      }
      catch (Exception ex)
      {
        LogMessageToFile("DrawVisualStyleElementListViewGroup1() : " + ex.Message);
      }
    }

    /// <summary>
    /// Rebuilds the report for the current tab, or the CW display, and refreshes the toolbar unit
    /// label. The rebuild is skipped while reportUpdateInProgress is set. The label and last-unit
    /// bookkeeping still run in that case.
    /// </summary>
    private void updateReports(bool bAdjustTimePickers)
    {
      // Recorded in the log line: 0 means the failure happened during the report rebuild, and -1
      // means it happened while updating the label and tab name.
      int errorStage = 0;
      try
      {
        int selectedUnitNr = this.getSelectedUnitNr();
        if (!this.reportUpdateInProgress)
        {
          if (bAdjustTimePickers)
            this.adjustDateTimePickers(DateTime.Now.AddSeconds(1.0));
          if (!this.bCWselected && this.tabControl1.SelectedTab != null)
          {
            string name = this.tabControl1.SelectedTab.Name;
            // Only the parameter sheet tab is rebuilt here. Other non-CW tabs get no report work
            // from this method.
            if (name == "tabPage4")
            {
              int unitTableRow = this.getUnitTableRow(selectedUnitNr);
              // Old-format sheet data also drives the teach-area graph, even when a new-format
              // sheet is the one shown below.
              if (this._coordinator.GetOldParameterSheetData(unitTableRow).Count > 0)
                this.updateTeachAreaGraph(this.zedGraphControlTA);
              ReportViewerParameter reportViewerParameter;
              // New-format sheet data takes precedence. The old-format viewer and table are used
              // only when no new-format rows exist for this unit row.
              if (this._coordinator.GetParameterSheetData(unitTableRow).Count > 0)
              {
                reportViewerParameter = new ReportViewerParameterNew(this);
                (reportViewerParameter as ReportViewerParameterNew).IDString = this.order_id_string;
                SharkNetIIDataSet.ParamSheetDataTable paramSheetTable = (SharkNetIIDataSet.ParamSheetDataTable) reportViewerParameter.GetDataTable();
                this._coordinator.GetParameterSheetData(unitTableRow).FillDataTable(ref paramSheetTable);
              }
              else
              {
                reportViewerParameter = new ReportViewerParameterOld(this);
                SharkNetIIDataSet.ParameterDataTable parameterTable = (SharkNetIIDataSet.ParameterDataTable) reportViewerParameter.GetDataTable();
                this._coordinator.GetOldParameterSheetData(unitTableRow).FillDataTable(ref parameterTable);
              }
              // ParameterDataSet holds the shown sheet, which buttonParaSave_Click writes.
              this.ParameterDataSet.Clear();
              this.ParameterDataSet.Merge(reportViewerParameter.GetDataTable());
              reportViewerParameter.VersionSW = this._coordinator.GetVersionSoftware(unitTableRow);
              reportViewerParameter.UnitNr = selectedUnitNr;
              reportViewerParameter.UnitName = this.SNETDevices.GetUnitName(selectedUnitNr);
              // The parameter sheet is a snapshot, so its start and stop times are both the
              // present moment.
              reportViewerParameter.StartTime = DateTime.Now;
              reportViewerParameter.StopTime = DateTime.Now;
              reportViewerParameter.ReportViewer = this.paraReportViewer;
              reportViewerParameter.CreateReport(true);
            }
          }
          else if (this.bCWselected && (!this.checkBoxDisplayHold.Checked || this.lastReportUnitNr != selectedUnitNr))
            this.UpdateCWDisplay(true);
          // Cleared only when an update actually ran. A call made during reportUpdateInProgress
          // leaves the pending flag as it was.
          this.reportUpdatePending = false;
        }
        errorStage = -1;
        if (selectedUnitNr > 0)
        {
          string unitName = this.SNETDevices.GetUnitName(selectedUnitNr);
          this.toolStripLabel1.Text = string.Format("{0} {1} - {2}", Properties.Resources.SharkNetUnit, selectedUnitNr, unitName.Trim());
        }
        else
          this.toolStripLabel1.Text = Properties.Resources.AllUnitsSelected;
        // Remembered so the next call can tell whether the unit changed, which the CW hold check
        // depends on.
        this.lastReportUnitNr = selectedUnitNr;
        if (this.tabControl1.SelectedTab != null)
          this.LastSelectedTabPageName = this.tabControl1.SelectedTab.Name;
      }
      catch (Exception ex)
      {
        // Error logging is throttled. An exception is logged only if its message differs from the
        // last one, or more than a second has passed since the last logged error. Example: the
        // same message arriving 0.4 s after the last entry is dropped.
        DateTime dateTime = this.LastErrorDateTime.AddSeconds(1.0);
        if (!(this.lastErrorMessage != ex.Message) && !(dateTime < DateTime.Now))
          return;
        this.lastErrorMessage = ex.Message;
        this.LastErrorDateTime = DateTime.Now;
        LogMessageToFile(" updateReports(" + errorStage.ToString() + ") : " + ex.Message);
      }
    }

    /// <summary>
    /// When the metal full-screen form becomes hidden, the reports are refreshed with the time
    /// pickers reset. Other senders are ignored, and so is the form becoming visible.
    /// </summary>
    private void MfsForm_VisibleChanged(object sender, EventArgs e)
    {
      try
      {
        if (!(sender is MetalFullScreenForm) || (sender as MetalFullScreenForm).Visible)
          return;
        this.updateReports(true);
      }
      catch (Exception ex)
      {
        LogMessageToFile("MfsForm_VisibleChanged() : " + ex.Message);
      }
    }

    /// <summary>
    /// Lists the eleven tab pages whose content depends on the time range. adjustDateTimePickers
    /// uses this to decide whether the picker controls are enabled.
    /// </summary>
    private bool isTimedTabPage(TabPage tp)
    {
      return tp == this.tabPage1 || tp == this.tabPage2 || tp == this.tabPage3 || tp == this.tabPage4 || tp == this.tabPage6 || tp == this.tabPage8 || tp == this.tabPage9 || tp == this.tabPage10 || tp == this.tabPage13 || tp == this.tabPage16 || tp == this.tabPage17;
    }

    /// <summary>
    /// Sets either the start pickers or the end pickers to currentTime shifted by the
    /// MetalTimeInterval setting. Start pickers move back in time and end pickers move forward. The
    /// unit comes from MetalTimeUnit, matched against English, German and French names.
    /// </summary>
    private void MetalTimeUnitConversion(DateTime currentTime, bool bStartPicker)
    {
      try
      {
        // Any unit text beginning with "Min" counts as minutes.
        if (Properties.Settings.Default.MetalTimeUnit.StartsWith("Min"))
        {
          if (bStartPicker)
          {
            this.timePickerStart.Value = currentTime.AddMinutes(-(double) Properties.Settings.Default.MetalTimeInterval);
            this.datePickerStart.Value = currentTime.AddMinutes(-(double) Properties.Settings.Default.MetalTimeInterval);
          }
          else
          {
            this.timePickerEnd.Value = currentTime.AddMinutes((double) Properties.Settings.Default.MetalTimeInterval);
            this.datePickerEnd.Value = currentTime.AddMinutes((double) Properties.Settings.Default.MetalTimeInterval);
          }
        }
        else if (Properties.Settings.Default.MetalTimeUnit == "Hours" || Properties.Settings.Default.MetalTimeUnit == "Stunden" || Properties.Settings.Default.MetalTimeUnit == "Heures")
        {
          if (bStartPicker)
          {
            this.timePickerStart.Value = currentTime.AddHours(-(double) Properties.Settings.Default.MetalTimeInterval);
            this.datePickerStart.Value = currentTime.AddHours(-(double) Properties.Settings.Default.MetalTimeInterval);
          }
          else
          {
            this.timePickerEnd.Value = currentTime.AddHours((double) Properties.Settings.Default.MetalTimeInterval);
            this.datePickerEnd.Value = currentTime.AddHours((double) Properties.Settings.Default.MetalTimeInterval);
          }
        }
        else if (Properties.Settings.Default.MetalTimeUnit == "Days" || Properties.Settings.Default.MetalTimeUnit == "Tage" || Properties.Settings.Default.MetalTimeUnit == "Jours")
        {
          if (bStartPicker)
          {
            this.timePickerStart.Value = currentTime.AddDays(-(double) Properties.Settings.Default.MetalTimeInterval);
            this.datePickerStart.Value = currentTime.AddDays(-(double) Properties.Settings.Default.MetalTimeInterval);
          }
          else
          {
            this.timePickerEnd.Value = currentTime.AddDays((double) Properties.Settings.Default.MetalTimeInterval);
            this.datePickerEnd.Value = currentTime.AddDays((double) Properties.Settings.Default.MetalTimeInterval);
          }
        }
        else if (Properties.Settings.Default.MetalTimeUnit == "Weeks" || Properties.Settings.Default.MetalTimeUnit == "Wochen" || Properties.Settings.Default.MetalTimeUnit == "Semaines")
        {
          // Weeks are converted to days. For example, an interval of 2 moves the start back 14
          // days.
          if (bStartPicker)
          {
            this.timePickerStart.Value = currentTime.AddDays(-(double) Properties.Settings.Default.MetalTimeInterval * 7.0);
            this.datePickerStart.Value = currentTime.AddDays(-(double) Properties.Settings.Default.MetalTimeInterval * 7.0);
          }
          else
          {
            this.timePickerEnd.Value = currentTime.AddDays((double) Properties.Settings.Default.MetalTimeInterval * 7.0);
            this.datePickerEnd.Value = currentTime.AddDays((double) Properties.Settings.Default.MetalTimeInterval * 7.0);
          }
        }
        else if (bStartPicker)
        {
          this.timePickerStart.Value = currentTime.AddMonths(-(int) Properties.Settings.Default.MetalTimeInterval);
          this.datePickerStart.Value = currentTime.AddMonths(-(int) Properties.Settings.Default.MetalTimeInterval);
        }
        else
        {
          this.timePickerEnd.Value = currentTime.AddMonths((int) Properties.Settings.Default.MetalTimeInterval);
          this.datePickerEnd.Value = currentTime.AddMonths((int) Properties.Settings.Default.MetalTimeInterval);
        }
      }
      catch (Exception ex)
      {
        LogMessageToFile("MetalTimeUnitConversion() : " + ex.Message);
      }
    }

    /// <summary>
    /// Sets the time range and enables the controls that fit the current tab and the auto-time
    /// mode.
    /// </summary>
    private void adjustDateTimePickers(DateTime currentTime)
    {
      try
      {
        // The value-changed handlers are detached so the programmatic changes below do not run
        // them. The finally block reattaches them even when an exception occurs.
        this.timePickerEnd.ValueChanged -= new EventHandler(this.timePickerEnd_ValueChanged);
        this.datePickerEnd.ValueChanged -= new EventHandler(this.datePickerEnd_ValueChanged);
        this.timePickerStart.ValueChanged -= new EventHandler(this.timePickerStart_ValueChanged);
        this.datePickerStart.ValueChanged -= new EventHandler(this.datePickerStart_ValueChanged);
        // In auto-time mode the range ends at currentTime and starts one configured interval
        // earlier. The end is also stored in Tag.
        if (Properties.Settings.Default.AutoTimeEnable)
        {
          this.MetalTimeUnitConversion(currentTime, true);
          this.timePickerEnd.Value = currentTime;
          this.timePickerEnd.Tag = currentTime;
          this.datePickerEnd.Value = currentTime;
          this.datePickerEnd.Tag = currentTime;
        }
        else if (this.datePickerStart.Value >= this.datePickerEnd.Value && this.timePickerStart.Value >= this.timePickerEnd.Value)
        {
          this.timePickerEnd.Value = DateTime.Now;
          this.datePickerEnd.Value = DateTime.Now;
        }
        bool timedPage = this.isTimedTabPage(this.tabControl1.SelectedTab);
        // The parameter sheet tab uses only an end time, so its start pickers stay disabled.
        bool startPickersUsed = timedPage && this.tabControl1.SelectedTab != this.tabPage4;
        // Manual pickers are usable only when auto time is off. The interval controls further down
        // are usable only when it is on, so exactly one set is active on a timed tab.
        this.datePickerStart.Enabled = !Properties.Settings.Default.AutoTimeEnable & startPickersUsed;
        this.timePickerStart.Enabled = !Properties.Settings.Default.AutoTimeEnable & startPickersUsed;
        this.datePickerEnd.Enabled = !Properties.Settings.Default.AutoTimeEnable & timedPage;
        this.timePickerEnd.Enabled = !Properties.Settings.Default.AutoTimeEnable & timedPage;
        if (!this.IsSharkNetViewer)
          this.checkBoxTime.Enabled = timedPage;
        this.numericUpDownTime.Enabled = Properties.Settings.Default.AutoTimeEnable & timedPage;
        this.comboBoxTime.Enabled = Properties.Settings.Default.AutoTimeEnable & timedPage;
      }
      catch (Exception ex)
      {
        LogMessageToFile("AdjustDateTimePickers() : " + ex.Message);
      }
      finally
      {
        this.timePickerEnd.ValueChanged += new EventHandler(this.timePickerEnd_ValueChanged);
        this.datePickerEnd.ValueChanged += new EventHandler(this.datePickerEnd_ValueChanged);
        this.timePickerStart.ValueChanged += new EventHandler(this.timePickerStart_ValueChanged);
        this.datePickerStart.ValueChanged += new EventHandler(this.datePickerStart_ValueChanged);
      }
    }

    /// <summary>
    /// A non-default markerDateTime means a jump to a marked time and unit is pending. Such a jump
    /// is applied only on tabs other than tabPage4 and tabPage6. On those two tabs the marker is
    /// kept for a later tab change.
    /// </summary>
    private void tabControl1_Selected(object sender, TabControlEventArgs e)
    {
      try
      {
        if (this.markerDateTime != new DateTime())
        {
          // This flag suppresses report rebuilds while the pickers and tree selection are changed
          // below. The single update happens after the flag is cleared.
          this.reportUpdateInProgress = true;
          if (this.tabControl1.SelectedTab != this.tabPage4 && this.tabControl1.SelectedTab != this.tabPage6)
          {
            if (!Properties.Settings.Default.AutoTimeEnable)
            {
              this.timePickerEnd.Value = this.markerDateTime;
              this.datePickerEnd.Value = this.markerDateTime;
            }
            else
              this.adjustDateTimePickers(DateTime.Now);
            // For markerUnitId, -1 means no unit jump, 0 selects the root node for all units, and
            // any other value searches the tree for that unit. The marker is consumed once used.
            if (this.markerUnitId != -1)
            {
              if (this.markerUnitId == 0)
                this.treeView1.SelectedNode = this.treeView1.Nodes[0];
              else
                this.setNodeByUnitId(this.treeView1.Nodes[0], this.markerUnitId);
              this.markerUnitId = -1;
            }
            this.markerDateTime = new DateTime();
          }
          this.reportUpdateInProgress = false;
          this.setDateTimePickerValidValue();
          // The pickers are not adjusted here, so the marker time just applied is kept.
          this.updateReports(false);
        }
        else
        {
          this.setDateTimePickerValidValue();
          this.updateReports(true);
        }
        int selectedUnitNr = this.getSelectedUnitNr();
        if (selectedUnitNr > 0)
        {
          int unitTableRow = this.getUnitTableRow(selectedUnitNr);
          this._coordinator.clearUnitBitmap(unitTableRow);
          // After the unit's bitmap is cleared, screenRequestType is set to 2.
          this.screenRequestType = 2;
          // Parameter transfer and the teach-area graph apply only to SHARK2 Ethernet units. Even
          // for those units, the buttons stay disabled while the program is locked.
          if (this.selectedUnitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET)
          {
            this.zedGraphControlTA.Visible = true;
            this.buttonParaTransfer.Enabled = !Properties.Settings.Default.ProgramLocked;
            this.button13.Enabled = !Properties.Settings.Default.ProgramLocked;
          }
          else
          {
            this.zedGraphControlTA.Visible = false;
            this.buttonParaTransfer.Enabled = false;
            this.button13.Enabled = false;
          }
        }
        if (!this.bCWselected)
          return;
        this.UpdateCWDisplay(true);
      }
      catch (Exception ex)
      {
        LogMessageToFile("tabControl1_Selected() " + Properties.Resources.LogException + ex.Message);
      }
    }

    private void UpdateCWCharts(bool bUpdateBatches)
    {
    }

    /// <summary>
    /// Fills the batch list from the CW data set. Row 0 is skipped, so a table with one row or none
    /// leaves the list empty.
    /// </summary>
    private void FillBatchesListView()
    {
      try
      {
        this.listViewBatches.Items.Clear();
        if (this.cWDataSet.Batches.Count <= 1)
          return;
        for (int index = 1; index < this.cWDataSet.Batches.Count; ++index)
        {
          ListViewItem listViewItem = new ListViewItem();
          // DataRow fields return DBNull rather than null, so the coalesce rarely applies. A
          // DBNull or empty batch number gives an empty string and falls back to BatchIndex below.
          object batchLabel = this.cWDataSet.Batches.Rows[index]["BatchNumber"] ?? this.cWDataSet.Batches.Rows[index]["BatchIndex"];
          if (batchLabel.ToString() == string.Empty)
            batchLabel = this.cWDataSet.Batches.Rows[index]["BatchIndex"];
          listViewItem.Text = batchLabel.ToString();
          listViewItem.SubItems.Add(this.cWDataSet.Batches.Rows[index]["DateTimeStart"].ToString());
          listViewItem.SubItems.Add(this.cWDataSet.Batches.Rows[index]["DateTimeEnd"].ToString());
          listViewItem.SubItems.Add(this.cWDataSet.Batches.Rows[index]["ProductNr"].ToString());
          listViewItem.SubItems.Add(this.cWDataSet.Batches.Rows[index]["BatchSize"].ToString());
          listViewItem.SubItems.Add(this.cWDataSet.Batches.Rows[index]["UnitNr"].ToString());
          listViewItem.SubItems.Add(this.cWDataSet.Batches.Rows[index]["ProductName"].ToString());
          this.listViewBatches.Items.Add(listViewItem);
        }
        // The first batch is selected. The batch report is built only when the batches tab is the
        // one showing.
        this.listViewBatches.Items[0].Selected = true;
        if (this.tabControlCW.SelectedTab != this.tabPageBatches)
          return;
        this.UpdateBatchReport(this.richTextBoxBatch, this.cWDataSet, this.getSelectedUnitNr(), false);
      }
      catch (Exception ex)
      {
        LogMessageToFile("FillBatchesListView() : " + ex.Message);
      }
    }

    /// <summary>
    /// Replaces the batch number shown in the CW grid with the number of the selected batch when
    /// that number is not empty. It also triggers one grid reload when row index 999 of a 1000-row
    /// grid is painted.
    /// </summary>
    private void dataGridViewCW_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
    {
      if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && this.dataGridViewCW.Columns[e.ColumnIndex].Name == "DataGridViewColumnBatchNumber")
      {
        string batchNumber = this.cWDataSet.Batches.Rows[this.selectedBatchRow]["BatchNumber"].ToString() ?? string.Empty;
        if (batchNumber != string.Empty && e.Value.ToString() != this.cWDataSet.Batches.Rows[this.selectedBatchRow]["BatchNumber"].ToString())
        {
          this.dataGridViewCW[e.ColumnIndex, e.RowIndex].ValueType = typeof (string);
          this.dataGridViewCW[e.ColumnIndex, e.RowIndex].Value = batchNumber;
        }
      }
      // GridViewReloaded makes sure repainting that last row does not trigger UpdateCWDataGridView
      // again.
      if (e.RowIndex != 999 || this.dataGridViewCW.Rows.Count != 1000 || this.GridViewReloaded)
        return;
      this.GridViewReloaded = true;
      this.UpdateCWDataGridView();
    }

    /// <summary>
    /// Binds a named grid column to a data property and applies its value type, culture and format
    /// string. Null values display as empty text and cells are left-aligned. Example: a Format of
    /// "N2" with a German culture shows 1234.5 as 1.234,50.
    /// </summary>
    private void SetColumnSettings(
      DataGridView grid,
      string ColumnName,
      string DataPropertyName,
      Type ValueType,
      CultureInfo culture,
      string Format)
    {
      grid.Columns[ColumnName].DataPropertyName = DataPropertyName;
      grid.Columns[ColumnName].ValueType = ValueType;
      grid.Columns[ColumnName].DefaultCellStyle.FormatProvider = culture;
      grid.Columns[ColumnName].DefaultCellStyle.Format = Format;
      grid.Columns[ColumnName].DefaultCellStyle.NullValue = "";
      grid.Columns[ColumnName].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
    }
  }
}
