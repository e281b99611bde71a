/*
 * Exercises the service functions of the main window through its own event handlers. Each test
 * writes a devices.csv for two units, shows Form1 and waits for both connections. Menu and button
 * handlers are called by reflection, and the modal dialogs they open are answered by Answer: a
 * WinForms timer, set up before the click, that finds each dialog by a button text, fills it and
 * clicks. The UnitSimFixture is shared by the class, so tests compare simulator output counts
 * before and after instead of expecting absolute numbers. Every setting is saved in the
 * constructor and written back in Dispose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using SharkNet2cs.EmailPushService;
using SharkNet2cs.Properties;
using Xunit;

namespace SharkNet2cs.Tests
{
    /// <summary>
    /// The service jobs of the window: restart and firmware update behind the level-4 password, configuration
    /// backup and restore, lock and unlock, the program configuration and the About box with the trial state.
    /// Form1 runs on a devices.csv whose units 1 and 2 are UnitSimFixture's Shark-2 units on COM1 and COM2.
    /// </summary>
    public class ServiceJobsTests : IClassFixture<UnitSimFixture>, IDisposable
    {
        /// <summary>
        /// The lock password; the constructor stores only its hash.
        /// </summary>
        private const string Password = "s3cret";
        private readonly UnitSimFixture _sim;
        private readonly string _dir;
        /// <summary>
        /// A snapshot of every setting's value, taken before this test changes anything.
        /// </summary>
        private readonly Dictionary<string, object> _settings = new Dictionary<string, object>();
        private Form1 _form;

        public ServiceJobsTests(UnitSimFixture sim)
        {
            _sim = sim;
            _dir = Path.Combine(Path.GetTempPath(), "service-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(_dir);
            // Only the light directory moves to the test folder, where devices.csv is written.
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", _dir);
            Settings s = Settings.Default;
            foreach (System.Configuration.SettingsProperty p in s.Properties)
                _settings[p.Name] = s[p.Name];                              // put back after the test
            // The lock password is kept as its hash, and the dialogs compare the typed text
            // against it.
            s.LockHash = PassHash.GetHash(Password);
            s.ProgramLocked = false;
            s.CombiSystem = false;
            s.AnalysisDataSendAllUnits = false;
            s.Language = "en-US";
            s.NetName = "";
            s.Save();
        }

        public void Dispose()
        {
            // The form is closed before the settings are written back.
            Close(_form);
            foreach (KeyValuePair<string, object> p in _settings)
                Settings.Default[p.Key] = p.Value;
            Settings.Default.Save();
        }

        private void StartForm()
        {
            _form = StartForm(_dir, false);
        }

        /// <summary>Starts Form1 as Main does on units 1 and 2 (UnitSimFixture's Shark-2 units on COM1 and COM2), unit 1
        /// with analysis data or not, and waits for both.</summary>
        internal static Form1 StartForm(string dir, bool analysisData)
        {
            // Unit 1's analysis-data column follows the argument. Both units are type 2 at 230400
            // baud on ports 1 and 2.
            File.WriteAllLines(dir + "devices.csv", new[] {
                "Sep=;",
                "UnitNr;UnitType;UID;UnitName;Description;ComPort;BaudRate;UnitActive;DatabaseName;AnalysisDataSend;ImageDirectory",
                "1;2;91625968897;Line A;first;1;230400;1;SHARKNET2;" + (analysisData ? "1" : "0") + ";",
                "2;2;91625968898;Line B;second;2;230400;1;SHARKNET2;0;" });
            Form1 form = new Form1();
            form.cmd_args = new string[0];
            form.Show();
            // Pumps until connections 0 and 1 both report connected, failing the test otherwise.
            Assert.True(UnitLayerTests.Pump(() => form._coordinator.SharkUnitConnection(0) && form._coordinator.SharkUnitConnection(1)), "units did not connect");
            return form;
        }

        internal static void Close(Form1 form)
        {
            if (form != null)
            {
                form.forcedAppClose = true;
                form.Close();
                form.Dispose();
            }
        }


        private T Field<T>(string name)
        {
            // Reads any instance field of Form1, public or not. An unknown name makes GetValue
            // throw.
            return (T)typeof(Form1).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).GetValue(_form);
        }

        /// <summary>Calls a Form1 event handler as its control does.</summary>
        private void Click(string handler)
        {
            // The form itself is passed as the sender, with empty event args.
            typeof(Form1).GetMethod(handler, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(_form, new object[] { _form, EventArgs.Empty });
        }

        /// <summary>Selects the unit's node in the tree (0: the root node, i.e. all units).</summary>
        private void SelectUnit(int unitNr)
        {
            TreeView tree = Field<TreeView>("treeView1");
            // Unit nodes are the root's children, matched by their Tag read as a unit number.
            tree.SelectedNode = unitNr == 0 ? tree.Nodes[0] : tree.Nodes[0].Nodes.Cast<TreeNode>().First(n => Convert.ToInt32(n.Tag) == unitNr);
        }

        private int Events(string text)
        {
            // The text is escaped so it matches literally; the count covers all simulator output
            // so far.
            return Regex.Matches(_sim.Output, Regex.Escape(text)).Count;
        }

        /// <summary>
        /// Answers the next dialogs in turn from inside their own modal loops: for each, the newest shown form
        /// (other than Form1 and those already closing) with a visible, enabled button of that text is filled
        /// and the button clicked. Returns the answered forms' captions and button texts.
        /// </summary>
        private static List<string> Answer(params Tuple<string, Action<Form>>[] steps)
        {
            List<string> seen = new List<string>();
            Queue<Tuple<string, Action<Form>>> queue = new Queue<Tuple<string, Action<Form>>>(steps);
            // A WinForms timer ticks on the UI thread, which keeps pumping inside each ShowDialog.
            // So the timer has to be started before the click that opens the first dialog.
            System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = 100 };
            // A 60 s budget for all the steps together.
            DateTime giveUp = DateTime.Now.AddSeconds(60);
            t.Tick += (s, e) =>
            {
                // With every step answered, the timer stops itself.
                if (queue.Count == 0) { t.Stop(); return; }
                if (DateTime.Now > giveUp)
                {
                    // A dialog nobody expected: close what is open so the test fails instead of hanging.
                    t.Stop();
                    // Every open form except Form1 is closed through BeginInvoke, so the modal
                    // loops return to the test.
                    foreach (Form f in Application.OpenForms.Cast<Form>().Where(x => !(x is Form1)).ToList())
                        f.BeginInvoke((Action)f.Close);
                    return;
                }
                // Newest form first. Form1, hidden forms and forms whose DialogResult is already
                // set are skipped, so a closing dialog is never answered twice.
                foreach (Form f in Application.OpenForms.Cast<Form>().Reverse().ToList())
                {
                    if (f is Form1 || !f.Visible || f.DialogResult != DialogResult.None) continue;
                    // The text is compared with '&' removed, so mnemonics do not matter; only the
                    // next step's text is looked for.
                    Button b = All(f).OfType<Button>().FirstOrDefault(x => x.Visible && x.Enabled && x.Text.Replace("&", "") == queue.Peek().Item1);
                    if (b == null) continue;
                    // Recorded as the caption, then the visible button texts, e.g. 'caption:
                    // OK,Cancel'.
                    seen.Add(f.Text + ": " + string.Join(",", All(f).OfType<Button>().Where(x => x.Visible).Select(x => x.Text.Replace("&", ""))));
                    Tuple<string, Action<Form>> step = queue.Dequeue();
                    // The fill action runs on the dialog before its button is clicked.
                    if (step.Item2 != null) step.Item2(f);
                    // Clicked from the message loop, not from this tick, so a dialog it opens gets answered too.
                    f.BeginInvoke((Action)b.PerformClick);
                    // At most one step is answered per tick.
                    return;
                }
            };
            t.Start();
            // seen is filled as the dialogs are answered, and callers read it after the click
            // returns.
            return seen;
        }

        private static Tuple<string, Action<Form>> Step(string button, Action<Form> fill = null)
        {
            return Tuple.Create(button, fill);
        }

        private static Tuple<string, Action<Form>> PasswordStep(string password)
        {
            // The dialog's first text box gets the password, then OK is clicked.
            return Step("OK", f => All(f).OfType<TextBox>().First().Text = password);
        }

        private static Tuple<string, Action<Form>> FileStep(string button, string path)
        {
            // The path goes into the first combo box with DropDown style, then the named button is
            // clicked.
            return Step(button, f => All(f).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path);
        }

        private static IEnumerable<Control> All(Control c)
        {
            // Depth first, with each control yielded before its children.
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (Control d in All(child)) yield return d;
            }
        }

        private static T Named<T>(Form f, string name) where T : Control
        {
            // Throws when no control of that type has the name.
            return All(f).OfType<T>().First(c => c.Name == name);
        }

        [Fact]
        public void RestartReachesTheSelectedUnitOrAllUnits()
        {
            StartForm();
            // Baselines, because the shared fixture's output persists across tests.
            int one = Events("unit 1: RESTART"), two = Events("unit 2: RESTART");
            SelectUnit(1);
            // The answer is set up before Click, which blocks while the dialog is open.
            Answer(PasswordStep(Password));
            Click("resetSHARK2ToolStripMenuItem_Click");
            Assert.True(UnitLayerTests.Pump(() => Events("unit 1: RESTART") == one + 1));
            // Unit 2 got no restart while unit 1 was selected.
            Assert.Equal(two, Events("unit 2: RESTART"));

            // All units: none selected in the tree.
            SelectUnit(0);
            Answer(PasswordStep(Password));
            Click("resetSHARK2ToolStripMenuItem_Click");
            Assert.True(UnitLayerTests.Pump(() => Events("unit 1: RESTART") == one + 2 && Events("unit 2: RESTART") == two + 1));
        }

        [Fact]
        public void WrongPasswordRestartsNothing()
        {
            StartForm();
            int before = Events(": RESTART");
            SelectUnit(1);
            // A wrong password, then the OK of the error box that follows.
            List<string> seen = Answer(PasswordStep("guess"), Step("OK"));
            Click("resetSHARK2ToolStripMenuItem_Click");
            Assert.Equal(2, seen.Count);
            // The second dialog has the application caption and only an OK button.
            Assert.Equal(Resources.ApplicationCaption + ": OK", seen[1]);     // the "invalid password" box
            // Pumps for 1.5 s on a condition that never holds, so a late restart would have time
            // to show up.
            UnitLayerTests.Pump(() => false, 1500);
            Assert.Equal(before, Events(": RESTART"));
        }

        [Fact]
        public void PasswordLevelsAndUnitChoice()
        {
            bool unitChoice = true;
            using (PasswordDialog level1 = new PasswordDialog(null, 1, 2))
            {
                // Level 1 with the right password; the step also records whether the unit box is
                // visible.
                Answer(Step("OK", f => { All(f).OfType<TextBox>().First().Text = Password; unitChoice = All(f).OfType<CheckBox>().Single().Visible; }));
                level1.ShowDialog();
                Assert.True(level1.pwdValidated);
                Assert.False(unitChoice);                                       // unlocking offers no unit choice
            }
            using (PasswordDialog level4 = new PasswordDialog(null, 4, 2))
            {
                Answer(Step("OK", f =>
                {
                    All(f).OfType<TextBox>().First().Text = Password;
                    CheckBox unitOnly = All(f).OfType<CheckBox>().Single();
                    unitChoice = unitOnly.Visible;
                    // Unchecking the unit box chooses all units, which reads back as 0.
                    unitOnly.Checked = false;
                }));
                level4.ShowDialog();
                Assert.True(level4.pwdValidated);
                Assert.True(unitChoice);
                Assert.Equal(0, level4.selectedUnit);                          // all units
            }
            using (PasswordDialog level4 = new PasswordDialog(null, 4, 2))
            {
                Answer(PasswordStep(Password));
                level4.ShowDialog();
                // Left checked, the box keeps the unit the dialog was given, 2.
                Assert.Equal(2, level4.selectedUnit);
            }
            using (PasswordDialog wrong = new PasswordDialog(null, 4, 2))
            {
                // The upper-cased password fails, so the check is case-sensitive.
                Answer(PasswordStep(Password.ToUpper()));
                wrong.ShowDialog();
                Assert.False(wrong.pwdValidated);
            }
            // Without a password set there is no password that passes (no master password).
            Settings.Default.LockHash = 0;
            using (PasswordDialog none = new PasswordDialog(null, 4, 0))
            {
                Answer(PasswordStep(""));
                none.ShowDialog();
                // With LockHash 0, even an empty password fails.
                Assert.False(none.pwdValidated);
            }
        }

        [Fact]
        public void FirmwareUpdateTransfersTheImageAndTheProgressFormClosesWhenDone()
        {
            StartForm();
            // A 4000-byte image filled from a seeded Random, so every run sends the same bytes.
            byte[] image = new byte[4000];
            new Random(7).NextBytes(image);
            string ldr = _dir + "fw.ldr";
            File.WriteAllBytes(ldr, image);
            int before = Events("unit 1: FIRMWARE OK 4000 BYTES");
            SelectUnit(1);
            // The password dialog, then the file dialog's Open with the image path.
            Answer(PasswordStep(Password), FileStep("Open", ldr));
            Click("updateShark2ToolStripMenuItem_Click");

            // The progress form is read from Form1's field once the handler returns.
            UpdateForm progress = Field<UpdateForm>("myUpdateForm");
            Assert.True(progress.Visible);
            Assert.Equal(1, progress.sharkNetNr);
            Assert.True(UnitLayerTests.Pump(() => Events("unit 1: FIRMWARE OK 4000 BYTES") == before + 1));
            ProgressBar[] bars = All(progress).OfType<ProgressBar>().ToArray();
            // The flash bar runs over 120 ticks of the 1 s timer after the transfer; the ticks are given here.
            for (int i = 0; i < 130 && progress.Visible; i++)
            {
                // timer1_Tick is Form1's handler, called directly in place of the 1 s timer.
                Click("timer1_Tick");
                // Halfway through, every bar has moved and at least one is full.
                if (i == 60)
                    Assert.True(bars.All(b => b.Value > 0) && bars.Any(b => b.Value == 100));
            }
            Assert.False(progress.Visible);
            Assert.True(bars.All(b => b.Value == 100));
            // One more tick after the progress form hides makes the update menu item enabled
            // again.
            Click("timer1_Tick");
            Assert.True(Field<ToolStripMenuItem>("updateShark2ToolStripMenuItem").Enabled);

            // The unit stays selected in the tree, but the dialog asks for all units: the window tracks them all.
            int two = Events("unit 2: FIRMWARE OK 4000 BYTES");
            // Unchecking the dialog's box chooses all units, even though unit 1 is still selected
            // in the tree.
            Answer(Step("OK", f => { All(f).OfType<TextBox>().First().Text = Password; All(f).OfType<CheckBox>().First().Checked = false; }), FileStep("Open", ldr));
            Click("updateShark2ToolStripMenuItem_Click");
            progress = Field<UpdateForm>("myUpdateForm");
            // sharkNetNr 0 stands for all units, and the caption matches that.
            Assert.Equal(0, progress.sharkNetNr);
            Assert.Equal(Resources.FirmwareUpdateAll, progress.Text);
            Assert.True(UnitLayerTests.Pump(() => Events("unit 1: FIRMWARE OK 4000 BYTES") == before + 2 && Events("unit 2: FIRMWARE OK 4000 BYTES") == two + 1));
        }

        [Fact]
        public void ConfigurationBackupIsSavedAndRestoredAfterConfirmation()
        {
            StartForm();
            SelectUnit(2);
            string file = _dir + "unit2.s2c";
            // The comment box gets its text, then the save dialog gets the path.
            Answer(Step("Save", f => All(f).OfType<TextBox>().Single().Text = "before the new line"), FileStep("Save", file));
            Click("buttonParaTransfer_Click");
            Assert.True(File.Exists(file));

            long uid = _form._coordinator.GetUniqueID(1);
            // The file is read the way the restore reads it: 33792 Int32 words, a CRC16 over them,
            // the save time in ticks and the comment. Nothing may follow.
            int[] words = new int[33792];
            using (BinaryReader r = new BinaryReader(File.OpenRead(file)))
            {
                for (int i = 0; i < words.Length; i++) words[i] = r.ReadInt32();
                Assert.Equal(new Crc16().ComputeChecksum(words), r.ReadUInt16());
                // The save time is within 5 minutes of now.
                Assert.True(Math.Abs((DateTime.Now - new DateTime(r.ReadInt64())).TotalMinutes) < 5);
                Assert.Equal("before the new line", r.ReadString());
                Assert.Equal(r.BaseStream.Length, r.BaseStream.Position);
            }
            // Two words of the block hold the unit's UID, high half first. Both are cast to uint
            // so that sign extension cannot spoil the combined long.
            Assert.Equal(uid, ((long)(uint)words[32779] << 32) | (uint)words[32780]);

            int written = Events("unit 2: CONFIG WRITTEN");
            string shown = null;
            // Confirm, open the file, record the text boxes of the details dialog, then a final
            // OK.
            List<string> seen = Answer(Step("OK"), FileStep("Open", file),
                Step("OK", f => shown = string.Join("|", All(f).OfType<TextBox>().Select(t => t.Text))),
                Step("OK"));
            Click("button13_Click");
            Assert.Equal(4, seen.Count);
            Assert.StartsWith("before the new line|", shown);
            // The UID is shown as 16 hex digits at the end.
            Assert.EndsWith("|" + uid.ToString("X16"), shown);
            // Unit 2 receives exactly one configuration write.
            Assert.True(UnitLayerTests.Pump(() => Events("unit 2: CONFIG WRITTEN") == written + 1));
        }

        /// <summary>Writes a backup file as the restore reads it: the words, their CRC, the date and the comment.</summary>
        private static void WriteBackup(string file, int[] words, ushort crc, string comment)
        {
            using (BinaryWriter w = new BinaryWriter(File.Create(file)))
            {
                foreach (int x in words) w.Write(x);
                w.Write(crc);
                w.Write(DateTime.Now.Ticks);
                // BinaryWriter writes the comment length-prefixed, the form ReadString expects.
                w.Write(comment);
            }
        }

        [Fact]
        public void RestoreRefusesWrongSizeOrCrcAndAsksOnAnotherUnitsUid()
        {
            StartForm();
            SelectUnit(1);
            int[] words = new int[33792];
            words[100] = 5;
            ushort crc = new Crc16().ComputeChecksum(words);
            string badCrc = _dir + "crc.s2c", shortFile = _dir + "short.s2c", otherUnit = _dir + "other.s2c";
            // The CRC has its lowest bit flipped.
            WriteBackup(badCrc, words, (ushort)(crc ^ 1), "x");
            // A zeroed file of a different length than a backup.
            File.WriteAllBytes(shortFile, new byte[135177]);
            WriteBackup(otherUnit, words, crc, "x");                        // UID 0, not unit 1's

            foreach (string file in new[] { badCrc, shortFile })
            {
                List<string> seen = Answer(Step("OK"), FileStep("Open", file), Step("OK"));
                Click("button13_Click");
                // Each refused file ends in a third dialog, an OK-only box with the application
                // caption.
                Assert.Equal(3, seen.Count);
                Assert.Equal(Resources.ApplicationCaption + ": OK", seen[2]);    // "configuration file corrupted"
            }
            // The third dialog, the warning, is answered No.
            List<string> asked = Answer(Step("OK"), FileStep("Open", otherUnit), Step("No"));
            Click("button13_Click");
            Assert.Equal(3, asked.Count);
            Assert.StartsWith(Resources.Warning + ":", asked[2]);               // the UID mismatch question
            // saveConfig stays false for unit 1, so no write was started.
            Assert.False(_form._coordinator.UnitConfig[0].saveConfig);          // no write started
        }

        [Fact]
        public void LockDisablesTheServiceFunctionsAndOnlyThePasswordUnlocks()
        {
            StartForm();
            string[] locked = { "configurationToolStripMenuItem", "configurationToolStripMenuItem1", "optionsNewUnitToolStripMenuItem", "updateShark2ToolStripMenuItem",
                "resetSHARK2ToolStripMenuItem", "presetProductNamesToolStripMenuItem", "databaseToolStripMenuItem", "backupToolStripMenuItem",
                "restoreToolStripMenuItem", "newToolStripMenuItem" };
            string[] buttons = { "toolStripButton1", "toolStripButton2", "toolStripButton3", "toolStripButton4", "toolStripButton6", "toolStripButton7", "toolStripButton8" };
            // Every listed menu item and toolbar button, plus the backup and restore buttons.
            Func<bool> allEnabled = () => locked.All(n => Field<ToolStripItem>(n).Enabled) && buttons.All(n => Field<ToolStripItem>(n).Enabled)
                && Field<Button>("buttonParaTransfer").Enabled && Field<Button>("button13").Enabled;
            Func<bool> noneEnabled = () => !locked.Any(n => Field<ToolStripItem>(n).Enabled) && !buttons.Any(n => Field<ToolStripItem>(n).Enabled)
                && !Field<Button>("buttonParaTransfer").Enabled && !Field<Button>("button13").Enabled;
            Assert.True(allEnabled());

            List<string> seen = Answer(Step("OK"));                         // "protection enabled", no password asked
            Click("toolStripButton5_Click");
            Assert.Single(seen);
            Assert.True(Settings.Default.ProgramLocked);
            Assert.True(noneEnabled());
            Click("timer1_Tick");                                           // the 1 s tick keeps them locked
            Assert.True(noneEnabled());

            // A wrong password and its error box leave the lock on and the items disabled.
            Answer(PasswordStep("guess"), Step("OK"));
            Click("toolStripButton5_Click");
            Assert.True(Settings.Default.ProgramLocked);
            Assert.True(noneEnabled());

            // The right password unlocks and enables everything again.
            Answer(PasswordStep(Password), Step("OK"));
            Click("toolStripButton5_Click");
            Assert.False(Settings.Default.ProgramLocked);
            Assert.True(allEnabled());
        }

        [Fact]
        public void ConfigurationIsEditedSavedAndApplied()
        {
            StartForm();
            // The program configuration dialog is filled by control name in a single step.
            Answer(Step("OK", f =>
            {
                Named<TextBox>(f, "NetName").Text = "Hall 7";
                Named<NumericUpDown>(f, "UnitTimeout").Value = 25;
                Named<TextBox>(f, "MailParamSmtpServer").Text = "127.0.0.1";
                Named<TextBox>(f, "MailUser").Text = "alerts";
                Named<TextBox>(f, "MailPassword").Text = "mailpw";
                Named<TextBox>(f, "NewPassword").Text = "n3w";
                Named<TextBox>(f, "ConfirmPassword").Text = "n3w";
            }));
            Click("toolStripButton2_Click");

            Settings s = Settings.Default;
            // The net name is added to the window title after ' - '.
            Assert.EndsWith(" - Hall 7", _form.Text);
            Assert.Equal("Hall 7", s.NetName);
            Assert.Equal(25, s.UnitTimeout);
            Assert.Equal("127.0.0.1", s.MailParamSmtpServer);
            Assert.NotEqual("alerts", s.MailParamSenderUsername);
            // The mail user and password are stored encrypted, and Decrypt gives back what was
            // typed.
            Assert.Equal("alerts", BasisEmailPushService.Decrypt(s.MailParamSenderUsername));
            Assert.Equal("mailpw", BasisEmailPushService.Decrypt(s.MailParamSenderPassword));
            // The new lock password is stored as its hash.
            Assert.Equal(PassHash.GetHash("n3w"), s.LockHash);

            // A language change asks for a restart; declining it keeps the running language.
            List<string> seen = Answer(Step("OK", f => Named<ComboBox>(f, "Language").SelectedItem = "de-DE"), Step("Cancel"));
            // The restart question is answered with Cancel.
            Click("configurationToolStripMenuItem_Click");
            Assert.Equal(2, seen.Count);
            Assert.Equal("en-US", s.Language);

            // A new password that the confirmation does not match stores nothing.
            Answer(Step("OK", f => { Named<TextBox>(f, "NetName").Text = "Hall 8"; Named<TextBox>(f, "NewPassword").Text = "a"; }), Step("OK"), Step("Cancel"));
            // The mismatch brings up an OK box, then Cancel leaves the dialog without saving, so
            // the net name stays as well.
            Click("configurationToolStripMenuItem_Click");
            Assert.Equal("Hall 7", s.NetName);
            Assert.Equal(PassHash.GetHash("n3w"), s.LockHash);
        }

        private string AboutLicenceLine()
        {
            string text = null;
            // All the About box's label texts, one per line; the last line is the licence line.
            Answer(Step("OK", f => text = string.Join("\n", All(f).OfType<Label>().Select(l => l.Text))));
            Click("aboutToolStripMenuItem_Click");
            Assert.Contains("Version " + typeof(Form1).Assembly.GetName().Version, text);
            return text.Split('\n').Last();
        }

        [Fact]
        public void AboutShowsTheTrialDaysLeftAndItsEnd()
        {
            // The form is created but not shown; only the About handler runs.
            _form = new Form1();
            Settings s = Settings.Default;
            s.SerialNumber = "1234-5678";                                   // no serial is accepted
            s.FitID = 82132411333266174;                                    // first start
            Assert.Equal(string.Format(Resources.TrialVersion, 30), AboutLicenceLine());
            // The About handler replaced FitID and stored a volume id of 8 upper-case hex digits.
            Assert.NotEqual(82132411333266174, s.FitID);
            Assert.Matches("^[0-9A-F]{8}$", s.VolumeID);

            // FitID holds a DateTime as ToBinary. After 10.5 days, 20 of the 30 days are left.
            s.FitID = DateTime.Now.AddDays(-10.5).ToBinary();
            Assert.Equal(string.Format(Resources.TrialVersion, 20), AboutLicenceLine());
            // After 31 days the trial has expired.
            s.FitID = DateTime.Now.AddDays(-31).ToBinary();
            Assert.Equal(Resources.EvaluationLicenseExpired, AboutLicenceLine());
            s.FitID = DateTime.Now.AddDays(2).ToBinary();                   // clock set back before the first start
            Assert.Equal(Resources.EvaluationLicenseExpired, AboutLicenceLine());
        }
    }
}
