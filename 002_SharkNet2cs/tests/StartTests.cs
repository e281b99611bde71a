/*
 * Starts Form1 through Program.Run on its own STA thread, as Main does, and checks what the start,
 * a viewer start, exit, restart after a language change, tray minimising and command-line
 * arguments do. A shared StartSimFixture provides three simulated units whose ports match the
 * devices.csv that each test writes into its own temporary program directory. The Gui helper holds
 * the running form and its thread, and runs every control access on the form's thread through
 * Invoke. Actions that open a modal dialog are posted with BeginInvoke, and the dialog is then
 * found in Application.OpenForms and answered from the test thread. Every test ends through Exit,
 * which does nothing when the form has already closed.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using SharkNet2cs;
using SharkNet2cs.Properties;
using Xunit;

namespace SharkNet2cs.Tests
{
    /// <summary>UnitSim with one unit of each kind the start shows: a Shark-2, a Shark-1 and a checkweigher.</summary>
    public class StartSimFixture : UnitSimFixture
    {
        /// <summary>
        /// The same port base goes to the fixture's base constructor and, in the test constructor,
        /// to SHARKNET2_SERIAL_TCP_BASE, so the two must stay equal for the form to reach the
        /// simulated units.
        /// </summary>
        public const int Base = 49400;

        /// <summary>
        /// Each entry pairs a COM port with a unit kind and a unit number, and these match the unit
        /// number and ComPort columns of the Devices rows 1 to 3.
        /// </summary>
        public StartSimFixture() : base(Base, "COM1=shark2:1 COM2=shark1:2 COM3=fine:3", "COM3 on")
        {
        }
    }

    /// <summary>Starting, exiting and restarting the program through Form1 as Program.Main runs it.</summary>
    public class StartTests : IClassFixture<StartSimFixture>
    {
        /// <summary>
        /// A semicolon-separated device list behind a "Sep=;" line. Some tests rewrite it: the
        /// X-ray test cuts everything from the first unit row onward, and the failed-load test
        /// swaps unit number 3 for "x", so those substrings must stay in the text.
        /// </summary>
        private const string Devices = "Sep=;\r\nUnitNr;UnitType;UID;UnitName;Description;ComPort;BaudRate;UnitActive;DatabaseName;AnalysisDataSend;ImageDirectory\r\n" +
            "1;2;0;Shark2 Line1;;1;230400;1;;0;\r\n2;1;0;Shark1 Line2;;2;9600;1;;0;\r\n3;10;0;Checkweigher;;3;9600;1;;0;\r\n";

        /// <summary>
        /// The shared simulator, whose Output the Count and Connects helpers search.
        /// </summary>
        private readonly StartSimFixture _sim;
        /// <summary>
        /// A new directory for each test, ending in a separator because file names are joined to it
        /// with +.
        /// </summary>
        private readonly string _dir;

        /// <summary>
        /// xunit builds a new instance for every test, so each test gets a fresh directory, device
        /// list and environment before it calls Start.
        /// </summary>
        public StartTests(StartSimFixture sim)
        {
            _sim = sim;
            _dir = Path.Combine(Path.GetTempPath(), "start-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(_dir);
            File.WriteAllText(_dir + "devices.csv", Devices);
            // Environment variables are process-wide, so every later Start in this process uses
            // this test's directory and port base.
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", _dir);
            Environment.SetEnvironmentVariable("SHARKNET2_SERIAL_TCP_BASE", StartSimFixture.Base.ToString());
            // The settings are reset and saved before the form is built, so each start reads a
            // known language, an empty net name and no combi or automatic label printing.
            Settings.Default.Language = "en-US";
            Settings.Default.NetName = "";
            Settings.Default.CombiSystem = false;
            Settings.Default.AutoPrintMetalLabel = false;
            Settings.Default.Save();
        }

        /// <summary>Form1 running on its own thread as Program.Run runs it.</summary>
        private sealed class Gui
        {
            /// <summary>
            /// Set on the GUI thread before Program.Run is called, and read from the test thread
            /// after Start returns.
            /// </summary>
            public Form1 Form;
            public Thread Thread;
            /// <summary>
            /// The value Program.Run returns once the form has closed. The language test expects it
            /// to be true after the restart question is accepted.
            /// </summary>
            public bool Restart;
            /// <summary>
            /// Whatever Form1's constructor or Program.Run threw. Start asserts that it stayed
            /// null.
            /// </summary>
            public Exception Error;

            /// <summary>
            /// Invoke runs the function on the form's thread and blocks until it returns, so it
            /// must not be used for an action that opens a modal dialog.
            /// </summary>
            public T On<T>(Func<T> f) => (T)Form.Invoke(f);
            public void Do(Action a) => Form.Invoke(a);
            // Posted, so that a modal dialog the action opens does not block the test.
            public void Post(Action a) => Form.BeginInvoke(a);
            /// <summary>
            /// Reads a field by reflection, including a non-public one. Only the field's reference
            /// is read on the calling thread, so members of the control it returns are still read
            /// through On or Do.
            /// </summary>
            public T Field<T>(string name) => (T)typeof(Form1).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(Form);
            /// <summary>
            /// The GUI thread ends when Program.Run returns, so a successful Join means the form
            /// has closed. Closed(0) only checks, without waiting.
            /// </summary>
            public bool Closed(int ms = 15000) => Thread.Join(ms);

            /// <summary>The open dialog (other than Form1) that matches, once it shows.</summary>
            public Form Dialog(Func<Form, bool> match)
            {
                Form found = null;
                // Polls the open forms on the form's thread for up to 10 s and keeps the first
                // visible match that is not Form1. The assignment inside the condition hands the
                // match back out of the poll.
                Assert.True(UnitLayerTests.WaitFor(() => (found = On(() => Application.OpenForms.Cast<Form>()
                    .FirstOrDefault(f => f != Form && f.Visible && match(f)))) != null, 10000), "dialog did not show");
                return found;
            }

            /// <summary>Clicks the dialog's button that has this text.</summary>
            public void Press(Form dialog, string text)
            {
                // The ampersands of mnemonics are removed before comparing, so "&OK" matches "OK".
                // First throws when no button has the text.
                Do(() => Controls(dialog).OfType<Button>().First(b => b.Text.Replace("&", "") == text).PerformClick());
            }
        }

        /// <summary>
        /// A depth-first walk that yields each control before its descendants, so buttons and
        /// labels nested in panels are found as well.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<Control> Controls(Control c)
        {
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (Control grandChild in Controls(child))
                    yield return grandChild;
            }
        }

        /// <summary>Starts Form1 with the arguments as Main does and waits until it shows. Form1 takes viewer mode from the
        /// process's own command line, so here it is set as "-viewer" there would set it.</summary>
        private static Gui Start(bool viewer, params string[] args)
        {
            Gui gui = new Gui();
            // Set by the Shown event, and also in finally, so that a constructor or Run that fails
            // or returns early releases the wait at once instead of after 30 s.
            ManualResetEventSlim shown = new ManualResetEventSlim();
            gui.Thread = new Thread(() =>
            {
                try
                {
                    Form1 form = new Form1();
                    // Viewer mode is a private field set before Run, because Form1 reads it from
                    // the process's command line and not from args.
                    if (viewer)
                        typeof(Form1).GetField("IsSharkNetViewer", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(form, true);
                    form.Shown += (s, e) => shown.Set();
                    gui.Form = form;
                    // Blocks for as long as the form is open. Program.Run's result is kept for the
                    // restart checks.
                    gui.Restart = Program.Run(form, args);
                }
                catch (Exception e)
                {
                    gui.Error = e;
                }
                finally
                {
                    shown.Set();
                }
            });
            // Windows Forms needs a single-threaded apartment on the thread that runs the message
            // loop.
            gui.Thread.SetApartmentState(ApartmentState.STA);
            gui.Thread.Start();
            Assert.True(shown.Wait(30000), "Form1 did not show");
            // A start that threw fails here with the form's own exception, not later on a null
            // Form.
            Assert.Null(gui.Error);
            return gui;
        }

        /// <summary>Ends a run that a test left open: the exit is confirmed.</summary>
        private static void Exit(Gui gui)
        {
            // Tests that already closed the form, such as the exit and language tests, reach this
            // line from finally, and the confirmation is then skipped.
            if (gui.Closed(0))
                return;
            // Posted, because the click opens the exit confirmation modally and Invoke would block
            // until that box closes.
            gui.Post(() => gui.Field<ToolStripMenuItem>("exitToolStripMenuItem").PerformClick());
            gui.Press(gui.Dialog(f => f.Text == "SHARKNET 2 LIGHT"), "OK");
            Assert.True(gui.Closed(), "Form1 did not close");
        }

        /// <summary>
        /// Empty until the form has written its first log line, so Contains checks fail instead of
        /// throwing.
        /// </summary>
        private string Log => File.Exists(_dir + "Logs/log_form.txt") ? File.ReadAllText(_dir + "Logs/log_form.txt") : "";

        [Fact]
        public void StartShowsTheUnitsWhichConnect()
        {
            Gui gui = Start(false);
            try
            {
                Assert.EndsWith(" 2 LIGHT - REMOTE MAINTENANCE", gui.On(() => gui.Form.Text));
                // The splash was drawn while loading and is hidden now; the constructor ran to its end, with the dates
                // from the settings.
                Form splash = gui.Field<Form>("splashForm");
                // Splash keeps a private painted flag. It is read straight from the splash
                // instance that Form1 holds.
                Assert.True((bool)typeof(Splash).GetField("painted", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(splash));
                Assert.False(gui.On(() => splash.Visible));
                Assert.Equal(Settings.Default.FilterStatisticsDate, gui.On(() => gui.Field<DateTimePicker>("dateTimePickerStatisticsProdFilter").Value));
                Assert.True(gui.On(() => gui.Field<MenuStrip>("toolStrip1Menu").Visible && gui.Field<ToolStrip>("toolStrip2Buttons").Items.Count > 0));

                TreeView tree = gui.Field<TreeView>("treeView1");
                // Unit names appear under the root node in file order. They are trimmed because
                // the node text may carry padding.
                Assert.Equal(new[] { "Shark2 Line1", "Shark1 Line2", "Checkweigher" },
                    gui.On(() => tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text.Trim()).ToArray()));
                // The first unit, a Shark-2, is selected and gets the service, remote and parameter tabs.
                Assert.Equal("1", gui.On(() => Convert.ToString(tree.SelectedNode.Tag)));
                // The selected unit's tabs in their order. The viewer test expects only tabPage4.
                Assert.Equal(new[] { "tabPage5", "tabPage7", "tabPage4" },
                    gui.On(() => gui.Field<TabControl>("tabControl1").TabPages.Cast<TabPage>().Select(p => p.Name).ToArray()));

                // Each unit connects, and its icon leaves the "off" state.
                Assert.True(UnitLayerTests.WaitFor(() => gui.On(() => tree.Nodes[0].Nodes.Cast<TreeNode>().All(n => n.ImageIndex > 0)), 20000),
                    "the units' icons did not change");
                // All three units are reported, which takes every simulated unit connecting.
                Assert.True(UnitLayerTests.WaitFor(() => gui.On(() => gui.Field<StatusStrip>("statusStrip1").Items[0].Text) == "3 units connected"));
                Assert.Contains("-> Sharknet2 started.", Log);
            }
            finally
            {
                Exit(gui);
            }
        }

        [Fact]
        public void ViewerStartStartsNoUnitAndShowsTheViewerTitle()
        {
            // The count of connect lines minus disconnect lines in the simulator output, taken
            // before the viewer starts and compared 2 s later, shows that the viewer opened no
            // port.
            int connects = Connects();
            Gui gui = Start(true, "-viewer");
            try
            {
                Thread.Sleep(2000);
                Assert.Equal(connects, Connects());
                // A viewer never fills a unit configuration for the three devices.csv rows.
                Assert.All(Enumerable.Range(0, 3), i => Assert.Null(gui.Form._coordinator.UnitConfig[i]));
                // A viewer gets neither the service nor the remote tab, and runs timerViewer instead of timer1.
                Assert.Equal(new[] { "tabPage4" },
                    gui.On(() => gui.Field<TabControl>("tabControl1").TabPages.Cast<TabPage>().Select(p => p.Name).ToArray()));
                Assert.True(gui.On(() => gui.Field<System.Windows.Forms.Timer>("timerViewer").Enabled && !gui.Field<System.Windows.Forms.Timer>("timer1").Enabled));

                // Posted because the about box is modal. Its labels are read after Dialog finds
                // it.
                gui.Post(() => gui.Field<ToolStripMenuItem>("aboutToolStripMenuItem").PerformClick());
                Form about = gui.Dialog(f => f is AboutBox);
                Assert.Contains("SHARKNET 2 VIEWER", gui.On(() => Controls(about).OfType<Label>().Select(l => l.Text).ToArray()));
                gui.Press(about, "OK");

                // With a net name the title names the viewer.
                gui.Post(() => gui.Field<ToolStripMenuItem>("configurationToolStripMenuItem").PerformClick());
                Form config = gui.Dialog(f => f is ProgramConfigForm);
                // Find searches the dialog recursively by control name and takes the first match.
                gui.Do(() => config.Controls.Find("NetName", true)[0].Text = "Hall 3");
                gui.Press(config, "OK");
                Assert.True(UnitLayerTests.WaitFor(() => gui.On(() => gui.Form.Text).EndsWith(" 2 VIEWER - Hall 3")));
            }
            finally
            {
                Exit(gui);
            }
        }

        [Fact]
        public void XrayUnitsOfType20Or23ShowTheBoardPictureAboveTheEvents()
        {
            // Keeps the header and drops all three unit rows, then adds two inactive units of
            // types 22 and 20. The first expects the events list in table row 1 and the second in
            // row 2.
            File.WriteAllText(_dir + "devices.csv", Devices.Remove(Devices.IndexOf("1;2;0")) + "1;22;0;Xray A;;1;9600;0;XA;0;\r\n2;20;0;Xray B;;2;9600;0;XB;0;\r\n");
            Gui gui = Start(false);
            try
            {
                TreeView tree = gui.Field<TreeView>("treeView1");
                TableLayoutPanel panel = gui.Field<TableLayoutPanel>("tableLayoutPanel11");
                ListView events = gui.Field<ListView>("listViewXrayEvents");
                gui.Do(() => tree.SelectedNode = tree.Nodes[0].Nodes[0]);
                // Reading the row of listViewXrayEvents in tableLayoutPanel11 after each selection
                // shows how the layout follows the unit type.
                Assert.Equal(1, gui.On(() => panel.GetRow(events)));
                gui.Do(() => tree.SelectedNode = tree.Nodes[0].Nodes[1]);
                Assert.Equal(2, gui.On(() => panel.GetRow(events)));
            }
            finally
            {
                Exit(gui);
            }
        }

        [Fact]
        public void ExitAsksThenStopsTheUnitsAndCloses()
        {
            Gui gui = Start(false);
            // Waits until all three ports are open, so the disconnect count taken next is a
            // baseline before any close, and the three closes come after it.
            Assert.True(UnitLayerTests.WaitFor(() => Enumerable.Range(0, 3).All(i => gui.Form._coordinator.SharkUnitPortIsOpen(i)), 20000));
            int disconnects = Count(" disconnected");

            // Cancel keeps the program running, with its timer on again.
            gui.Post(() => gui.Field<ToolStripMenuItem>("exitToolStripMenuItem").PerformClick());
            // The title text matches the confirmation box, which is the only visible form besides
            // Form1 at this point.
            gui.Press(gui.Dialog(f => f.Text == "SHARKNET 2 LIGHT"), "Cancel");
            // One second without the thread ending is how the test sees that Cancel kept the
            // program running.
            Assert.False(gui.Closed(1000));
            Assert.True(gui.On(() => gui.Field<System.Windows.Forms.Timer>("timer1").Enabled));

            gui.Post(() => gui.Field<ToolStripMenuItem>("exitToolStripMenuItem").PerformClick());
            gui.Press(gui.Dialog(f => f.Text == "SHARKNET 2 LIGHT"), "OK");
            Assert.True(gui.Closed(), "Form1 did not close");
            // A plain exit returns false from Program.Run, so Main does not start again.
            Assert.False(gui.Restart);
            Assert.All(Enumerable.Range(0, 3), i => Assert.False(gui.Form._coordinator.SharkUnitPortIsOpen(i)));
            // Closing each of the three ports adds at least one disconnect line to the simulator
            // output.
            Assert.True(UnitLayerTests.WaitFor(() => Count(" disconnected") >= disconnects + 3));
            Assert.Contains("<- Sharknet2 stopped.", Log);
        }

        [Fact]
        public void MinimisingGoesToTheTrayAndTheTrayIconRestores()
        {
            Gui gui = Start(false);
            try
            {
                NotifyIcon tray = gui.Field<NotifyIcon>("notifyIcon1");
                // The handle is read on the form's thread. Minimise then works on its parent
                // window through X11.
                IntPtr window = gui.On(() => gui.Form.Handle);
                // The expected restored value is "False True Normal True": tray icon hidden, form
                // visible, state Normal, menu strip shown.
                Func<string> state = () => tray.Visible + " " + gui.Form.Visible + " " + gui.Form.WindowState + " " + gui.Field<MenuStrip>("toolStrip1Menu").Visible;

                // A double click on the tray icon, then Restore in its menu. As with a window manager, the window is
                // marked shown only after the click, and then resized in the normal state; the window and its strips
                // then stay visible.
                foreach (Action restore in new Action[] {
                    () => typeof(Form1).GetMethod("notifyIcon1_MouseDoubleClick", BindingFlags.Instance | BindingFlags.NonPublic)
                        .Invoke(gui.Form, new object[] { tray, new MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0) }),
                    () => tray.ContextMenuStrip.Items.Cast<ToolStripItem>().First(i => i.Text == "Restore").PerformClick() })
                {
                    // The body runs once for each restore path. The window is first marked hidden
                    // as a window manager would mark it, and the form must then go to the tray.
                    Minimise(window, true);
                    Assert.True(UnitLayerTests.WaitFor(() => gui.On(() => tray.Visible && !gui.Form.Visible)), "not in the tray");
                    gui.Do(restore);
                    // The hidden mark is removed after the restore action, in the order a window
                    // manager would use.
                    Minimise(window, false);
                    Assert.True(UnitLayerTests.WaitFor(() => gui.On(() => gui.Form.WindowState) == FormWindowState.Normal));
                    // Resize is raised by hand because, without a window manager, no resize event
                    // arrives.
                    gui.Do(() => typeof(Form1).GetMethod("Form1_Resize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(gui.Form, new object[] { gui.Form, EventArgs.Empty }));
                    Assert.True(UnitLayerTests.WaitFor(() => gui.On(state) == "False True Normal True"), "not restored: " + gui.On(state));
                }
            }
            finally
            {
                Exit(gui);
            }
        }

        [Fact]
        public void IdArgumentsReachTheUnitsTheLastOneWinning()
        {
            // Both "-id" and "-ID" set the order id, and the later "42" replaces 7, whatever the
            // case of the option.
            Gui gui = Start(false, "-id", "7", "-ID", "42", "-IdString", "LOT 7");
            try
            {
                Assert.Equal("LOT 7", gui.Form.order_id_string);
                // The unit configurations are filled after the form has shown, so the test waits
                // for the first one before reading all three.
                Assert.True(UnitLayerTests.WaitFor(() => gui.Form._coordinator.UnitConfig[0] != null));
                Assert.All(Enumerable.Range(0, 3), i => Assert.Equal(42, gui.Form._coordinator.UnitConfig[i].orderID));
            }
            finally
            {
                Exit(gui);
            }
        }

        [Fact]
        public void LanguageChangeAsksForANewStartWhichMainMakes()
        {
            Gui gui = Start(false);
            try
            {
                // Declining keeps the program running in its language.
                ChooseLanguage(gui, "de-DE");
                // The configuration dialog is excluded so that only the restart question matches.
                gui.Press(gui.Dialog(f => !(f is ProgramConfigForm) && f.Text == "SHARKNET 2 LIGHT"), "Cancel");
                // Declining leaves the saved language at en-US, even though de-DE was chosen in
                // the dialog.
                Assert.True(UnitLayerTests.WaitFor(() => gui.On(() => Settings.Default.Language) == "en-US"));
                Assert.False(gui.Closed(1000));

                // Accepting closes the program without asking to confirm the exit, and Run tells Main to start again.
                ChooseLanguage(gui, "de-DE");
                gui.Press(gui.Dialog(f => !(f is ProgramConfigForm) && f.Text == "SHARKNET 2 LIGHT"), "OK");
                Assert.True(gui.Closed(), "Form1 did not close");
                // Accepting the restart makes Program.Run return true.
                Assert.True(gui.Restart);
                Assert.Equal("de-DE", Settings.Default.Language);
            }
            finally
            {
                // Exit sees the closed thread and returns. The language is then set back and
                // saved, because the settings persist into later tests.
                Exit(gui);
                Settings.Default.Language = "en-US";
                Settings.Default.Save();
            }
        }

        [Fact]
        public void FailedLoadIsLoggedUnlessQuietComesFirst()
        {
            // A unit number that is no number fails each of the three tries to load the units (5 s apart).
            File.WriteAllText(_dir + "devices.csv", Devices.Replace("\r\n3;10;", "\r\nx;10;"));
            // With "-quiet" before "-id", the failure message is not logged.
            Gui gui = Start(false, "-quiet", "-id", "1");
            Exit(gui);
            Assert.DoesNotContain(Resources.InitializationFailed, Log);

            // The same directory and log are used again. With "-quiet" last, the failure message
            // is now logged, so the order of the arguments decides.
            gui = Start(false, "-id", "1", "-quiet");
            Exit(gui);
            Assert.Contains(Resources.InitializationFailed, Log);
        }

        /// <summary>
        /// Posted because the configuration dialog is modal. The language combo is set by name, and
        /// OK then leads the form on to its restart question.
        /// </summary>
        private static void ChooseLanguage(Gui gui, string language)
        {
            gui.Post(() => gui.Field<ToolStripMenuItem>("configurationToolStripMenuItem").PerformClick());
            Form config = gui.Dialog(f => f is ProgramConfigForm);
            gui.Do(() => ((ComboBox)config.Controls.Find("Language", true)[0]).SelectedItem = language);
            gui.Press(config, "OK");
        }

        /// <summary>
        /// Bindings into the X11 client library. They only work where libX11 and a display are
        /// available.
        /// </summary>
        [DllImport("libX11")] private static extern IntPtr XOpenDisplay(IntPtr name);
        [DllImport("libX11")] private static extern IntPtr XInternAtom(IntPtr display, string name, bool onlyIfExists);
        [DllImport("libX11")] private static extern int XChangeProperty(IntPtr display, IntPtr window, IntPtr property, IntPtr type, int format, int mode, ref IntPtr data, int count);
        [DllImport("libX11")] private static extern int XDeleteProperty(IntPtr display, IntPtr window, IntPtr property);
        [DllImport("libX11")] private static extern int XCloseDisplay(IntPtr display);
        [DllImport("libX11")] private static extern int XQueryTree(IntPtr display, IntPtr window, out IntPtr root, out IntPtr parent, out IntPtr children, out int count);
        [DllImport("libX11")] private static extern int XFree(IntPtr data);

        /// <summary>Marks the form's window hidden, or not, as a window manager does when the user minimises it or it is
        /// shown again (Xvfb runs none); Mono's Windows Forms reads the window state from this property of the
        /// window around the form's client window (its Handle).</summary>
        private static void Minimise(IntPtr handle, bool hidden)
        {
            // A null name opens the display named by the DISPLAY environment variable.
            IntPtr display = XOpenDisplay(IntPtr.Zero);
            IntPtr root, window, children;
            int count;
            // The parent of the form's client window comes back in window, and that parent is the
            // window whose property is changed.
            XQueryTree(display, handle, out root, out window, out children, out count);
            // XQueryTree allocates the child list, which is not used, so it is freed at once.
            XFree(children);
            // With onlyIfExists false, both atoms are created if the server does not know them
            // yet.
            IntPtr state = XInternAtom(display, "_NET_WM_STATE", false);
            IntPtr value = XInternAtom(display, "_NET_WM_STATE_HIDDEN", false);
            if (hidden)
                XChangeProperty(display, window, state, (IntPtr)4 /* XA_ATOM */, 32, 0 /* PropModeReplace */, ref value, 1);
            else
                XDeleteProperty(display, window, state);
            XCloseDisplay(display);
        }

        /// <summary>
        /// Counts the output lines that contain the text, so one line counts once even if the text
        /// appears in it twice.
        /// </summary>
        private int Count(string text) => _sim.Output.Split('\n').Count(l => l.Contains(text));

        /// <summary>
        /// " connected" needs a space right before "connected", so it does not match inside "
        /// disconnected". The difference is the number of connects not yet followed by a
        /// disconnect.
        /// </summary>
        private int Connects() => Count(" connected") - Count(" disconnected");
    }
}
