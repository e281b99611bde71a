/*
 * Keeps one Form1 running for the whole test class on its own STA thread, over a device list with
 * two simulated Shark-2 units, and tests the unit jobs: adding, configuring, deleting, saving and
 * loading units, starting and stopping them, counters, logs, the remote screen and clock sync.
 * UnitJobsFixture owns the directory, the simulator and the form's thread, and each test's
 * constructor calls Reset to bring devices.csv, the settings and the connections back to the base
 * state. Tests drive the form by calling its handlers through reflection on its thread. They post
 * handlers that open modal dialogs and answer those dialogs from the test thread through WaitForm,
 * AnswerMessage and AnswerFileDialog. Progress is checked by polling the form's state and counting
 * lines in the simulator's output.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using SharkNet2cs.Properties;
using Xunit;

namespace SharkNet2cs.Tests
{
    /// <summary>
    /// One Form1, run by Application.Run on its own thread as Main runs it, on a devices.csv whose units 1 and 2 are
    /// UnitSimFixture's Shark-2 units on COM1 and COM2 (COM3 is free for a new unit). The tests reach the form
    /// through Invoke, and answer its modal dialogs from outside while the form's thread runs them.
    /// </summary>
    public class UnitJobsFixture : IDisposable
    {
        public const string Header = "UnitNr;UnitType;UID;UnitName;Description;ComPort;BaudRate;UnitActive;DatabaseName;AnalysisDataSend;ImageDirectory";
        /// <summary>
        /// The exact lines that Reset compares devices.csv with, so any test that changes the file
        /// causes a reload before the next test. Unit 2 carries a nonzero UID, which the configure
        /// test expects to be kept.
        /// </summary>
        public static readonly string[] BaseDevices = {
            "Sep=;", Header,
            "1;2;0;Line A;first;1;115200;1;;0;",
            "2;2;91625968898;Line B;second;2;230400;1;;0;" };

        public readonly string Dir;
        public readonly UnitSimFixture Sim;
        public Form1 Form;
        private readonly Thread _ui;
        /// <summary>
        /// Captured when the field initializers run, before the constructor changes UnitTimeout, so
        /// Dispose can restore the earlier value.
        /// </summary>
        private readonly int _unitTimeout = Settings.Default.UnitTimeout;

        public UnitJobsFixture()
        {
            // The trailing separator lets file names be joined with +.
            Dir = Path.Combine(Path.GetTempPath(), "unitjobs-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(Dir);
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", Dir);
            Settings s = Settings.Default;
            s.ProgramLocked = false;
            s.CombiSystem = false;
            s.AnalysisDataSendAllUnits = false;
            s.LoggingInFile = false;
            s.SyncTimeNow = false;
            s.DisplayFullscreenMetal = false;
            s.Language = "en-US";
            // Changed here for the whole class and put back in Dispose.
            s.UnitTimeout = 4;
            // Written before the simulator and form start, because the form loads this file when
            // it starts.
            File.WriteAllLines(Dir + "devices.csv", BaseDevices);
            Sim = new UnitSimFixture();

            _ui = new Thread(() =>
            {
                // An empty argument array means the form starts without command-line options.
                Form = new Form1 { cmd_args = new string[0] };
                Application.Run(Form);
            }) { IsBackground = true };
            _ui.SetApartmentState(ApartmentState.STA);
            _ui.Start();
            try
            {
                // Form is assigned on the UI thread, so it is checked for null first, and the
                // handle must exist before Invoke can be used.
                Assert.True(WaitFor(() => Form != null && Form.IsHandleCreated && Ui(() => Form.Visible), 60000), "Form1 did not start");
                Assert.True(WaitFor(() => Connected(0) && Connected(1), 30000), "units did not connect");
            }
            catch
            {
                Dispose();      // xunit does not dispose a fixture whose constructor failed
                throw;
            }
        }

        public void Dispose()
        {
            try
            {
                // Closed on the form's thread, with forcedAppClose set first. Any failure here is
                // swallowed, so the simulator is still disposed and the timeout restored.
                if (Form != null && Form.IsHandleCreated) Ui(() => { Form.forcedAppClose = true; Form.Close(); });
                _ui.Join(15000);
            }
            catch { }
            Sim.Dispose();
            Settings.Default.UnitTimeout = _unitTimeout;
            Settings.Default.Save();
        }

        public static bool WaitFor(Func<bool> condition, int ms = 20000) { return UnitLayerTests.WaitFor(condition, ms); }

        public T Ui<T>(Func<T> f) { return (T)Form.Invoke(f); }
        public void Ui(Action a) { Form.Invoke(a); }
        /// <summary>Runs a handler on the form's thread without waiting, for handlers that open a modal dialog.</summary>
        public void Post(Action a) { Form.BeginInvoke(a); }

        /// <summary>
        /// Returns null for an unknown name, and the later Invoke on it then throws
        /// NullReferenceException.
        /// </summary>
        private static MethodInfo Method(string name)
        {
            return typeof(Form1).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance);
        }

        /// <summary>Calls a Form1 handler (sender, EventArgs.Empty) on the form's thread, as a click does.</summary>
        public void Click(string handler) { Ui(() => Method(handler).Invoke(Form, new object[] { null, EventArgs.Empty })); }
        /// <summary>
        /// Like Click but posted, for handlers that open a modal dialog.
        /// </summary>
        public void PostClick(string handler) { Post(() => Method(handler).Invoke(Form, new object[] { null, EventArgs.Empty })); }
        /// <summary>
        /// Passes args as given, so a handler's own event arguments can be supplied, as the key
        /// tests do.
        /// </summary>
        public void Call(string name, params object[] args) { Ui(() => Method(name).Invoke(Form, args)); }

        public T Field<T>(string name)
        {
            return (T)typeof(Form1).GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(Form);
        }

        public static T Field<T>(object o, string name)
        {
            return (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(o);
        }

        /// <summary>
        /// A unit counts as connected only when the coordinator reports a connection and its status
        /// is 1.
        /// </summary>
        public bool Connected(int row) { return Form._coordinator.SharkUnitConnection(row) && Form._coordinator.GetUnitStatus(row) == 1; }

        /// <summary>The tree's icon of the unit in the given device row, as timer1 sets it.</summary>
        public int TreeIcon(int row) { return Ui(() => Field<TreeNode[]>("tvBaseNode")[row].ImageIndex); }

        /// <summary>
        /// Copied to a list on the form's thread, so the test thread gets a snapshot rather than
        /// the live collection.
        /// </summary>
        public List<TreeNode> UnitNodes()
        {
            return Ui(() => Field<TreeView>("treeView1").Nodes[0].Nodes.Cast<TreeNode>().ToList());
        }

        /// <summary>Selects the unit's node in the tree, as a click on it does.</summary>
        public void SelectUnit(int unitNr)
        {
            Ui(() =>
            {
                TreeView tree = Field<TreeView>("treeView1");
                // First throws when no node's Tag converts to the unit number.
                tree.SelectedNode = tree.Nodes[0].Nodes.Cast<TreeNode>().First(n => Convert.ToInt32(n.Tag) == unitNr);
            });
        }

        public void ShowTab(string page) { Ui(() => Field<TabControl>("tabControl1").SelectedTab = Field<TabPage>(page)); }

        /// <summary>
        /// Read fresh each time, so it shows what the form last saved.
        /// </summary>
        public string[] DevicesCsv() { return File.ReadAllLines(Dir + "devices.csv"); }

        /// <summary>Waits for a visible modal dialog other than Form1 that matches.</summary>
        public Form WaitForm(Func<Form, bool> match, int ms = 20000)
        {
            Form found = null;
            // LastOrDefault takes the most recently opened match, so a message box opened over the
            // unit dialog is found before the dialog itself.
            Assert.True(WaitFor(() => (found = Ui(() => Application.OpenForms.Cast<Form>().LastOrDefault(f => !(f is Form1) && f.Visible && match(f)))) != null, ms), "no dialog");
            return found;
        }

        /// <summary>The text of a message box (Mono's MessageBox form keeps it in a field), or null for other forms.</summary>
        public static string MessageText(Form f)
        {
            // Only a form type with a msgbox_text field is treated as a message box.
            FieldInfo fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            return fi == null ? null : (string)fi.GetValue(f);
        }

        /// <summary>Waits for a message box, answers it with the result and returns its text.</summary>
        public string AnswerMessage(DialogResult result = DialogResult.OK)
        {
            Form box = WaitForm(f => MessageText(f) != null);
            string text = MessageText(box);
            // Setting DialogResult on a modal form closes it and ends its ShowDialog with that
            // result.
            Ui(() => box.DialogResult = result);
            // Waiting until the box is hidden makes sure the handler has gone on before the test
            // acts again.
            Assert.True(WaitFor(() => !Ui(() => box.Visible)), "message box stayed open");
            return text;
        }

        public static IEnumerable<Control> AllControls(Control c)
        {
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (Control d in AllControls(child)) yield return d;
            }
        }

        /// <summary>Answers a file dialog: the file name typed into its name box, then Open or Save.</summary>
        public void AnswerFileDialog(string path)
        {
            // A file dialog is recognized by its editable name combo box, in DropDown style.
            Form dialog = WaitForm(f => AllControls(f).OfType<ComboBox>().Any(c => c.DropDownStyle == ComboBoxStyle.DropDown));
            // Posted, because pressing Open or Save lets the posted handler go on, and it may open
            // a message box of its own.
            Post(() =>
            {
                AllControls(dialog).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
                AllControls(dialog).OfType<Button>().First(b => b.Text.Replace("&", "") == "Open" || b.Text.Replace("&", "") == "Save").PerformClick();
            });
        }

        /// <summary>File/Load with the given device list, then waits until its units run.</summary>
        public void LoadDevices(string[] lines)
        {
            string file = Dir + "load-" + Guid.NewGuid().ToString("N") + ".csv";
            File.WriteAllLines(file, lines);
            PostClick("loadToolStripMenuItem_Click");
            AnswerFileDialog(file);
            // Only lines that start with digits and a semicolon are units. For BaseDevices plus a
            // "3;..." row that gives 3, and "Sep=;" and the header are not counted.
            int units = lines.Count(l => Regex.IsMatch(l, @"^\d+;"));
            // Waits until the tree shows that many units and rows 0 up to units-1 are all
            // connected.
            Assert.True(WaitFor(() => UnitNodes().Count == units && Enumerable.Range(0, units).All(Connected), 30000), "loaded units did not run");
        }

        /// <summary>Puts the form back to the base device list with all units running, nothing locked.</summary>
        public void Reset()
        {
            // Restores the directory variable, since other test classes in the process may have
            // set it to their own directory.
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", Dir);
            Settings.Default.ProgramLocked = false;
            Settings.Default.LoggingInFile = false;
            Settings.Default.SyncTimeNow = false;
            // Reloads only when the file differs, so tests that leave the list unchanged do not
            // pay for a reload.
            if (!DevicesCsv().SequenceEqual(BaseDevices))
                LoadDevices(BaseDevices);
            if (!(Connected(0) && Connected(1)))
            {
                // Start all runs only when a unit is not connected, for example after a stop test.
                Click("startAllToolStripMenuItem_Click");
                Assert.True(WaitFor(() => Connected(0) && Connected(1), 30000), "units did not restart");
            }
            // Icon 1 is the running icon that the tree must show again before the next test
            // starts.
            Assert.True(WaitFor(() => TreeIcon(0) == 1 && TreeIcon(1) == 1));
            ShowTab("tabPage5");
        }

        /// <summary>
        /// Counts every occurrence of the escaped text in the simulator output, not only the lines
        /// that contain it.
        /// </summary>
        public int Count(string text) { return Regex.Matches(Sim.Output, Regex.Escape(text)).Count; }
    }

    public class UnitJobsTests : IClassFixture<UnitJobsFixture>
    {
        private readonly UnitJobsFixture F;

        /// <summary>
        /// Runs before every test, and Reset returns the shared form to the base list with both
        /// units running.
        /// </summary>
        public UnitJobsTests(UnitJobsFixture fixture)
        {
            F = fixture;
            F.Reset();
        }

        /// <summary>
        /// Reads a dialog's control field by name through reflection.
        /// </summary>
        private static T Ctl<T>(Form dialog, string name) { return UnitJobsFixture.Field<T>(dialog, name); }

        private void PressOk(Form dialog)
        {
            // The button is found on the form's thread. The click is posted because OK may open a
            // message box modally.
            Button ok = F.Ui(() => UnitJobsFixture.AllControls(dialog).OfType<Button>().First(b => b.Text == "OK"));
            F.Post(() => ok.PerformClick());
        }

        [Fact]
        public void NewUnitIsRefusedOnAUsedNumberOrPortThenAddedSavedShownAndStarted()
        {
            F.PostClick("toolStripButton1_Click");
            Form dialog = F.WaitForm(f => f is UnitConfigForm);
            F.Ui(() =>
            {
                Ctl<TextBox>(dialog, "textBoxName").Text = "Line C";
                Ctl<TextBox>(dialog, "textBoxDescription").Text = "third";
                Ctl<NumericUpDown>(dialog, "numericComPort").Value = 3;
            });
            PressOk(dialog);                                            // unit number 1 is in use
            // With the unit number left at its default, the dialog refuses number 1, which is
            // already in use.
            Assert.Equal(Resources.SharkNetNumberAlreadyUsed, F.AnswerMessage());

            F.Ui(() =>
            {
                // Unit number 3 is free now, but COM1 already belongs to unit 1.
                Ctl<NumericUpDown>(dialog, "numericUnitNr").Value = 3;
                Ctl<NumericUpDown>(dialog, "numericComPort").Value = 1;
            });
            PressOk(dialog);                                            // COM1 is unit 1's
            Assert.Equal(Resources.ComPortAlreadyUsed, F.AnswerMessage());
            // A refusal leaves the unit dialog open with its entries, so the test can fix them and
            // press OK again.
            Assert.True(F.Ui(() => dialog.Visible));

            F.Ui(() => Ctl<NumericUpDown>(dialog, "numericComPort").Value = 3);
            PressOk(dialog);
            Assert.True(UnitJobsFixture.WaitFor(() => !F.Ui(() => dialog.Visible)), "dialog stayed open");

            // The saved row shows the values the dialog filled in by default: type 2, UID 0, baud
            // 115200, active.
            Assert.Contains("3;2;0;Line C;third;3;115200;1;;0;", F.DevicesCsv());
            Assert.True(UnitJobsFixture.WaitFor(() => F.UnitNodes().Any(n => n.Text == "Line C" && (int)n.Tag == 3)));
            // The new unit is the third device row, index 2.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Connected(2) && F.TreeIcon(2) == 1, 30000), "new unit not started");
        }

        [Fact]
        public void ConfigureUnitShowsItsEntriesAndSavesTheChangeKeepingItsUid()
        {
            F.SelectUnit(2);
            F.PostClick("toolStripButton8_Click");
            Form dialog = F.WaitForm(f => f is UnitConfigForm);
            object[] shown = F.Ui(() => new object[] {
                Ctl<NumericUpDown>(dialog, "numericUnitNr").Value, Ctl<NumericUpDown>(dialog, "numericUnitNr").Enabled,
                Ctl<TextBox>(dialog, "textBoxName").Text, Ctl<TextBox>(dialog, "textBoxDescription").Text,
                Ctl<ComboBox>(dialog, "comboBoxType").SelectedValue, Ctl<NumericUpDown>(dialog, "numericComPort").Value,
                Ctl<ComboBox>(dialog, "comboBoxBaudRate").SelectedItem, Ctl<CheckBox>(dialog, "checkBoxActive").Checked });
            // NumericUpDown values are decimal, hence 2m. The unit number is shown but cannot be
            // changed when an existing unit is configured.
            Assert.Equal(new object[] { 2m, false, "Line B", "second", 2, 2m, 230400, true }, shown);
            F.Ui(() =>
            {
                Ctl<TextBox>(dialog, "textBoxName").Text = "Line B2";
                Ctl<TextBox>(dialog, "textBoxDescription").Text = "changed";
            });
            PressOk(dialog);
            Assert.True(UnitJobsFixture.WaitFor(() => !F.Ui(() => dialog.Visible)), "dialog stayed open");

            // Name and description change, while the UID 91625968898 and the other fields are
            // kept.
            Assert.Contains("2;2;91625968898;Line B2;changed;2;230400;1;;0;", F.DevicesCsv());
            // The description appears as the first child node under the unit's node.
            Assert.True(UnitJobsFixture.WaitFor(() => F.UnitNodes().Any(n => n.Text == "Line B2" && n.Nodes[0].Text == "changed")));
            Assert.True(UnitJobsFixture.WaitFor(() => F.Connected(0) && F.Connected(1), 30000), "units not restarted");
        }

        [Fact]
        public void DeviceListIsSavedAndLoadedAsCsvAndAWrongFileIsRefused()
        {
            string saved = F.Dir + "saved-" + Guid.NewGuid().ToString("N") + ".csv";
            F.PostClick("saveToolStripMenuItem_Click");
            F.AnswerFileDialog(saved);
            // Waits for all four lines, because the save runs on the form's thread after the
            // dialog closes.
            Assert.True(UnitJobsFixture.WaitFor(() => File.Exists(saved) && File.ReadAllLines(saved).Length == 4));
            Assert.Equal(UnitJobsFixture.BaseDevices, File.ReadAllLines(saved));

            string wrong = F.Dir + "wrong.csv";
            // A comma-separated file without the expected header is refused.
            File.WriteAllLines(wrong, new[] { "Nr,Name", "1,x" });
            F.PostClick("loadToolStripMenuItem_Click");
            F.AnswerFileDialog(wrong);
            Assert.Equal("Unable to load file.", F.AnswerMessage());
            // A refused load leaves devices.csv as it was.
            Assert.Equal(UnitJobsFixture.BaseDevices, F.DevicesCsv());

            F.LoadDevices(UnitJobsFixture.BaseDevices.Concat(new[] { "3;2;0;Line C;third;3;115200;1;;0;" }).ToArray());
            Assert.Equal("Line C", F.UnitNodes()[2].Text);
            Assert.Equal("3;2;0;Line C;third;3;115200;1;;0;", F.DevicesCsv().Last());
        }

        [Fact]
        public void DeleteUnitAfterConfirmationRemovesItAndRestartsTheOthers()
        {
            // Loads a third unit first, so deleting it brings the list back to the base lines.
            F.LoadDevices(UnitJobsFixture.BaseDevices.Concat(new[] { "3;2;0;Line C;third;3;115200;1;;0;" }).ToArray());
            F.SelectUnit(3);
            F.PostClick("deleteToolStripMenuItem_Click");
            // Deleting asks for confirmation, and the answer is OK.
            Assert.Equal(Resources.UnitsDeleteBox, F.AnswerMessage(DialogResult.OK));
            Assert.True(UnitJobsFixture.WaitFor(() => F.UnitNodes().Count == 2));
            Assert.Equal(UnitJobsFixture.BaseDevices, F.DevicesCsv());
            Assert.True(UnitJobsFixture.WaitFor(() => F.Connected(0) && F.Connected(1), 30000), "units not restarted");
            // The deleted unit's row no longer has a connection.
            Assert.False(F.Form._coordinator.SharkUnitConnection(2));
        }

        [Fact]
        public void UnitsStopAndStartOneOrAllAndTheTreeIconsFollow()
        {
            F.SelectUnit(1);
            F.Click("stopToolStripMenuItem_Click");
            // Icon 0 and status 0 for the stopped unit. The other unit keeps running.
            Assert.True(UnitJobsFixture.WaitFor(() => F.TreeIcon(0) == 0 && F.Form._coordinator.GetUnitStatus(0) == 0));
            Assert.Equal(1, F.TreeIcon(1));
            // This handler starts the selected unit again.
            F.Click("configureStartToolStripMenuItem_Click");
            Assert.True(UnitJobsFixture.WaitFor(() => F.Connected(0) && F.TreeIcon(0) == 1, 30000));

            F.Click("toolStripButton4_Click");                       // stop all
            Assert.True(UnitJobsFixture.WaitFor(() => F.TreeIcon(0) == 0 && F.TreeIcon(1) == 0));
            // The status text must show zero connected units after stop all.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Ui(() => F.Field<StatusStrip>("statusStrip1").Items[0].Text) == string.Format(Resources.UnitsConnected, 0)));
            F.Click("toolStripButton3_Click");                       // start all
            Assert.True(UnitJobsFixture.WaitFor(() => F.Connected(0) && F.Connected(1) && F.TreeIcon(0) == 1 && F.TreeIcon(1) == 1, 30000));
        }

        [Fact]
        public void UnitThatStopsAnsweringShowsDisconnectedAndReconnects()
        {
            // Silent until it is seen disconnected, then it answers again.
            F.Sim.Command("2 silent 600");
            try
            {
                // Icon 5 marks a unit that has lost its connection, while unit 1 keeps icon 1.
                Assert.True(UnitJobsFixture.WaitFor(() => F.TreeIcon(1) == 5 && !F.Form._coordinator.SharkUnitConnection(1), 30000), "not shown disconnected");
                Assert.Equal(1, F.TreeIcon(0));
            }
            finally
            {
                // In finally, so the simulator answers again even when an assertion fails, and
                // later tests do not inherit a silent unit.
                F.Sim.Command("2 silent 0");
            }
            Assert.True(UnitJobsFixture.WaitFor(() => F.Connected(1) && F.TreeIcon(1) == 1, 30000), "did not reconnect");
            // The unit's error log keeps the disconnection after the unit has reconnected.
            Assert.Contains(F.Form._coordinator.GetErrorLog(1, true).Cast<string>(), l => l.Contains("Unit not connected."));
        }

        [Fact]
        public void ServiceViewShowsCountersAndLogsAndWritesLogFiles()
        {
            F.SelectUnit(1);
            F.ShowTab("tabPage5");
            DataGridView grid = F.Field<DataGridView>("dataGridView2");
            // The counter before the simulated detection, so the grid must show exactly one more.
            int metal = F.Form._coordinator.GetUnitMetalCounter(0);
            F.Sim.Command("1 metal");
            // Grid cells hold strings, so the expected count is compared as text.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Ui(() => (string)grid.Rows[0].Cells["MetalCounter"].Value) == (metal + 1).ToString()));
            Assert.True(UnitJobsFixture.WaitFor(() => F.Ui(() => int.Parse((string)grid.Rows[0].Cells["TotalCounter"].Value) > 0)));
            Assert.True(UnitJobsFixture.WaitFor(() => F.Ui(() => F.Field<RichTextBox>("richTextBox1").Text).Contains(">> #000000!")));
            Assert.Contains("Unit connected.", F.Ui(() => F.Field<RichTextBox>("richTextBox2").Text));

            string logs = F.Dir + "Logs";
            Func<string[]> cmdLogs = () => Directory.Exists(logs) ? Directory.GetFiles(logs, "log_cmd_unit_001_*.txt") : new string[0];
            // Old log files are deleted first, so only a file written after logging is switched on
            // can pass the check.
            foreach (string f in cmdLogs()) File.Delete(f);
            // Checking the box on the form's thread turns on the LoggingInFile setting, which the
            // next line confirms.
            F.Ui(() => F.Field<CheckBox>("checkBoxLoggingInFile").Checked = true);
            try
            {
                Assert.True(Settings.Default.LoggingInFile);
                Assert.True(UnitJobsFixture.WaitFor(() => cmdLogs().Any(f => File.ReadAllText(f).Contains("#000000!"))), "no command log file");
            }
            finally
            {
                // In finally, so logging to file is off again even when the check fails.
                F.Ui(() => F.Field<CheckBox>("checkBoxLoggingInFile").Checked = false);
            }
            Assert.False(Settings.Default.LoggingInFile);
        }

        [Fact]
        public void CountersOfTheSelectedUnitAndOfAllUnitsAreReset()
        {
            F.Sim.Command("1 metal");
            F.Sim.Command("2 metal");
            Assert.True(UnitJobsFixture.WaitFor(() => F.Form._coordinator.GetUnitMetalCounter(0) > 0 && F.Form._coordinator.GetUnitMetalCounter(1) > 0));
            // Baselines taken first, so each later count expects exactly one new reset line for
            // its unit.
            int products1 = F.Count("unit 1: PRODUCT COUNTER RESET"), products2 = F.Count("unit 2: PRODUCT COUNTER RESET");

            F.SelectUnit(1);
            F.Click("resetMetalCounterToolStripMenuItem_Click");
            F.Click("resetProductCounterToolStripMenuItem_Click");
            // The single-unit resets clear only unit 1: its metal counter becomes 0 and one
            // product reset line appears.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Form._coordinator.GetUnitMetalCounter(0) == 0 && F.Count("unit 1: PRODUCT COUNTER RESET") == products1 + 1));
            // The third sub node of the first unit shows the metal count text with 0.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Ui(() => F.Field<TreeNode[][]>("tvSubNode")[0][2].Text) == Resources.MetalCount + "0"));
            Assert.True(F.Form._coordinator.GetUnitMetalCounter(1) > 0);
            Assert.Equal(products2, F.Count("unit 2: PRODUCT COUNTER RESET"));

            // Time of the reset for all units, used to bound the product counter that counts up
            // again afterwards.
            DateTime reset = DateTime.Now;
            F.Click("resetAllMetalCountersToolStripMenuItem_Click");
            F.Click("resetAllProductCountersToolStripMenuItem_Click");
            Assert.True(UnitJobsFixture.WaitFor(() => F.Form._coordinator.GetUnitMetalCounter(1) == 0 && F.Count("unit 2: PRODUCT COUNTER RESET") == products2 + 1));
            // The stand-in counts a product a second from its start, and from zero again after the reset.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Form._coordinator.GetUnitTotalCounter(1) <= (DateTime.Now - reset).TotalSeconds + 1));
        }

        /// <summary>The unit's screen as Form1 draws it into the remote view (at 82,32), as bytes a pixel.</summary>
        private byte[] UnitScreen(PictureBox box)
        {
            return F.Ui(() =>
            {
                // Reads a 320 by 240 area starting at 82,32 of the picture box image, on the
                // form's thread.
                Bitmap image = (Bitmap)box.Image;
                byte[] b = new byte[320 * 240];
                for (int y = 0; y < 240; y++)
                    for (int x = 0; x < 320; x++)
                        b[y * 320 + x] = image.GetPixel(82 + x, 32 + y).GetBrightness() < 0.5f ? (byte)1 : (byte)0;
                return b;
            });
        }

        /// <summary>The rows below the unit's clock and counter lines, where its screen lists what it received.</summary>
        private static byte[] Events(byte[] screen) { return screen.Skip(320 * 72).ToArray(); }

        [Fact]
        public void RemoteScreenShowsTheUnitAndPassesClicksAndKeys()
        {
            F.SelectUnit(1);
            F.ShowTab("tabPage7");
            PictureBox box = F.Field<PictureBox>("pictureBoxS2Screen");
            // The screen counts as drawn once any dark pixel appears in its top 20 rows.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Ui(() => box.Visible) && UnitScreen(box).Take(320 * 20).Any(p => p == 1)), "no screen");
            // Taken before the click, to check that the list of received input changes afterwards.
            byte[] before = Events(UnitScreen(box));

            int keys = F.Count("unit 1: KEY ");
            // The click handler gets no mouse arguments, so the point is given through the cursor
            // position, converted from box to screen coordinates.
            F.Ui(() => Cursor.Position = box.PointToScreen(new Point(55, 90)));     // left column, first soft key
            F.Click("pictureBoxS2Screen_Click");
            // Exactly one key line must be added for one click.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Count("unit 1: KEY 0010") > 0 && F.Count("unit 1: KEY ") == keys + 1));
            Assert.True(UnitJobsFixture.WaitFor(() => !Events(UnitScreen(box)).SequenceEqual(before)), "screen did not change");

            F.Ui(() => Cursor.Position = box.PointToScreen(new Point(440, 254)));    // right column, bottom key
            F.Click("pictureBoxS2Screen_Click");
            Assert.True(UnitJobsFixture.WaitFor(() => F.Count("unit 1: KEY 8000") > 0));

            F.Call("tabControl1_KeyDown", null, new KeyEventArgs(Keys.PageUp));
            // The expected key code is the enum value written as four uppercase hex digits.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Count("unit 1: KEY " + ((int)MyMenuState.mIncrement).ToString("X4")) > 0));
            F.Call("tabControl1_KeyPress", null, new KeyPressEventArgs('a'));
            // A typed letter reaches the unit as key 0041 with REPEAT.
            Assert.True(UnitJobsFixture.WaitFor(() => F.Count("unit 1: KEY 0041 REPEAT") > 0));
            // A letter typed on the screen is the unit's, not the mnemonic of a menu (About here).
            Assert.True(F.Ui(() => F.Field<TabControl>("tabControl1").Focused));
            object handled = null;
            // Posted, and the result is read by polling. A false result means no menu took the
            // letter as its mnemonic.
            F.Post(() => handled = typeof(Form1).GetMethod("ProcessMnemonic", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(F.Form, new object[] { 'a' }));
            Assert.True(UnitJobsFixture.WaitFor(() => handled != null, 5000), "a menu took the letter");
            Assert.False((bool)handled);
            // Returns to the service tab, which Reset also selects.
            F.ShowTab("tabPage5");
        }

        [Fact]
        public void TimeIsSyncedAtOnceWhenAskedAndThenHourly()
        {
            // Baselines of clock-set lines for both units.
            int sync1 = F.Count("unit 1: CLOCK SET"), sync2 = F.Count("unit 2: CLOCK SET");
            Settings.Default.SyncTimeNow = true;
            Assert.True(UnitJobsFixture.WaitFor(() => F.Count("unit 1: CLOCK SET") > sync1 && F.Count("unit 2: CLOCK SET") > sync2));
            // The form clears the flag once it has synced.
            Assert.False(Settings.Default.SyncTimeNow);
            // Takes the time of the last clock set for unit 1, which must lie within 10 s of now.
            string set = Regex.Matches(F.Sim.Output, @"unit 1: CLOCK SET (\S+ \S+)").Cast<Match>().Last().Groups[1].Value;
            DateTime clock = DateTime.ParseExact(set, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            Assert.True(Math.Abs((clock - DateTime.Now).TotalSeconds) < 10);
            DateTime next = F.Ui(() => F.Field<DateTime>("nextTimeSync"));
            // After a sync, the next one is planned about an hour ahead, between 59 and 61 minutes
            // from now.
            Assert.InRange(next, DateTime.Now.AddMinutes(59), DateTime.Now.AddMinutes(61));

            sync1 = F.Count("unit 1: CLOCK SET");
            Thread.Sleep(2000);
            // Two seconds without a new clock set show that no sync runs before nextTimeSync.
            Assert.Equal(sync1, F.Count("unit 1: CLOCK SET"));              // not again before the hour is up
            // Moving nextTimeSync into the past makes the hourly sync due at once.
            F.Ui(() => typeof(Form1).GetField("nextTimeSync", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(F.Form, DateTime.Now.AddSeconds(-1)));
            Assert.True(UnitJobsFixture.WaitFor(() => F.Count("unit 1: CLOCK SET") > sync1));
        }
    }
}
