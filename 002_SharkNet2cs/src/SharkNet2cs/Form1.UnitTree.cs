/*
 * Shows the state of the configured units in the main window and keeps it up to date. FillTreeView
 * builds a tree with one node per unit, each with three child nodes. SetTreeViewBitmaps refreshes
 * the node icons, the counter text, the status bar and the operating-state records from the
 * coordinator, and starts a report refresh when one is pending. Other methods fill the
 * product-weights grid on a worker thread, show a unit's screen bitmap and its log texts, and
 * write per-unit command logs. Calls that touch controls from a worker thread go back to the UI
 * thread through Invoke.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.IO;
using System.Text;
using System.Globalization;
using System.Threading;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Security.Cryptography;
using System.Collections.Specialized;

using Microsoft.Reporting.WinForms;
using SharkUnits;


using ZedGraph;

namespace SharkNet2cs
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// Rebuilds the checkweigher grid from GridViewProductWeights for one unit row and batch.
		/// The data-table fill runs on the calling thread, and every control access is marshalled
		/// through Invoke. The DataSource is detached before the table is refilled and bound again
		/// once the columns are set up. The first scroll row is read first and put back at the end,
		/// so the user keeps their place in the grid. Any exception is only logged.
		/// </summary>
		private void FillWeightsdataGridView(int ThreadID, int BatchId, string wfPath)
		{


			try
			{
				int ScrollRowIndex = 0;
				dataGridViewCW.Invoke(new EventHandler(delegate { ScrollRowIndex = dataGridViewCW.FirstDisplayedScrollingRowIndex; }));
				
				dataGridViewCW.Invoke(new EventHandler(delegate { dataGridViewCW.DataSource = null; }));
				
				// Without a prior reload, the rows are cleared and the table is filled from the
				// top batch index; after a reload it is filled from the given batch index.
				if(!GridViewReloaded)
				{
					dataGridViewCW.Invoke(new EventHandler(delegate { dataGridViewCW.Rows.Clear(); }));
					_coordinator.FillWeightsDataTableByTopBatchIndex(ThreadID, BatchId, GridViewProductWeights, wfPath);
				}
				else
				{
					_coordinator.FillWeightsDataTableByBatchIndex(ThreadID, BatchId, GridViewProductWeights, wfPath);
				}

				dataGridViewCW.Invoke(new EventHandler(delegate
				{
					// Columns are bound by name through SetColumnSettings, which gives each column
					// a data property, value type and format string. Because AutoGenerateColumns
					// is off, a table column without a matching setting here stays hidden.
					dataGridViewCW.AutoGenerateColumns = false;
					dataGridViewCW.SuspendLayout();

					SetColumnSettings(dataGridViewCW, "DataGridViewColumnDateTime", "DateTime", typeof(DateTime), CultureInfo.CurrentCulture, "G");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnBatchNumber", "BatchIndex", typeof(String), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnNumberProduct", "NumberProduct", typeof(Int32), CultureInfo.CurrentCulture, "00");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightProduct", "WeightProduct", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnGradeProduct", "GradeProduct", typeof(String), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightPass", "WeightPass", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightAvg", "WeightAvg", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightTare", "WeightTare", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightTU2", "WeightTU2", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightTU1", "WeightTU1", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightTO1", "WeightTO1", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnWeightTO2", "WeightTO2", typeof(Double), CultureInfo.CurrentCulture, "N1");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnCountTotal", "CountTotal", typeof(Int32), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnCountPass", "CountPass", typeof(Int32), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnCountUnder", "CountUnder", typeof(Int32), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnCountOver", "CountOver", typeof(Int32), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnCountMetal", "CountMetal", typeof(Int32), CultureInfo.CurrentCulture, "");
					SetColumnSettings(dataGridViewCW, "DataGridViewColumnCountInvalid", "CountInvalid", typeof(Int32), CultureInfo.CurrentCulture, "");

					dataGridViewCW.DataSource = GridViewProductWeights;

					dataGridViewCW.ResumeLayout();

					// FirstDisplayedScrollingRowIndex is -1 when the grid showed no rows, and that
					// value is not written back.
					if(ScrollRowIndex >= 0)
						dataGridViewCW.FirstDisplayedScrollingRowIndex = ScrollRowIndex;
				}));
			}
			catch (Exception err)
			{
				LogMessageToFile("FillWeightsdataGridView() : " + err.Message);
			}
		}


		private void UpdateCWDisplay(bool bUpdateBatches)
        {
        }
		
		private void UpdateCWDataGridView()
        {
			try
			{

				// Im Bericht selektierte Unit und Index den CW-Grid neu laden 23.2.2016
				int UnitNr = getSelectedUnitNr();

				// Unit number 0 (all units) or a fill already flagged as running skips the reload.
				if (UnitNr > 0 && !bCWGridViewUpdateInProgress)
				{
					bCWGridViewUpdateInProgress = true;
					// With no batches, the weights table is emptied synchronously instead of
					// starting a thread.
					if (cWDataSet.Batches.Rows.Count > 0)
					{
						if (showGridViewBatchIndex >= 0)
						{
							int ThreadID = getUnitTableRow(UnitNr);
							// The weight-data path is the environment variable's value with
							// "WeightData" appended directly, so the variable needs its own
							// trailing separator.
							string wfPath = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "WeightData";

							// Grid fill runs on a separate thread, and each grid access inside it
							// goes back to the UI thread through Invoke.
							// Fills one at a time, so a new request waits for the running fill.
							Thread thread = new Thread(() => { lock (GridViewProductWeights) FillWeightsdataGridView(ThreadID, showGridViewBatchIndex, wfPath); });
							thread.Start();
						}
					}
					else
					{
						GridViewProductWeights.Clear();
					}
					// The flag is cleared right after the thread starts, not when the fill ends.
					// Overlapping fills are held back by the lock on GridViewProductWeights.
					bCWGridViewUpdateInProgress = false;
				}
			}
			catch (Exception err)
			{
				LogMessageToFile("UpdateCWDataGridView() : " + err.Message); 
				bCWGridViewUpdateInProgress = false;
			}
		}
		
		private void tabPage2_Click(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Updates the remote-screen view for the selected unit. The picture box is hidden, and the
		/// "no remote" label shown, when no single unit is selected or the coordinator reports the
		/// unit as Shark1. It is also hidden when the update fails with an exception.
		/// </summary>
		private void updateSharkTV()
		{
			try
			{
				bool bHideShark = false;
				int UnitNr = getSelectedUnitNr();
				if (UnitNr > 0)
				{
					int tableRowIndex = getUnitTableRow(UnitNr);
					Bitmap bmp = _coordinator.GetUnitBitmap(tableRowIndex);

					// A null bitmap keeps the previous visibility decision, which is "shown", and
					// sends no new screen request.
					if (bmp != null)
					{
						if (_coordinator.isShark1(tableRowIndex))
							bHideShark = true;

						SetBitmapToPictureBox(pictureBoxS2Screen, bmp);

						// The next screen is requested with the current request type, and any type
						// above 1 is then reduced to 1. A larger type therefore applies to a
						// single request only.
						_coordinator.requestScreenBmp(tableRowIndex, screenRequestType);
						if (screenRequestType > 1) screenRequestType = 1;
					}
				}
				else
				{
					bHideShark = true;
				}


				labelNoRemote.Visible = bHideShark;
				pictureBoxS2Screen.Visible = !bHideShark;
				checkBoxAllUnits.Visible = !bHideShark && Properties.Settings.Default.CombiSystem;

			}
			catch (Exception err)
			{
				LogMessageToFile("updateSharkTV() " + Properties.Resources.LogException + err.Message);
			}
		}


		/// <summary>
		/// Copies a unit bitmap onto the existing picture box image at offset (82, 32), not
		/// replacing it. The picture box must already hold an image. Calls from other threads
		/// re-enter this method on the UI thread.
		/// </summary>
		private void SetBitmapToPictureBox(PictureBox _pictureBox, Bitmap _bmp)
		{
			if (_pictureBox.InvokeRequired)
			{
				SetBitmapToPictureBoxCallback d = new SetBitmapToPictureBoxCallback(SetBitmapToPictureBox);

				this.Invoke(d, new object[] { _pictureBox, _bmp });
			}
			else
			{
				Graphics grfx = Graphics.FromImage(_pictureBox.Image);
				grfx.DrawImage(_bmp, 82, 32);
				grfx.Dispose();
				_pictureBox.Invalidate();
			}
		}


		/// <summary>
		/// Appends one timestamped line to a per-unit command log. Unit 7 writes to
		/// log_cmd_unit_007_ followed by date and hour, so a new file starts every hour. The lock
		/// makes threads append one at a time, and any I/O error drops the line silently.
		/// </summary>
		void LogCommandText(int unitNr, string str)
		{

			string log_path = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
			try
			{

				if (!Directory.Exists(log_path))
				{
					Directory.CreateDirectory(log_path);
				}

				string path = log_path + @"\log_cmd_unit_" + unitNr.ToString("D3") + "_" + DateTime.Now.ToString("yyyy-MM-dd-HH") + ".txt";

				lock (_LockCmdText)
				{
					using (System.IO.StreamWriter file = new System.IO.StreamWriter(path, true, System.Text.Encoding.Default))
					{
						string longFormat;
						// The culture's long time pattern gets milliseconds appended to its
						// seconds, so "HH:mm:ss" becomes "HH:mm:ss.fff".
						longFormat = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern;
						longFormat = longFormat.Replace("ss", "ss.fff");

						file.WriteLine(DateTime.Now.ToString("yyyy-MM-dd " + longFormat) + " " + str);
					}
				}
			}
			catch
			{
				return;
			}
		}


		/// <summary>
		/// Fills the two rich text boxes with the selected unit's thread log and error log, and
		/// only while tabPage5 is the active tab. The boolean passed to the coordinator is true
		/// when the unit differs from the last one shown.
		/// </summary>
		private void ShowUnitLog()
        {
			try
			{
				if (tabControl1.SelectedTab == tabPage5)
				{
					int UnitNr = getSelectedUnitNr();
					if (UnitNr > 0)
					{
						int unitTableRow = getUnitTableRow(UnitNr);

						StringCollection log = _coordinator.GetThreadLog(unitTableRow, (UnitNr != lastLogUnitNr));
						// A null log leaves that text box unchanged. Entries are joined without
						// separators, so each entry must carry its own line break.
						if (log != null)
						{
							string[] _log = new string[log.Count];
							log.CopyTo(_log, 0);

							SetText(richTextBox1, String.Join("", _log));

						}
						StringCollection _errlog = _coordinator.GetErrorLog(unitTableRow, (UnitNr != lastLogUnitNr));
						if (_errlog != null)
						{
							string[] _err_log = new string[_errlog.Count];
							_errlog.CopyTo(_err_log, 0);

							SetText(richTextBox2, String.Join("", _err_log));
						}
					}
					// Updated even when no single unit is selected. Selecting the same unit again
					// after "all units" therefore counts as a change.
					lastLogUnitNr = UnitNr;
				}
			}
			catch (Exception err)
			{
				LogMessageToFile("ShowUnitLog() " + Properties.Resources.LogException + err.Message);
			}
		}
		/// <summary>
		/// Replaces a rich text box's content, marshalling to the UI thread when called from
		/// another thread.
		/// </summary>
		private void SetText(RichTextBox richTextBox, string text)
		{
			if (richTextBox.InvokeRequired)
			{
				SetTextCallback d = new SetTextCallback(SetText);
				this.Invoke(d, new object[] { richTextBox, text });
			}
			else
			{
				richTextBox.Clear();
				richTextBox.Text = text;
			}
		}

		private void button2_Click(object sender, EventArgs e)
		{
			ShowUnitLog();
		}

		#region CWProducts management

		/// <summary>
		/// Counts ProductNames rows whose GroupID equals the argument. A conversion error stops the
		/// count and returns the number found so far.
		/// </summary>
		private int countProductsByGroupID(int groupID)
		{
			int count = 0;
			try
			{
				foreach (CWDataSet.ProductNamesRow row in cWDataSet.ProductNames)
					if (Convert.ToInt32(row["GroupID"]) == groupID) count++;
			}
			catch (Exception err)
			{
				LogMessageToFile("countProductsByGroupID() : " + err.Message);
			}
			return count;
		}

		/// <summary>
		/// Returns trimmed product names of the group in table order. On an error, the names
		/// collected before it are returned.
		/// </summary>
		private StringCollection getProductNamesByGroupID(int groupID)
		{
			StringCollection prodNames = new StringCollection();

			try
			{
				foreach (DataRow arrRow in cWDataSet.ProductNames)
				{
					if (Convert.ToInt32(arrRow["GroupID"]) == groupID) prodNames.Add(arrRow["ProductName"].ToString().Trim());
				}
			}
			catch (Exception err)
			{
				LogMessageToFile("getProductNamesByGroupID() : " + err.Message);
			}

			return prodNames;
		}

		/// <summary>
		/// Same lookup as getProductNamesByGroupID, but collects the trimmed ProductCode column.
		/// </summary>
		private StringCollection getProductCodesByGroupID(int groupID)
		{
			StringCollection prodCodes = new StringCollection();

			try
			{
				foreach (DataRow arrRow in cWDataSet.ProductNames)
				{
					if (Convert.ToInt32(arrRow["GroupID"]) == groupID) prodCodes.Add(arrRow["ProductCode"].ToString().Trim());
				}
			}
			catch (Exception err)
			{
				LogMessageToFile("getProductCodesByGroupID() : " + err.Message);
			}

			return prodCodes;
		}

		private CWDataSet.ProductNamesDataTable getProductInfoByGroupID(int GroupID)
		{
			return null;
		}

		private void FillProductTreeView()
		{
		}
		#endregion

		/// <summary>
		/// Selecting the root node stands for "all units" in the rest of the form.
		/// </summary>
		public void SelectAllUnits()
        {
			try
			{
				treeView1.SelectedNode = tvRootNode;
			}
			catch (Exception err)
			{
				LogMessageToFile("SelectAllUnits() : " + err.Message);
			}
		}
		
	
		/// <summary>
		/// Rebuilds treeView1 from SNETDevices under a single root node. Both timers are stopped
		/// during the rebuild and switched back on afterwards according to viewer mode.
		/// </summary>
		private void FillTreeView()
		{
			try
			{
				bool hasCheckweigher = false;
				int i;

				timer1.Enabled = false;
				timerViewer.Enabled = false;

				// Devices beyond Coordinator.MAX_UNITS are removed from the end of the list, so
				// only the first MAX_UNITS stay.
				if(SNETDevices.Count > Coordinator.MAX_UNITS)
                {
					for (i = SNETDevices.Count - 1; i >= Coordinator.MAX_UNITS; i--)
					{
						SNETDevices.Remove(i);
					}
				}



				int numUnits = SNETDevices.Count;


				// Index of the selected unit node among the units; it is used again after rebuild
				// only if it still fits under the root.
				int selectedUnitIndex = (treeView1.SelectedNode != null && treeView1.SelectedNode.Level == 1) ? treeView1.SelectedNode.Index : -1;

				treeView1.BeginUpdate();
				treeView1.Nodes.Clear();


				if (numUnits > 0)
				{
					tvBaseNode = new TreeNode[numUnits];
					tvSubNode = new TreeNode[numUnits][];
					for (i = 0; i < numUnits; i++)
					{

						int tag = SNETDevices[i].UnitNr;
						string desc = SNETDevices[i].Description;
						string name = SNETDevices[i].UnitName;

						int type = SNETDevices[i].UnitType;
						// Unit types from UNIT_TYPE_WS5500_ETHERNET up to, but not including,
						// UNIT_TYPE_XRAY_G160_DATABASE count as checkweighers and make treeView2
						// visible.
						if (type >= UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET && type < UnitConfiguration.UNIT_TYPE_XRAY_G160_DATABASE)
						{
							hasCheckweigher = true;
						}

						// Each unit gets three child nodes: its description, "unit" plus number,
						// and a counter line that starts as "N/A". SetTreeViewBitmaps later
						// overwrites child index 2. Every node carries the unit number as Tag.
						tvSubNode[i] = new TreeNode[3];
						tvSubNode[i][0] = new TreeNode(desc, 6, 6);
						tvSubNode[i][0].Tag = tag;
						// When the program is locked, no context menu is attached to any node.
						tvSubNode[i][0].ContextMenuStrip = Properties.Settings.Default.ProgramLocked ? null : contextMenuStrip1;

						tvSubNode[i][1] = new TreeNode(Properties.Resources.SharkNetUnit + Convert.ToString(tag), 6, 6);
						tvSubNode[i][1].Tag = tag;
						tvSubNode[i][1].ContextMenuStrip = Properties.Settings.Default.ProgramLocked ? null : contextMenuStrip1;

						tvSubNode[i][2] = new TreeNode(Properties.Resources.MetalCount + "N/A", 6, 6);
						tvSubNode[i][2].Tag = tag;
						tvSubNode[i][2].ContextMenuStrip = Properties.Settings.Default.ProgramLocked ? null : contextMenuStrip1;

						tvBaseNode[i] = new TreeNode(name, 0, 0, tvSubNode[i]);
						tvBaseNode[i].Tag = tag;
						tvBaseNode[i].ContextMenuStrip = Properties.Settings.Default.ProgramLocked ? null : contextMenuStrip1;
					}

					tvRootNode = new TreeNode(Properties.Resources.Units, 0, 0, tvBaseNode) { ContextMenuStrip = Properties.Settings.Default.ProgramLocked ? null : contextMenuStrip2 };
					tvRootNode.Expand();
					// Only the last unit node starts expanded.
					tvBaseNode[numUnits - 1].Expand();

					treeView1.Nodes.AddRange(new TreeNode[] { tvRootNode });
				}
				else
				{
					tvRootNode = new TreeNode(Properties.Resources.Units, 0, 0);
					treeView1.Nodes.Add(tvRootNode);
				}

				treeView1.ContextMenuStrip = Properties.Settings.Default.ProgramLocked ? null : contextMenuStrip2;


				treeView1.EndUpdate();
				treeView1.Refresh();


				// reselect previously selected node in treeview		
				if (selectedUnitIndex >= 0 && selectedUnitIndex < treeView1.Nodes[0].Nodes.Count)
				{
					treeView1.SelectedNode = treeView1.Nodes[0].Nodes[selectedUnitIndex];
				}


				timer1.Enabled = !IsSharkNetViewer;
				timerViewer.Enabled = IsSharkNetViewer;

				// With a checkweigher present, treeView1 gives up its second layout row to
				// treeView2; otherwise it spans both rows.
				if (hasCheckweigher)
				{
					tableLayoutPanel14.SetRowSpan(treeView1, 1);
					treeView2.Visible = true;
					treeView2.Enabled = true;
				}
				else
				{
					tableLayoutPanel14.SetRowSpan(treeView1, 2);
					treeView2.Visible = false;
					treeView2.Enabled = false;
				}
			}
			catch (Exception err)
			{
				LogMessageToFile("FillTreeView() : " + err.Message);
			}
		}

		/// <summary>
		/// Finds a unit's display name by matching Tags of the root's children. If the tree is
		/// empty or no node matches, the unit number as text is returned.
		/// </summary>
		public string GetUnitName(int UnitNr)
		{
			string name = UnitNr.ToString();

			if (treeView1?.Nodes?.Count > 0)
			{
				for (int i = 0; i < treeView1?.Nodes[0]?.Nodes?.Count; i++)
				{
					if (Convert.ToInt32(treeView1?.Nodes[0]?.Nodes[i]?.Tag) == UnitNr)
					{
						name = treeView1?.Nodes[0]?.Nodes[i]?.Text;
						break;
					}
				}
			}

			return name;
		}


		/// <summary>
		/// Writes per-unit diagnostics into dataGridView2. Row i is taken to belong to
		/// SNETDevices[i] and coordinator index i. Negative metal or total counters are shown as
		/// "N/A".
		/// </summary>
		private void SetGridCounters()
		{
			try
			{
				for (int i = 0; i < SNETDevices.Count; i++)	
				{
					int _diagActive = SNETDevices[i].AnalysisDataSend;
					dataGridView2.Rows[i].Cells["DiagnosticActiv"].Value = _diagActive;

					int _metalCounter = _coordinator.GetUnitMetalCounter(i);
					dataGridView2.Rows[i].Cells["MetalCounter"].Value = _metalCounter >= 0 ? _metalCounter.ToString() : "N/A";

					int _totalCounter = _coordinator.GetUnitTotalCounter(i);
					dataGridView2.Rows[i].Cells["TotalCounter"].Value = _totalCounter >= 0 ? _totalCounter.ToString() : "N/A";

					int _sqlErrors = _coordinator.GetUnitSQLErrors(i);
					dataGridView2.Rows[i].Cells["SQLEx"].Value = _sqlErrors.ToString();

					string _exceptionText = _coordinator.GetUnitExceptionText(i);
					dataGridView2.Rows[i].Cells["ExText"].Value = _exceptionText;

				}
			}
			catch (Exception err)
			{
				LogMessageToFile("SetGridCounters() : " + err.Message);
			}
		}



		/// <summary>
		/// Records state 0 for every unit node, using its Tag as the unit number.
		/// </summary>
		private void InsertOpStateByShutDown()
		{
			try
			{
				if (tvBaseNode != null)
				{
					for (int i = 0; i < tvBaseNode.Length; i++)
					{
						int tag = (int)tvBaseNode[i].Tag;

						// UnitStates:
						// 0	Off
						// 1	Undefined
						// 2	Relearn
						// 3	Terminate
						// 4	Idle
						// 5	Error

						DBOpStateInsert(0, tag);
					}
				}
			}
			catch (Exception err)
			{
				LogMessageToFile("InsertOpStateByShutDown() : " + err.Message);
			}

		}


		/// <summary>
		/// Periodic refresh of the unit tree. For each unit it reads status and counters from the
		/// coordinator, updates node icons and counter text, and records state changes. It also
		/// tracks the highest state for the root icon and counts connected units, which it returns
		/// and stores in numActiveUnits. When no tree has been built, 0 is returned.
		/// </summary>
		private int SetTreeViewBitmaps(bool forceUpdate)
		{
			int connectedUnits = 0;
			try
			{
				bool updateTreeview = false, pendingUpdate = false;
				int i, cnt, UnitType, myState;

				int highestState = 0;
				int totalCounter = 0;
				int metalCounter = 0;

				int selectedUnitNr = getSelectedUnitNr();

				int selectedTableRow = (selectedUnitNr > 0) ? getUnitTableRow(selectedUnitNr) : -1;

				uint[] UnitState = new uint[255];

				if (tvBaseNode != null)
				{

				  
						for (cnt = tvBaseNode.Length, i = 0; i < cnt; i++)
						{
							UnitType = _coordinator.GetUnitType(i);

							myState = _coordinator.GetUnitStatus(i);
							// A negative status means "unknown", and the icon already shown is
							// kept as the state.
							if (myState < 0) myState = tvBaseNode[i].ImageIndex;

							if (!IsSharkNetViewer)
							{
								int myTag = (int)tvBaseNode[i].Tag;

								// UnitStates:
								// 0	Off
								// 1	Undefined
								// 2	Relearn
								// 3	Terminate
								// 4	Idle
								// 5	Error

								UnitState[i] = 0;
								// State codes are turned into a 3-bit value, inverted, and then
								// given an extra bit for Relearn or Idle. Worked values: 0 gives
								// 2, inverted 5; 1 gives 7; 3 gives 1, inverted 6; 5 gives 4,
								// inverted 3; 2 gives 7|16 = 23; 4 gives 7|8 = 15.
								switch (myState)
								{
									case 0:
										UnitState[i] |= 2;
										break;
									case 1:
										UnitState[i] |= 0;
										break;
									case 3:
										UnitState[i] |= 1;
										break;
									case 5:
										UnitState[i] |= 4;
										break;
								}
								UnitState[i] = ~UnitState[i] & 0x07;
								switch (myState)
								{
									case 2:
										UnitState[i] |= (1 << 4);
										break;
									case 4:
										UnitState[i] |= (1 << 3);
										break;
								}
								// The database row and the event entry are written only when the
								// encoded value changes from the last tick, so a steady state is
								// recorded once.
								if (UnitState[i] != LastUnitState[i])
								{
									DBOpStateInsert(UnitState[i], myTag);

									if (myState == 3) // Terminate
                                    {
										_coordinator.AddUnitEventEntry(string.Format(Properties.Resources.UnitTerminateEntry, myTag), 506, i);
									}

									else if (myState == 5) // Error
                                    {
										_coordinator.AddUnitEventEntry(string.Format(Properties.Resources.UnitErrorEntry, myTag), 507, i);
									}
									else if (myState == 2) // Relearn
                                    {
										_coordinator.AddUnitEventEntry(string.Format(Properties.Resources.UnitTeachEntry, myTag), 508, i);
									}
								}
								LastUnitState[i] = UnitState[i];
							}
							if (myState > highestState) highestState = myState;

							// With all units selected (unit 0), only units whose type is below
							// UNIT_TYPE_WS5500_ETHERNET can flag a pending report update;
							// with one unit selected, only that unit's row can.
							if (selectedUnitNr == 0)
							{
								if (UnitType < UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET)
								{
									pendingUpdate |= _coordinator.GetDBStatus(i);
								}
							}
							else if (i == selectedTableRow)
							{
								pendingUpdate |= _coordinator.GetDBStatus(i);
							}

							// Any state above 0 (Off) counts as connected.
							if (myState > 0) connectedUnits++;

							// Image indices equal the state codes, so the icon is changed only
							// when the state changes, and only then is a tree repaint asked for.
							if (tvBaseNode[i].ImageIndex != myState)
							{
								tvBaseNode[i].SelectedImageIndex = myState;
								tvBaseNode[i].ImageIndex = myState;
								updateTreeview = true;
							}

							// Metal detectors (type below UNIT_TYPE_WS5500_ETHERNET) show the
							// metal counter once it is 0 or more. Other units show a batch count
							// only when it is above 0. Otherwise the earlier text stays.
							if (UnitType < UnitConfiguration.UNIT_TYPE_WS5500_ETHERNET)
							{
								metalCounter = _coordinator.GetUnitMetalCounter(i);
								if (metalCounter >= 0)
								{
									string s = Properties.Resources.MetalCount + metalCounter.ToString();
									if (s != tvSubNode[i][2].Text)
									{
										tvSubNode[i][2].Text = s;
									}
								}
							}
							else
							{ 
								totalCounter = _coordinator.GetUnitTotalCounter(i);

								if (totalCounter > 0)
								{
									string s = Properties.Resources.BatchCount + totalCounter.ToString();
									if (s != tvSubNode[i][2].Text)
									{
										tvSubNode[i][2].Text = s;
									}
								}
							}
						}


						tvRootNode.SelectedImageIndex = highestState;
						tvRootNode.ImageIndex = highestState;
					

					if (pendingUpdate) reportUpdatePending = true;

					// A pending report is rendered only after the last render time has passed, and
					// then either 30 seconds after the last batch selection in checkweigher view,
					// or ReportUpdateDelay seconds after the last mouse move. Full-screen metal
					// display skips the wait.
					bool bTimer = (bCWselected && DateTime.Now > lastReportRenderTime && DateTime.Now > lastBatchSelectTime.AddSeconds(30)) || (DateTime.Now > lastReportRenderTime && DateTime.Now > lastMouseMoveTime.AddSeconds(Properties.Settings.Default.ReportUpdateDelay));

					if (Properties.Settings.Default.DisplayFullscreenMetal) bTimer = true;
					if (reportUpdatePending && !reportUpdateInProgress && bTimer)
					{
						updateReports(true);
					}

					// Status bar and tray texts are rewritten only when an icon changed or the
					// caller forces it.
					if (updateTreeview || forceUpdate)
					{
						notifyIcon1.BalloonTipText = String.Format(Properties.Resources.UnitsConnected, connectedUnits);

						statusStrip1.Items[0].Text = String.Format(Properties.Resources.UnitsConnected, connectedUnits);

						if (selectedUnitNr > 0)
							statusStrip1.Items[1].Text = String.Format(Properties.Resources.Unit0Selected, selectedUnitNr);
						else
							statusStrip1.Items[1].Text = Properties.Resources.AllUnitsSelected;

						treeView1.Refresh();

				}
					
			}

				numActiveUnits = connectedUnits;
		}
			catch (Exception err)
			{
				LogMessageToFile("SetTreeViewBitmaps() :" + err.Message);
			}

			return connectedUnits;
		}

		private void timerViewer_Tick(object sender, EventArgs e)
		{

		}
	}

}
