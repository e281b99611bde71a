/*
 * Event handlers for the main window: they persist user choices to the application settings, keep
 * controls in step with those settings, and run shutdown, lock and unlock, parameter sheets, the
 * tray icon and clicks on the unit screen image. The filter and time handlers all follow one path:
 * store the control's value in Settings.Default, call Save, then call updateReports(true).
 * EnableDisableControls reads ProgramLocked and the filter and batch settings back into the
 * controls, and the lock and configuration handlers call it after changing settings. Unit numbers
 * from getSelectedUnitNr are turned into device-table rows with getUnitTableRow before any
 * _coordinator call. The report viewers' rendering events share reportUpdateInProgress and
 * lastReportRenderTime, and printIFSdirect carries a print request from button4 to the
 * rendering-complete handlers.
 */
using Microsoft.Reporting.WinForms;
using RichTextBoxPrintCtrl;
using SharkNet2cs.Properties;
using SharkUnits;
using static SharkUnits.Coordinator;
using System;
using System.ComponentModel;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Management;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Windows.Forms;

namespace SharkNet2cs
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// Runs on every close, including Application.Exit. The three timers are stopped before the
		/// prompt so they cannot tick while it is open. When forcedAppClose is set, the prompt is
		/// skipped and OK is assumed. An exception thrown before e.Cancel is set is only logged, so
		/// the close goes ahead with the timers off.
		/// </summary>
		private void Form1_FormClosing(object sender, FormClosingEventArgs e)
		{
			try
			{
				this.timer1.Enabled = false;
				this.timerViewer.Enabled = false;
				this.timerDBCheck.Enabled = false;
				DialogResult dialogResult = forcedAppClose ? DialogResult.OK : MessageBox.Show(ReplaceSHARKNET2String(Resources.DoYouReallyWantToExitTheSharkNetApplication), "SHARKNET 2 LIGHT", MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
				if (dialogResult == DialogResult.OK)
				{
					SharkNet2cs.Properties.Settings.Default.SharknetLastActive = DateTime.Now;
					SharkNet2cs.Properties.Settings.Default.Save();
					// The device count is read once. StopUnit takes the 0-based table index i, not
					// a unit number, so every row is stopped whatever unit numbers the rows hold.
					int count = this.SNETDevices.Count;
					for (int i = 0; i < count; i++)
					{
						this._coordinator.StopUnit(i);
					}
					LogMessageToFile("<- Sharknet2 stopped.");
					// A viewer instance writes no software-stop entry or shutdown operating state.
					// Only the full instance records them.
					if (!this.IsSharkNetViewer)
					{
						this.startStopSoftwareModeEntry(SOFTWARE_STOP);
						this.InsertOpStateByShutDown();
					}
				}
				else
				{
					// Cancelling keeps the window open and restores the timers by mode: a viewer
					// runs only timerViewer, and the full program runs timer1 and timerDBCheck.
					e.Cancel = true;
					this.timer1.Enabled = !this.IsSharkNetViewer;
					this.timerViewer.Enabled = this.IsSharkNetViewer;
					this.timerDBCheck.Enabled = !this.IsSharkNetViewer;
				}
				// The secondary form is closed only when the close goes ahead.
				if (!e.Cancel && this.mfsForm != null)
				{
					this.mfsForm.Close();
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("Form1_FormClosing() : " + ex.Message);
			}
		}

		/// <summary>
		/// The viewer's own refresh is passed to updateReports(true), the same call the filter
		/// handlers make.
		/// </summary>
		private void IFSreportViewer_ReportRefresh(object sender, CancelEventArgs e)
		{
			try
			{
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("IFSreportViewer_ReportRefresh() : " + ex.Message);
			}
		}

		/// <summary>
		/// Picks the target tab from bCWselected: tabPage8 when it is set, tabPage4 otherwise.
		/// </summary>
		private void button6_Click(object sender, EventArgs e)
		{
			try
			{
				if (!this.bCWselected)
				{
					this.tabControl1.SelectedTab = this.tabPage4;
				}
				else
				{
					this.tabControl1.SelectedTab = this.tabPage8;
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("button6_Click() : " + ex.Message);
			}
		}

		/// <summary>
		/// When bCWselected is clear, this switches to tabPage13 if bXRAYselected is set and to
		/// tabPage6 otherwise. For tabPage6 it first clears the IFS product filter box. It then
		/// sets printIFSdirect to 1, and the IFS, X-ray and wide X-ray rendering-complete handlers
		/// move that value to 2. When bCWselected is set, it opens ProductReportForm with the
		/// current start and end pickers instead.
		/// </summary>
		private void button4_Click(object sender, EventArgs e)
		{
			try
			{
				if (!this.bCWselected)
				{
					this.tabControl1.SelectedTab = (this.bXRAYselected ? this.tabPage13 : this.tabPage6);
					if (this.tabControl1.SelectedTab == this.tabPage6)
					{
						this.checkBoxIFSProdFilter.Checked = false;
					}
					this.printIFSdirect = 1;
				}
				else
				{
					ProductReportForm productReportForm = new ProductReportForm(this.timePickerStart.Value, this.timePickerEnd.Value);
					if (productReportForm.ShowDialog() == DialogResult.OK)
					{
						// The product report is saved only on OK, and the form's bAllCheckweighers
						// flag decides its scope.
						this.SelectAndSaveProductReport(productReportForm.bAllCheckweighers);
					}
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("button4_Click(): " + ex.Message);
			}
		}

		/// <summary>
		/// Rebuilds the tree first, then copies settings into the controls. Each menu item and
		/// button set here follows !ProgramLocked, so locking disables configuration, database
		/// backup, restore and new, the unit updates, the parameter transfer and most toolbar
		/// buttons together. A check box set to the value it already has raises no CheckedChanged.
		/// A different value runs the handlers below, which save the setting again and call
		/// updateReports(true).
		/// </summary>
		private void EnableDisableControls()
		{
			try
			{
				this.FillTreeView();
				this.configurationToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton1.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton2.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton3.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton4.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton6.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton7.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.toolStripButton8.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				// The lock picture is the second visible sign of the lock state; button5_Click
				// also sets it directly.
				this.pictureBox2.Image = (SharkNet2cs.Properties.Settings.Default.ProgramLocked ? Resources.closed_lock : Resources.shark_unit);
				this.configurationToolStripMenuItem1.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.optionsNewUnitToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.checkBoxOther.Checked = SharkNet2cs.Properties.Settings.Default.FilterOther;
				this.checkBoxError.Checked = SharkNet2cs.Properties.Settings.Default.FilterError;
				this.checkBoxParameter.Checked = SharkNet2cs.Properties.Settings.Default.FilterParameter;
				this.checkBoxProduct.Checked = SharkNet2cs.Properties.Settings.Default.FilterProduct;
				this.checkBoxPVS.Checked = SharkNet2cs.Properties.Settings.Default.FilterPVS;
				this.checkBoxActions.Checked = SharkNet2cs.Properties.Settings.Default.FilterActions;
				this.checkBoxMetal.Checked = SharkNet2cs.Properties.Settings.Default.FilterMetal;
				this.checkBoxAllUnits.Checked = SharkNet2cs.Properties.Settings.Default.AllUnitsControl;
				// The all-units box is shown only in a combi system, but its checked state is
				// still loaded from AllUnitsControl.
				this.checkBoxAllUnits.Visible = SharkNet2cs.Properties.Settings.Default.CombiSystem;
				// This box is inverted: checked means ShowAllBatches is false.
				this.checkBoxBatchReport.Checked = !SharkNet2cs.Properties.Settings.Default.ShowAllBatches;
				this.checkBox1.Checked = SharkNet2cs.Properties.Settings.Default.AutoBatchByCountCW;
				// NumericUpDown.Value throws ArgumentOutOfRangeException for a value outside its
				// Minimum..Maximum. The catch below then logs it, and every control after this
				// line keeps its previous state.
				this.numericUpDown1.Value = (decimal)SharkNet2cs.Properties.Settings.Default.MaxBatchSizeCW;
				this.numericUpDown1.Enabled = SharkNet2cs.Properties.Settings.Default.AutoBatchByCountCW;
				this.checkBox2.Checked = SharkNet2cs.Properties.Settings.Default.AutoBatchByTimeCW;
				this.numericUpDown2.Value = (decimal)SharkNet2cs.Properties.Settings.Default.MaxBatchTimeCW;
				this.numericUpDown2.Enabled = SharkNet2cs.Properties.Settings.Default.AutoBatchByTimeCW;
				this.numericUpDownStatisticsProdFilter.Enabled = SharkNet2cs.Properties.Settings.Default.FilterStatisticsProductEnabled;
				this.numericUpDownFilterMetalProduct.Enabled = SharkNet2cs.Properties.Settings.Default.FilterMetalProductEnabled;
				this.numericUpDown3.Enabled = SharkNet2cs.Properties.Settings.Default.FilterUnitEventsProductEnabled;
				this.numericUpDownIFSProdFilter.Enabled = SharkNet2cs.Properties.Settings.Default.FilterIFSProductEnabled;
				this.databaseToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.backupToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.restoreToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
                this.newToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;

                this.updateShark2ToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.resetSHARK2ToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.presetProductNamesToolStripMenuItem.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.buttonParaTransfer.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
				this.button13.Enabled = !SharkNet2cs.Properties.Settings.Default.ProgramLocked;
			}
			catch (Exception ex)
			{
				LogMessageToFile("EnableDisableControls() : " + ex.Message);
			}
		}

		/// <summary>
		/// Toggles the program lock. Unlocking asks for a password through PasswordDialog in mode 1
		/// for the selected unit. Locking asks for nothing. Every path that does not throw ends
		/// with Save and EnableDisableControls, so the controls always match the stored flag.
		/// </summary>
		private void button5_Click(object sender, EventArgs e)
		{
			try
			{
				if (SharkNet2cs.Properties.Settings.Default.ProgramLocked)
				{
					PasswordDialog passwordDialog = new PasswordDialog(this, 1, this.getSelectedUnitNr());
					if (passwordDialog.ShowDialog() == DialogResult.OK)
					{
						// A LockHash of 0 unlocks even when the password was not validated. A
						// wrong password, or cancelling the dialog, leaves the program locked.
						if (passwordDialog.pwdValidated || SharkNet2cs.Properties.Settings.Default.LockHash == 0L)
						{
							MessageBox.Show(Resources.ProtectionDisabled, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
							SharkNet2cs.Properties.Settings.Default.ProgramLocked = false;
							this.pictureBox2.Image = Resources.shark_unit;
						}
						else
						{
							MessageBox.Show(Resources.InvalidPassword, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						}
					}
					passwordDialog = null;
				}
				else
				{
					string text = Resources.ProtectionEnabled;
					MessageBoxIcon icon = MessageBoxIcon.Asterisk;
					// With LockHash 0 the lock is still applied, but the message gains the warning
					// text and the exclamation icon.
					if (SharkNet2cs.Properties.Settings.Default.LockHash == 0L)
					{
						text = text + "\n" + Resources.WarnNoPwdSetup;
						icon = MessageBoxIcon.Exclamation;
					}
					MessageBox.Show(text, Resources.ApplicationCaption, MessageBoxButtons.OK, icon);
					SharkNet2cs.Properties.Settings.Default.ProgramLocked = true;
					this.pictureBox2.Image = Resources.closed_lock;
				}
				SharkNet2cs.Properties.Settings.Default.Save();
				this.EnableDisableControls();
			}
			catch (Exception ex)
			{
				LogMessageToFile("button5_Click() : " + ex.Message);
			}
		}

		/// <summary>
		/// ProgramConfigForm edits Settings.Default directly. This handler therefore snapshots the
		/// three settings it must compare, and reacts to changes only after OK. Any settings the
		/// dialog saved before Cancel are not reapplied here.
		/// </summary>
		private void configurationToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				bool syncTimeCyclically = SharkNet2cs.Properties.Settings.Default.SyncTimeCyclically;
				string language = SharkNet2cs.Properties.Settings.Default.Language;
				bool analysisDataSendAllUnits = SharkNet2cs.Properties.Settings.Default.AnalysisDataSendAllUnits;
				ProgramConfigForm programConfigForm = new ProgramConfigForm(this.IsSharkNetViewer);
				programConfigForm.myParentForm = this;
				if (programConfigForm.ShowDialog() == DialogResult.OK)
				{
					this.EnableDisableControls();
					// The title is rewritten only for a non-empty NetName, so an empty name keeps
					// the previous title.
					if (SharkNet2cs.Properties.Settings.Default.NetName.Length > 0)
					{
						this.Text = "IXVILOR SHARKNET 2 " + (this.IsSharkNetViewer ? "VIEWER" : "") + " - " + SharkNet2cs.Properties.Settings.Default.NetName;
					}
					// Only an off-to-on change schedules a sync. For example, if the setting was
					// false before the dialog and true after it, nextTimeSync becomes now plus
					// TIME_SYNC_HOURS. If it was already true, the existing schedule is kept.
					if (!syncTimeCyclically && SharkNet2cs.Properties.Settings.Default.SyncTimeCyclically)
					{
						this.nextTimeSync = DateTime.Now.AddHours(TIME_SYNC_HOURS);
					}
					// Application.Exit returns to this method, so the language, combi and analysis
					// steps below still run after it. Because forcedAppClose is true, the closing
					// handler skips its prompt.
					if (this.forcedAppClose)
					{
						MessageBox.Show(Resources.RestartRestoreDB, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
						this.bRestartApplication = true;
						Application.Exit();
					}
					if (language != SharkNet2cs.Properties.Settings.Default.Language)
					{
						if (MessageBox.Show(Resources.RestartLanguage, Resources.ApplicationCaption, MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) == DialogResult.OK)
						{
							this.forcedAppClose = true;
							this.bRestartApplication = true;
							Application.Exit();
						}
						else
						{
							// Declining the restart puts back the old language and saves it, so
							// the stored value always matches the running language.
							SharkNet2cs.Properties.Settings.Default.Language = language;
							SharkNet2cs.Properties.Settings.Default.Save();
						}
					}
					if (SharkNet2cs.Properties.Settings.Default.CombiSystem && SharkNet2cs.Properties.Settings.Default.CombiTUReporting)
					{
						this.UpdateCombiTUReport(this.CombiTuBoardIdMetal);
						this.reportViewerCombiTU.RefreshReport();
					}
					// All four print-label controls share one rule: they are visible only when
					// automatic metal label printing and the combi system are both on.
					this.groupBoxPrintLabel.Visible = (SharkNet2cs.Properties.Settings.Default.AutoPrintMetalLabel && SharkNet2cs.Properties.Settings.Default.CombiSystem);
					this.buttonReprintMetalLabels.Visible = (SharkNet2cs.Properties.Settings.Default.AutoPrintMetalLabel && SharkNet2cs.Properties.Settings.Default.CombiSystem);
					this.labelBoardIDMetal.Visible = (SharkNet2cs.Properties.Settings.Default.AutoPrintMetalLabel && SharkNet2cs.Properties.Settings.Default.CombiSystem);
					this.numericUpDownBoardIDMetal.Visible = (SharkNet2cs.Properties.Settings.Default.AutoPrintMetalLabel && SharkNet2cs.Properties.Settings.Default.CombiSystem);
					// A change to the all-units flag stops every unit and rewrites every device
					// row while holding the form's lock. Each row's AnalysisDataSend becomes 1
					// only when the flag is on and the unit is a SHARK2 Ethernet type; all others
					// get 0. Turning the flag off therefore clears it on every unit. The list is
					// saved as a text file before the units restart.
					if (analysisDataSendAllUnits != SharkNet2cs.Properties.Settings.Default.AnalysisDataSendAllUnits)
					{
						this.stopAllUnits();
						lock (this)
						{
							for (int i = 0; i < this.SNETDevices.Count; i++)
							{
								int unitType = this.SNETDevices[i].UnitType;
								this.SNETDevices[i].AnalysisDataSend = ((SharkNet2cs.Properties.Settings.Default.AnalysisDataSendAllUnits && unitType == UnitConfiguration.UNIT_TYPE_SHARK2_ETHERNET) ? 1 : 0);
							}
							this.SNETDevices.Save(SharkNETDevices.FileMode.TextFile, this.dataGridView2);
						}
						this.startAllUnits();
					}
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("configurationToolStripMenuItem_Click() : " + ex.Message);
			}
		}

		/// <summary>
		/// One of seven filter check boxes (Other, Product, Parameter, Error, PVS, Metal, Actions)
		/// handled the same way. Each saves at once, so a crash later keeps the choice, and
		/// updateReports(true) rebuilds the reports with the new filter.
		/// </summary>
		private void checkBoxOther_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterOther = this.checkBoxOther.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxOther_CheckedChanged() : " + ex.Message);
			}
		}

		private void checkBoxProduct_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterProduct = this.checkBoxProduct.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxProduct_CheckedChanged() : " + ex.Message);
			}
		}

		private void checkBoxParameter_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterParameter = this.checkBoxParameter.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxParameter_CheckedChanged() : " + ex.Message);
			}
		}

		private void checkBoxError_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterError = this.checkBoxError.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxError_CheckedChanged() : " + ex.Message);
			}
		}

		private void checkBoxPVS_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterPVS = this.checkBoxPVS.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxPVS_CheckedChanged() : " + ex.Message);
			}
		}

		private void checkBoxMetal_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterMetal = this.checkBoxMetal.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxMetal_CheckedChanged() : " + ex.Message);
			}
		}

		/// <summary>
		/// The proposed file name is the SaveFileName format filled with the selected unit number,
		/// then an underscore and a yyyyMMdd_HHmmss stamp. If SHARKNET2_LIGHT_DIRECTORY is unset,
		/// GetEnvironmentVariable returns null as the start folder.
		/// </summary>
		private void buttonParaSave_Click(object sender, EventArgs e)
		{
			try
			{
				SaveFileDialog saveFileDialog = new SaveFileDialog();
				saveFileDialog.FileName = string.Format(Resources.SaveFileName, this.getSelectedUnitNr()) + "_" + DateTime.Now.ToString("yyyyMMdd_HHmmss");
				saveFileDialog.Filter = "xml file (*.xml)|*.xml";
				saveFileDialog.RestoreDirectory = true;
				saveFileDialog.InitialDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY");
				if (saveFileDialog.ShowDialog() == DialogResult.OK)
				{
					// The schema is written with the rows so that ReadXml in buttonParaLoad_Click
					// can restore the typed tables from the file alone.
					this.ParameterDataSet.WriteXml(saveFileDialog.FileName, XmlWriteMode.WriteSchema);
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("buttonParaSave_Click() : " + ex.Message);
			}
		}

		/// <summary>
		/// Clear runs before ReadXml so a loaded sheet never merges with the rows already held.
		/// ShowParameterDataSet runs even when the dialog is cancelled, redrawing whatever the data
		/// set holds. If ReadXml throws after Clear, the data set is left cleared or partly filled
		/// and nothing is redrawn.
		/// </summary>
		private void buttonParaLoad_Click(object sender, EventArgs e)
		{
			try
			{
				string text = string.Empty;
				OpenFileDialog openFileDialog = new OpenFileDialog();
				openFileDialog.Filter = "xml file (*.xml)|*.xml";
				openFileDialog.RestoreDirectory = true;
				openFileDialog.InitialDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY");
				openFileDialog.Multiselect = false;
				if (openFileDialog.ShowDialog() == DialogResult.OK)
				{
					text = openFileDialog.FileName;
					this.ParameterDataSet.Clear();
					this.ParameterDataSet.ReadXml(text);
				}
				this.ShowParameterDataSet();
			}
			catch (Exception ex)
			{
				LogMessageToFile("buttonParaLoad_Click() : " + ex.Message);
			}
		}

		/// <summary>Shows the sheet held in ParameterDataSet (a loaded file) in paraReportViewer, as updateReports does.</summary>
		private void ShowParameterDataSet()
		{
			int selectedUnitNr = this.getSelectedUnitNr();
			int unitNr = this.getUnitTableRow(selectedUnitNr);
			ReportViewerParameter reportViewerParameter;
			// The new-format report is chosen when ParamSheet has rows or when Parameter is empty.
			// An entirely empty data set therefore goes to the new format. The old format is used
			// only when ParamSheet is empty and Parameter has rows.
			if (this.ParameterDataSet.ParamSheet.Count > 0 || this.ParameterDataSet.Parameter.Count == 0)
			{
				reportViewerParameter = new ReportViewerParameterNew(this);
				(reportViewerParameter as ReportViewerParameterNew).IDString = this.order_id_string;
			}
			else
				reportViewerParameter = new ReportViewerParameterOld(this);
			// Only the data-set table named like the report's own table is merged in. If no such
			// table exists, the indexer yields null and Merge throws, and the calling handler's
			// catch logs it.
			reportViewerParameter.GetDataTable().Merge(this.ParameterDataSet.Tables[reportViewerParameter.GetDataTable().TableName]);
			// A unit number with no table row (row below 0) gets an empty software version instead
			// of a coordinator query.
			reportViewerParameter.VersionSW = unitNr >= 0 ? this._coordinator.GetVersionSoftware(unitNr) : string.Empty;
			reportViewerParameter.UnitNr = selectedUnitNr;
			reportViewerParameter.UnitName = this.SNETDevices.GetUnitName(selectedUnitNr);
			// A loaded sheet has no acquisition window, so start and stop are both set to the
			// current time.
			reportViewerParameter.StartTime = DateTime.Now;
			reportViewerParameter.StopTime = DateTime.Now;
			reportViewerParameter.ReportViewer = this.paraReportViewer;
			reportViewerParameter.CreateReport(true);
		}

		/// <summary>
		/// backupFormOpened is set only after ShowDialog returns. The finally block therefore shows
		/// ParameterTransferNotStarted when no unit is selected, when StartConfigRead refuses the
		/// row, or when anything before that point throws.
		/// </summary>
		private void buttonParaTransfer_Click(object sender, EventArgs e)
		{
			bool backupFormOpened = false;
			try
			{
				int selectedUnitNr = this.getSelectedUnitNr();
				if (selectedUnitNr > 0)
				{
					string unitName = this.SNETDevices.GetUnitName(selectedUnitNr);
					if (unitName == null)
					{
						unitName = "";
					}
					// A null unit name becomes empty first, so Trim cannot fail. For unit 2 named
					// "Line A", the title is the SharkNetUnit text followed by " 2 - Line A".
					string title = string.Format("{0} {1} - {2}", Resources.SharkNetUnit, selectedUnitNr, unitName.Trim());
					int unitTableRow = this.getUnitTableRow(selectedUnitNr);
					if (this._coordinator.StartConfigRead(unitTableRow))
					{
						new ParameterBackupForm(this, selectedUnitNr, unitTableRow, title).ShowDialog();
						backupFormOpened = true;
					}
				}
            }
			catch (Exception ex)
			{
				LogMessageToFile("buttonParaTransfer_Click(): " + ex.Message);
			}
			finally
			{
				if (!backupFormOpened)
				{
					MessageBox.Show(Resources.ParameterTransferNotStarted);
				}
			}
		}

		/// <summary>
		/// Starts a report download into FileName for the selected unit. Unit numbers of 0 or less
		/// do nothing, and failures are only logged.
		/// </summary>
		private void DownloadShark2Report(string FileName, Shark2Report report)
		{
			try
			{
				int selectedUnitNr = this.getSelectedUnitNr();
				if (selectedUnitNr > 0)
				{
					string unitName = this.SNETDevices.GetUnitName(selectedUnitNr);
					if (unitName == null)
					{
						unitName = "";
					}
					string.Format("{0} {1} - {2}", Resources.SharkNetUnit, selectedUnitNr, unitName.Trim());
					int unitTableRow = this.getUnitTableRow(selectedUnitNr);
					this._coordinator.StartDownloadReport(unitTableRow, FileName, report);
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("DownloadShark2Report(): " + ex.Message);
			}
		}

		/// <summary>
		/// The combo box's text is stored, not its index. Reports are rebuilt at once only when
		/// AutoTimeEnable is on; otherwise the new unit is just saved.
		/// </summary>
		private void comboBoxTime_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.MetalTimeUnit = this.comboBoxTime.Text;
				SharkNet2cs.Properties.Settings.Default.Save();
				if (SharkNet2cs.Properties.Settings.Default.AutoTimeEnable)
				{
					this.updateReports(true);
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("comboBoxTime_SelectedIndexChanged(): " + ex.Message);
			}
		}

		private void Form1_Resize(object sender, EventArgs e)
		{
			// Minimising hides the window to the tray icon; restoring by double-click or the menu
			// reverses this. Under Mono the restore's Show() still sees the window minimised and hides
			// it again, and the later Normal state maps it without making it visible (its strips stay
			// blank and take no clicks), so the Normal state shows it once more; the resize while the
			// designer lays the form out, before it has a window, is left alone.
			if (FormWindowState.Minimized == base.WindowState)
			{
				// The tray icon is made visible before the window hides, so the window stays
				// reachable through the icon's double-click and restore menu.
				this.notifyIcon1.Visible = true;
				base.Hide();
				return;
			}
			if (FormWindowState.Normal == base.WindowState)
			{
				this.notifyIcon1.Visible = false;
				if (base.IsHandleCreated) { base.Show(); }
			}
		}

		/// <summary>
		/// Show comes before the state change to Normal. The Resize that Normal triggers then hides
		/// the tray icon again and shows the window.
		/// </summary>
		private void notifyIcon1_MouseDoubleClick(object sender, MouseEventArgs e)
		{
			base.Show();
			base.WindowState = FormWindowState.Normal;
			this.notifyIcon1.Visible = false;
		}

		/// <summary>
		/// Draws into the bitmap held by pb.Image, not onto the paint event's graphics. It clears
		/// the bitmap to white and draws a cross through the centre. For a 200 by 100 box, the
		/// horizontal line runs at y 50 from x 0 to 199, and the vertical line at x 100 from y 0 to
		/// 99. The sizes come from the control, not the image. A null Image makes
		/// Graphics.FromImage throw, and the catch logs it.
		/// </summary>
		private void drawMetalStatistics(PictureBox pb)
		{
			try
			{
				int width = pb.Size.Width;
				int height = pb.Size.Height;
				Graphics graphics = Graphics.FromImage(pb.Image);
				using Pen pen = new Pen(Color.Black);
				graphics.Clear(Color.White);
				graphics.DrawLine(pen, new Point(0, height / 2), new Point(width - 1, height / 2));
				graphics.DrawLine(pen, new Point(width / 2, 0), new Point(width / 2, height - 1));
				graphics.Flush();
				graphics.Dispose();
			}
			catch (Exception ex)
			{
				LogMessageToFile("drawMetalStatistics(): " + ex.Message);
			}
		}

		private void drawUnitsSchedule(PictureBox pbox)
		{
		}

		/// <summary>
		/// Redraws the cross into the image on every paint of pictureBoxAllMetal.
		/// </summary>
		private void pictureBoxAllMetal_Paint_1(object sender, PaintEventArgs e)
		{
			try
			{
				this.drawMetalStatistics(this.pictureBoxAllMetal);
			}
			catch (Exception ex)
			{
				LogMessageToFile("pictureBoxAllMetal_Paint_1(): " + ex.Message);
			}
		}

		private void pictureBoxSchedule_Paint_1(object sender, PaintEventArgs e)
		{
			try
			{
				this.drawUnitsSchedule(this.pictureBoxSchedule);
			}
			catch (Exception ex)
			{
				LogMessageToFile("pictureBoxAllMetal_Paint_1(): " + ex.Message);
			}
		}

		private void checkBoxActions_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				SharkNet2cs.Properties.Settings.Default.FilterActions = this.checkBoxActions.Checked;
				SharkNet2cs.Properties.Settings.Default.Save();
				this.updateReports(true);
			}
			catch (Exception ex)
			{
				LogMessageToFile("checkBoxActions_CheckedChanged(): " + ex.Message);
			}
		}

		/// <summary>
		/// Turns a click on the screen image into one key code for the selected unit. For example,
		/// a click at (50, 120) falls in the left column's second zone and sends 8. A click in a
		/// gap, such as y 110 in the left column, sends 0.
		/// </summary>
		private void pictureBoxS2Screen_Click(object sender, EventArgs e)
		{
			try
			{
				Point point = this.pictureBoxS2Screen.PointToClient(Cursor.Position);
				int keyCode = 0;
				// Coordinates are in the picture box's client pixels, so the hit zones assume the
				// screen image is drawn unscaled at its native layout. Each matched zone yields
				// one single-bit key code; a click outside every zone leaves keyCode at 0.
				if (point.X >= 28 && point.X <= 82)
				{
					if (point.Y >= 75 && point.Y <= 107)
					{
						keyCode = 16;
					}
					if (point.Y >= 116 && point.Y <= 148)
					{
						keyCode = 8;
					}
					if (point.Y >= 157 && point.Y <= 189)
					{
						keyCode = 4;
					}
					if (point.Y >= 198 && point.Y <= 230)
					{
						keyCode = 2;
					}
					if (point.Y >= 239 && point.Y <= 271)
					{
						keyCode = 1;
					}
				}
				// Right-hand key column. The zones on the left and right never overlap in X, so at
				// most one branch assigns keyCode for a given click.
				if (point.X >= 424 && point.X <= 456)
				{
					if (point.Y >= 32 && point.Y <= 64)
					{
						keyCode = 32;
					}
					if (point.Y >= 72 && point.Y <= 104)
					{
						keyCode = 64;
					}
					if (point.Y >= 108 && point.Y <= 140)
					{
						keyCode = 128;
					}
					if (point.Y >= 156 && point.Y <= 188)
					{
						keyCode = 8192;
					}
					if (point.Y >= 191 && point.Y <= 223)
					{
						keyCode = 16384;
					}
					if (point.Y >= 238 && point.Y <= 270)
					{
						keyCode = 32768;
					}
				}
				// Holding Ctrl suppresses sending, and so do having no unit selected or a locked
				// program. Focus still moves to the tab control in every case, so the picture box
				// does not keep it.
				if ((Control.ModifierKeys & Keys.Control) != Keys.Control)
				{
					int selectedUnitNr = this.getSelectedUnitNr();
					if (selectedUnitNr > 0 && !SharkNet2cs.Properties.Settings.Default.ProgramLocked)
					{
						int unitTableRow = this.getUnitTableRow(selectedUnitNr);
						this._coordinator.setKeyPressed(unitTableRow, keyCode);
					}
				}
				this.tabControl1.Select();
			}
			catch (Exception ex)
			{
				LogMessageToFile("pictureBoxS2Screen_Click(): " + ex.Message);
			}
		}

		/// <summary>
		/// ShowDialog blocks the calling thread until the splash form closes.
		/// </summary>
		private void DoSplash()
		{
			new Splash().ShowDialog();
		}

		/// <summary>
		/// Copies the selected unit's stored fields into UnitConfigForm and shows it modally. The
		/// tree is rebuilt after every close, OK or not. A unit number above 0 that has no table
		/// row gets the UnitsDeleteBoxNotPossible message. No selection gets NoUnitSelected.
		/// Exceptions here, such as a null name or description reaching Trim, are shown to the user
		/// as well as logged.
		/// </summary>
		private void configureToolStripMenuItem_Click_1(object sender, EventArgs e)
		{
			try
			{
				int selectedUnitNr = this.getSelectedUnitNr();
				int unitTableRow = this.getUnitTableRow(selectedUnitNr);
				if (unitTableRow >= 0)
				{
					new UnitConfigForm(this, true, this.IsSharkNetViewer)
					{
						unitNr = selectedUnitNr,
						comPort = this.SNETDevices[unitTableRow].ComPort,
						baudRate = this.SNETDevices[unitTableRow].BaudRate,
						name = this.SNETDevices[unitTableRow].UnitName.Trim(),
						description = this.SNETDevices[unitTableRow].Description.Trim(),
						unitType = this.SNETDevices[unitTableRow].UnitType,
						unitActive = this.SNETDevices[unitTableRow].UnitActive,
						databaseName = this.SNETDevices[unitTableRow].DatabaseName,
						imgDirectory = this.SNETDevices[unitTableRow].ImageDirectory,
						analysisDataSend = this.SNETDevices[unitTableRow].AnalysisDataSend,
						uid = this.SNETDevices[unitTableRow].UID
					}.ShowDialog();
					this.FillTreeView();
				}
				else
				{
					MessageBox.Show((selectedUnitNr > 0) ? Resources.UnitsDeleteBoxNotPossible : Resources.NoUnitSelected, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, Resources.ApplicationCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				LogMessageToFile("configureToolStripMenuItem_Click_1(): " + ex.Message);
			}
		}

		/// <summary>
		/// Application.Exit passes through Form1_FormClosing, so the exit prompt still appears
		/// unless forcedAppClose is set.
		/// </summary>
		private void exitToolStripMenuItem1_Click(object sender, EventArgs e)
		{
			Application.Exit();
		}

		private void notifyIcon1_MouseClick(object sender, MouseEventArgs e)
		{
			try
			{
				if (e.Button == MouseButtons.Middle)
				{
					// Only the middle button shows the balloon, with a 2500 ms timeout; left and
					// right clicks do nothing here.
					this.notifyIcon1.ShowBalloonTip(2500);
				}
			}
			catch (Exception ex)
			{
				LogMessageToFile("notifyIcon1_MouseClick(): " + ex.Message);
			}
		}

		/// <summary>
		/// Does the same as the tray double-click: show the window, set it to Normal, hide the
		/// icon.
		/// </summary>
		private void restoreToolStripMenuItem_Click(object sender, EventArgs e)
		{
			base.Show();
			base.WindowState = FormWindowState.Normal;
			this.notifyIcon1.Visible = false;
		}

		/// <summary>
		/// Each viewer's RenderingBegin sets reportUpdateInProgress, and its RenderingComplete
		/// clears it. Every completion also stores a time ahead of now in lastReportRenderTime: 15
		/// seconds for the metal and event viewers, and 10 minutes for the IFS, X-ray, wide X-ray
		/// and parameter viewers (1 minute with a debugger attached).
		/// </summary>
		private void metalReportViewer_RenderingBegin(object sender, CancelEventArgs e)
		{
			this.reportUpdateInProgress = true;
		}

		private void metalReportViewer_RenderingComplete(object sender, RenderingCompleteEventArgs e)
		{
			this.reportUpdateInProgress = false;
			this.lastReportRenderTime = DateTime.Now.AddSeconds(15.0);
		}

		private void eventReportViewer_RenderingBegin(object sender, CancelEventArgs e)
		{
			this.reportUpdateInProgress = true;
		}

		private void eventReportViewer_RenderingComplete(object sender, RenderingCompleteEventArgs e)
		{
			this.reportUpdateInProgress = false;
			this.lastReportRenderTime = DateTime.Now.AddSeconds(15.0);
		}

		private void IFSreportViewer_RenderingBegin(object sender, CancelEventArgs e)
		{
			this.reportUpdateInProgress = true;
		}

		private void IFSreportViewer_RenderingComplete(object sender, RenderingCompleteEventArgs e)
		{
			// Moves only a pending request (1) to 2, meaning the report asked for by button4_Click
			// has finished rendering. Any other value is left as it is.
			if (this.printIFSdirect == 1)
			{
				this.printIFSdirect = 2;
			}
			this.reportUpdateInProgress = false;
			if (Debugger.IsAttached)
			{
				this.lastReportRenderTime = DateTime.Now.AddMinutes(1.0);
				return;
			}
			this.lastReportRenderTime = DateTime.Now.AddMinutes(10.0);
		}

		private void xrayIFSreportViewer_RenderingBegin(object sender, CancelEventArgs e)
		{
			this.reportUpdateInProgress = true;
		}

		private void xrayIFSreportViewer_RenderingComplete(object sender, RenderingCompleteEventArgs e)
		{
			if (this.printIFSdirect == 1)
			{
				this.printIFSdirect = 2;
			}
			this.reportUpdateInProgress = false;
			if (Debugger.IsAttached)
			{
				this.lastReportRenderTime = DateTime.Now.AddMinutes(1.0);
				return;
			}
			this.lastReportRenderTime = DateTime.Now.AddMinutes(10.0);
		}

		/// <summary>
		/// Behaves exactly like the IFS and X-ray completions, including the printIFSdirect step.
		/// </summary>
		private void reportViewerWideXray_RenderingComplete(object sender, RenderingCompleteEventArgs e)
		{
			if (this.printIFSdirect == 1)
			{
				this.printIFSdirect = 2;
			}
			this.reportUpdateInProgress = false;
			if (Debugger.IsAttached)
			{
				this.lastReportRenderTime = DateTime.Now.AddMinutes(1.0);
				return;
			}
			this.lastReportRenderTime = DateTime.Now.AddMinutes(10.0);
		}

		private void reportViewerWideXray_RenderingBegin(object sender, CancelEventArgs e)
		{
			this.reportUpdateInProgress = true;
		}

		private void paraReportViewer_RenderingBegin(object sender, CancelEventArgs e)
		{
			this.reportUpdateInProgress = true;
		}

		/// <summary>
		/// The parameter viewer uses the long delays but takes no part in the printIFSdirect
		/// request.
		/// </summary>
		private void paraReportViewer_RenderingComplete(object sender, RenderingCompleteEventArgs e)
		{
			this.reportUpdateInProgress = false;
			if (Debugger.IsAttached)
			{
				this.lastReportRenderTime = DateTime.Now.AddMinutes(1.0);
				return;
			}
			this.lastReportRenderTime = DateTime.Now.AddMinutes(10.0);
		}

		/// <summary>
		/// A right-click selects the node under the pointer, so code that reads SelectedNode after
		/// it sees the clicked node. A click on empty space yields null and clears the selection.
		/// </summary>
		private void treeView1_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				this.treeView1.SelectedNode = this.treeView1.GetNodeAt(e.X, e.Y);
			}
		}

		/// <summary>
		/// Toolbar button 1 forwards to the add-unit menu handler with the same sender and
		/// arguments.
		/// </summary>
		private void toolStripButton1_Click(object sender, EventArgs e)
		{
			this.addNewUnitToolStripMenuItem_Click(sender, e);
		}

		private void toolStripButton3_Click(object sender, EventArgs e)
		{
			this.startAllToolStripMenuItem_Click(sender, e);
		}

		private void toolStripButton4_Click(object sender, EventArgs e)
		{
			this.stopAllToolStripMenuItem_Click(sender, e);
		}

		/// <summary>
		/// Toolbar button 2 opens the configuration dialog. EnableDisableControls disables it, like
		/// the menu item, while the program is locked.
		/// </summary>
		private void toolStripButton2_Click(object sender, EventArgs e)
		{
			this.configurationToolStripMenuItem_Click(sender, e);
		}
	}
}
