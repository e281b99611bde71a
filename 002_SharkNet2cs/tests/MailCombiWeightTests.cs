/*
 * Tests the alert mails, the combi system and the checkweigher batch files end to end. SmtpSink
 * keeps every SMTP message sent to a loopback port. Each test instance gets its own temporary
 * folder, which both directory environment variables point at, with a catalog built from
 * schema.sql. The mail tests create Form1 without showing it and run a SteppedMailControl by hand,
 * using LastMail to move the last-mail time back and open each send window. The other tests write
 * devices.csv, start UnitSimFixture on the matching ports through StartSharkNet and show Form1.
 * They then drive the units with simulator commands and read Form1 internals by reflection.
 * Settings.Default is shared by the whole process, so the constructor resets the switches involved
 * and Dispose closes the form and deletes the folder.
 */
extern alias unitsim;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using SharkNet2cs;
using SharkNet2cs.EmailPushService;
using SharkNet2cs.Properties;
using SharkUnits;
using Xunit;

namespace SharkNet2cs.Tests
{
    /// <summary>A local SMTP server that keeps the messages it is given (the mail tests' sink).</summary>
    public sealed class SmtpSink : IDisposable
    {
        /// <summary>
        /// Port 0 lets the operating system choose a free loopback port; Port reads the chosen
        /// number back from the started listener.
        /// </summary>
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        /// <summary>
        /// Holds every finished DATA body. The client threads and the test thread share it, so
        /// every access goes through lock(_messages).
        /// </summary>
        private readonly List<string> _messages = new List<string>();

        public SmtpSink()
        {
            // The listener is started before the accept thread runs. Both threads are background
            // threads, so a blocked accept cannot keep the test process alive.
            _listener.Start();
            new Thread(Accept) { IsBackground = true }.Start();
        }

        public int Port { get { return ((IPEndPoint)_listener.LocalEndpoint).Port; } }

        /// <summary>
        /// Returns a copy made under the lock, so callers can count and index it while more mails
        /// arrive.
        /// </summary>
        public List<string> Messages { get { lock (_messages) return _messages.ToList(); } }

        private void Accept()
        {
            // AcceptTcpClient throws once Dispose stops the listener, and the empty catch ends the
            // loop there.
            try
            {
                while (true)
                {
                    TcpClient client = _listener.AcceptTcpClient();
                    // Each connection is served on its own thread, so one client that stays
                    // connected does not block the next.
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (Exception) { }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (NetworkStream ns = client.GetStream())
            using (StreamReader r = new StreamReader(ns, Encoding.ASCII))
            using (StreamWriter w = new StreamWriter(ns, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
            {
                // The greeting goes first because an SMTP client waits for the 220 line before
                // sending a command.
                w.WriteLine("220 sink");
                string line;
                while ((line = r.ReadLine()) != null)
                {
                    // Commands are matched on their first four characters, upper-cased, so HELO,
                    // EHLO, MAIL FROM and RCPT TO all fall to the plain 250 reply. A line shorter
                    // than four characters is compared whole.
                    string cmd = line.Length >= 4 ? line.Substring(0, 4).ToUpperInvariant() : line;
                    if (cmd == "DATA")
                    {
                        w.WriteLine("354 go on");
                        // The body is read until a line holding a lone '.', which is not stored.
                        // Dot-stuffed lines are kept as sent, and line ends become AppendLine's.
                        StringBuilder sb = new StringBuilder();
                        while ((line = r.ReadLine()) != null && line != ".") sb.AppendLine(line);
                        lock (_messages) _messages.Add(sb.ToString());
                        // The 250 reply is sent only after the message is stored, so once a
                        // client's send has succeeded, Messages already holds that mail.
                        w.WriteLine("250 kept");
                    }
                    else if (cmd == "QUIT")
                    {
                        w.WriteLine("221 bye");
                        // QUIT ends this connection; the using blocks close the writer, the
                        // reader, the stream and the client.
                        return;
                    }
                    else
                        w.WriteLine("250 ok");
                }
            }
        }

        /// <summary>
        /// Stopping the listener makes the pending AcceptTcpClient throw, which ends the accept
        /// thread.
        /// </summary>
        public void Dispose() { _listener.Stop(); }
    }

    /// <summary>
    /// The metal alert mails, the combi system (spreading to the other units, board labels) and the checkweigher
    /// batch files, through Form1 as it runs (its timers pumped here) against the unit stand-in.
    /// </summary>
    public class MailCombiWeightTests : IDisposable
    {
        /// <summary>
        /// The base TCP port that UnitSimFixture gets for the serial ports it simulates.
        /// </summary>
        public const int TcpBase = 48500;
        /// <summary>
        /// The path ends in a separator because file names such as devices.csv are appended to it
        /// directly.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "i7b-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        private Form1 form;

        public MailCombiWeightTests()
        {
            Directory.CreateDirectory(dir);
            // Both directories point at the test folder, so devices.csv, the catalog, the logs,
            // the labels and the weight files are all read and written there.
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", dir);
            Environment.SetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY", dir);
            // The catalog is created from schema.sql, copied next to the test assembly, before any
            // test inserts rows.
            MetalTableAdapterTests.Sql(dir, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")));
            // Mono may save a date setting empty, which reads back as DateTime.MinValue (out of the pickers' range).
            Settings s = Settings.Default;
            // Any date setting before year 2000 is raised to the fixed early date that the board
            // tests later compare against.
            foreach (System.Configuration.SettingsProperty p in s.Properties)
                if (p.PropertyType == typeof(DateTime) && ((DateTime)s[p.Name]).Year < 2000)
                    s[p.Name] = new DateTime(2001, 1, 1);
            // Every feature the tests switch on starts off. Save persists this state, so a Form1
            // created later reads it.
            s.MailParamMailServiceActiv = false;
            s.CombiSystem = false;
            s.AllUnitsControl = false;
            s.AutoPrintMetalLabel = false;
            s.AutoBatchByCountCW = false;
            s.AutoBatchByTimeCW = false;
            s.ProductAutoSavePath = "";
            s.PrinterName = "";
            s.Language = "en-US";
            s.SyncTimeCyclically = false;
            s.Save();
        }

        public void Dispose()
        {
            // The mail switch is cleared before the form closes, because the setting is shared by
            // every test in the process.
            Settings.Default.MailParamMailServiceActiv = false;
            if (form != null)
            {
                // forcedAppClose is set before Close, as the form's closing path reads it.
                form.forcedAppClose = true;
                form.Close();
                form.Dispose();
            }
            // Pooled SQLite connections keep the catalog file open; clearing the pools lets the
            // folder be deleted.
            SqliteConnection.ClearAllPools();
            // If a file is still held open, the folder stays behind instead of the test failing.
            try { Directory.Delete(dir, true); } catch (IOException) { }
        }

        private void AddMetalRow(int unitNr, int amplitude, int boardID)
        {
            // Only the time, unit, amplitude and board vary; the other columns get fixed values.
            // Sql turns DateTime.Now into the text form in which the catalog keeps dates.
            MetalTableAdapterTests.Sql(dir, "INSERT INTO Metal (DateTime, UnitNr, Amplitude, Phase, MetalPos, MetalCounter, ProductCounter, BoardID, BatchNr) VALUES (@p0, @p1, @p2, 45.0, 1234, 1, 10, @p3, -1)",
                DateTime.Now, unitNr, amplitude, boardID);
        }

        /// <summary>devices.csv rows "nr;type;com", the unit stand-in on those ports, then Form1 shown (Form1_Load starts the units).</summary>
        private UnitSimFixture StartSharkNet(params string[] units)
        {
            // The first line, 'Sep=;', names the separator. The header lists the eleven columns
            // that each unit row fills.
            StringBuilder csv = new StringBuilder("Sep=;\nUnitNr;UnitType;UID;UnitName;Description;ComPort;BaudRate;UnitActive;DatabaseName;AnalysisDataSend;ImageDirectory\n");
            List<string> sim = new List<string>();
            foreach (string u in units)
            {
                string[] f = u.Split(';');
                csv.AppendFormat("{0};{1};0;Unit {0};Line {0};{2};38400;1;SHARKNET2;0;\n", f[0], f[1], f[2]);
                int type = int.Parse(f[1]);
                // Type 2 and type 11 each map to their own simulator kind, and every other type
                // maps to 'fine'. For example, '1;2;1' becomes 'COM1=shark2:1'.
                sim.Add("COM" + f[2] + "=" + (type == 2 ? "shark2" : type == 11 ? "teltek" : "fine") + ":" + f[0]);
            }
            File.WriteAllText(dir + "devices.csv", csv.ToString());
            // The third argument names the port of the last unit listed plus ' on'; for the units
            // '1;2;1' and '2;2;2' it is 'COM2 on'.
            UnitSimFixture unitSim = new UnitSimFixture(TcpBase, string.Join(" ", sim), sim.Last().Split('=')[0] + " on");
            // devices.csv has to be written before Show, since showing the form is what starts the
            // units.
            form = new Form1 { cmd_args = new string[0] };
            form.Show();
            return unitSim;
        }


        private T Member<T>(string name)
        {
            // Reads any instance field of Form1 by name, public or not. An unknown name makes
            // GetField return null, and the GetValue call then throws.
            return (T)typeof(Form1).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).GetValue(form);
        }

        private void Connected(int threads)
        {
            Coordinator co = form._coordinator;
            // Pumps the message loop until connections 0 through threads-1 all report connected,
            // failing the test with the message otherwise.
            Assert.True(UnitLayerTests.Pump(() => Enumerable.Range(0, threads).All(i => co.SharkUnitConnection(i))), "units did not connect");
        }

        private static void MailSettings(int port, bool perMinutes, bool perCount, int count, bool details)
        {
            Settings s = Settings.Default;
            s.MailParamSmtpServer = "127.0.0.1";
            s.MailParamPort = port;
            s.MailParamSSL = false;
            s.MailParamSenderMailAddress = "line@localhost";
            s.MailParamSenderName = "Line";
            s.MailParamRecipientMailAddress = "quality@localhost";
            // The username and password are stored as Encrypt output, the form the configuration
            // dialog saves them in (see ServiceJobsTests); an empty name is encrypted too.
            s.MailParamSenderUsername = BasisEmailPushService.Encrypt("");
            s.MailParamSenderPassword = BasisEmailPushService.Encrypt("");
            s.MailParamSendPerMinutesActiv = perMinutes;
            // The interval is fixed at one minute, and the two flags choose which send rules
            // apply.
            s.MailParamSendPerMinutes = 1;
            s.MailParamSendPerMetalCountActiv = perCount;
            s.MailParamSendPerMetalCount = count;
            s.MailParamShowDetails = details;
            // The service switch is set last, once the server settings are in place.
            s.MailParamMailServiceActiv = true;
        }

        /// <summary>The decoded text of a mail (the body is sent base64-coded).</summary>
        private static string Body(string mail)
        {
            // Removing carriage returns makes the boundary between header and body a plain blank
            // line.
            mail = mail.Replace("\r", "");
            // Everything after the first blank line, with its line breaks removed, is taken as one
            // base64 text and decoded as UTF-8.
            string b64 = mail.Substring(mail.IndexOf("\n\n") + 2).Replace("\n", "");
            return Encoding.UTF8.GetString(Convert.FromBase64String(b64));
        }

        /// <summary>The mail service with its timer stopped, ticked by the test with the metal signals it is given.</summary>
        private class SteppedMailControl : EmailPushServiceControl
        {
            private int id;

            /// <summary>
            /// The timer is stopped at construction, so the send logic runs only when Tick calls
            /// it, never on the clock.
            /// </summary>
            public SteppedMailControl(Form1 form) : base(form) { _Timer.Stop(); }

            /// <summary>
            /// The number of signals still waiting to be mailed.
            /// </summary>
            public int Pending { get { return MetalSignalList.Count; } }

            public void Tick(int signals)
            {
                // Each new signal gets unit 1, the next id counting up from 1 and the current
                // time. Then a single timer pass runs.
                for (int i = 0; i < signals; i++)
                    MetalSignalList.Add(new MetalSignal(1, ++id, DateTime.Now));
                // The elapsed handler is called directly with a null sender and null args.
                _Timer_Elapsed(null, null);
            }
        }

        private static void LastMail(double minutesAgo)
        {
            // Sets the last-mail time that many minutes back, so the send rules see that much time
            // since the previous mail.
            Settings.Default.MailParamLastMailMetalDateTime = DateTime.Now.AddMinutes(-minutesAgo);
        }

        private static void Mails(SmtpSink sink, int count)
        {
            // Waits up to 10 s for at least count mails, then 300 ms more so that an extra mail
            // would arrive. The exact count is checked last.
            Assert.True(UnitLayerTests.WaitFor(() => sink.Messages.Count >= count, 10000), "mails: " + sink.Messages.Count + " of " + count);
            Thread.Sleep(300);
            Assert.Equal(count, sink.Messages.Count);
        }

        [Fact]
        public void MailPerCountSendsEachFullBatchAndBacksOffAfterFiveQuickMails()
        {
            using (SmtpSink sink = new SmtpSink())
            {
                // Count mode only: a batch of 2 signals, no details.
                MailSettings(sink.Port, false, true, 2, false);
                form = new Form1 { cmd_args = new string[0] };
                // The form is created but not shown; these mail tests start no units.
                SteppedMailControl mail = new SteppedMailControl(form);
                mail.Tick(1);
                // One signal is below the count of 2, so it waits and nothing is sent.
                Assert.Equal(1, mail.Pending);
                mail.Tick(1);
                Mails(sink, 1);
                Assert.Equal(0, mail.Pending);
                // The body names unit 1 with count 2.
                Assert.Contains("1 - Count: 2", Body(sink.Messages[0]));
                // Four more full batches bring the total to five mails, all within the same
                // minute.
                for (int i = 0; i < 4; i++) mail.Tick(2);
                Mails(sink, 5);
                // The sixth batch within a minute is dropped; a minute after the last mail, mails go out again.
                mail.Tick(2);
                // The sixth batch is cleared from the list as well; it is not kept for later.
                Assert.Equal(0, mail.Pending);
                Mails(sink, 5);
                // With the last mail 1.5 minutes back the back-off is over, and the next full
                // batch becomes mail 6.
                LastMail(1.5);
                mail.Tick(2);
                Mails(sink, 6);
            }
        }

        [Fact]
        public void MailPerMinutesWaitsForTheIntervalThatGrowsAfterEveryFiveMails()
        {
            using (SmtpSink sink = new SmtpSink())
            {
                // Minutes mode only, with an interval of one minute.
                MailSettings(sink.Port, true, false, 1, false);
                form = new Form1 { cmd_args = new string[0] };
                SteppedMailControl mail = new SteppedMailControl(form);
                mail.Tick(3);
                // At this first tick the three signals stay pending and no mail goes out.
                Assert.Equal(3, mail.Pending);
                Mails(sink, 0);
                // Ten windows in turn, each 1.5 minutes after the last mail with one new signal.
                // Each window sends exactly one mail and empties the list.
                for (int n = 1; n <= 10; n++)
                {
                    LastMail(1.5);
                    mail.Tick(1);
                    Mails(sink, n);
                    Assert.Equal(0, mail.Pending);
                }
                // The first mail carried the three waiting signals plus the one added in the loop,
                // so its count is 4.
                Assert.Contains("1 - Count: 4", Body(sink.Messages[0]));
                // After ten mails the interval is 1 + 1 minutes.
                LastMail(1.5);
                mail.Tick(1);
                // After ten mails, 1.5 minutes is below the two-minute interval, so the signal
                // waits.
                Assert.Equal(1, mail.Pending);
                LastMail(2.5);
                // Tick(0) adds no signal. At 2.5 minutes the waiting signal goes out as mail 11.
                mail.Tick(0);
                Mails(sink, 11);
                // A window without signals ends the back-off: the interval is the base of 1 minute again.
                LastMail(2.5);
                // A window of 2.5 minutes with nothing pending sends nothing, and that empty
                // window resets the interval.
                mail.Tick(0);
                LastMail(1.5);
                // So 1.5 minutes is enough again, and this signal becomes mail 12.
                mail.Tick(1);
                Mails(sink, 12);
            }
        }

        [Fact]
        public void MailPerMinutesAndCountNeedsBothAndDropsAShortWindow()
        {
            using (SmtpSink sink = new SmtpSink())
            {
                // Both rules are on, with a count of 3.
                MailSettings(sink.Port, true, true, 3, false);
                form = new Form1 { cmd_args = new string[0] };
                SteppedMailControl mail = new SteppedMailControl(form);
                mail.Tick(3);
                // At this tick the three signals wait and no mail is sent.
                Assert.Equal(3, mail.Pending);
                LastMail(1.5);
                // After 1.5 minutes the three signals meet both the interval and the count, and
                // one mail is sent.
                mail.Tick(0);
                Mails(sink, 1);
                LastMail(1.5);
                // Two new signals after 1.5 minutes pass the interval but not the count of 3. They
                // are dropped rather than kept, and no mail goes out.
                mail.Tick(2);
                Assert.Equal(0, mail.Pending);
                // The last-mail time is still moved to now, which starts the next window.
                Assert.True(Settings.Default.MailParamLastMailMetalDateTime > DateTime.Now.AddSeconds(-10));
                Mails(sink, 1);
            }
        }

        [Fact]
        public void MetalEventFromAUnitIsMailedAndTheConfigDialogRestartsTheService()
        {
            using (SmtpSink sink = new SmtpSink())
            {
                // Count mode with a count of 1 and details on, so each metal event sends one mail
                // with its detail table.
                MailSettings(sink.Port, false, true, 1, true);
                UnitSimFixture sim = StartSharkNet("1;2;1");
                Connected(1);
                // The row has to be in the catalog before the unit reports metal; its amplitude
                // 250 is what the mail's table shows.
                AddMetalRow(1, 250, 1);
                // Simulated unit 1 reports a metal detection.
                sim.Command("1 metal");
                Assert.True(UnitLayerTests.Pump(() => sink.Messages.Count == 1), "no alert mail");
                string mail = sink.Messages[0];
                Assert.Contains("To: quality@localhost", mail);
                // The priority header is matched regardless of case.
                Assert.Contains("Priority: urgent", mail, StringComparison.OrdinalIgnoreCase);
                string body = Body(mail);
                Assert.Contains("<caption>Unit 1 - Count: 1</caption>", body);
                Assert.Contains("<td>250</td>", body);

                // Switched off, the service stops its timer; the dialog's OK with the box checked starts it again.
                Settings.Default.MailParamMailServiceActiv = false;
                // The timer is a private field of the base class, so it is reached by reflection
                // on the form's mail control.
                System.Timers.Timer timer = (System.Timers.Timer)typeof(BasisEmailPushServiceControl).GetField("_Timer", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form.emailPushServiceControl);
                Assert.True(UnitLayerTests.Pump(() => !timer.Enabled));
                // myParentForm links the dialog to the running form, whose mail service the
                // asserts below check after OK.
                using (ProgramConfigForm config = new ProgramConfigForm(false) { myParentForm = form })
                {
                    config.Show();
                    ((CheckBox)config.Controls.Find("MailParamMailServiceActiv", true)[0]).Checked = true;
                    // The port box gets the sink's port, so the saved settings still point at this
                    // sink.
                    config.Controls.Find("MailParamPort", true)[0].Text = sink.Port.ToString();
                    // The dialog's AcceptButton acts as its OK.
                    config.AcceptButton.PerformClick();
                }
                Assert.True(Settings.Default.MailParamMailServiceActiv);
                Assert.True(timer.Enabled);
                AddMetalRow(1, 300, 1);
                sim.Command("1 metal");
                Assert.True(UnitLayerTests.Pump(() => sink.Messages.Count == 2), "no mail after the configuration");
                // The simulator is disposed by hand before the sink's using block ends.
                sim.Dispose();
            }
        }

        [Fact]
        public void BoardChangeReplyStartsANewRollOnlyForANewBoardID()
        {
            // A unit object on a bare configuration for board 1, fed frames directly without any
            // connection.
            UnitConfiguration uc = new UnitConfiguration();
            uc.board_id = 1;
            Shark2Interface.Shark2 unit = new Shark2Interface.Shark2(uc);
            DateTime t1 = new DateTime(2026, 3, 1, 8, 0, 0), t2 = t1.AddMinutes(90);
            // A frame for board 1, the current board, is no change, so no board end is recorded.
            unit.ProcessMessage(unitsim::UnitSim.UnitFrames.BoardFrame(1, 1, t1));
            Assert.Equal(0, uc.board_end_detected);
            // Board 2 at t1 ends board 1: the id moves to 2, and t1 becomes the start of the next
            // roll.
            unit.ProcessMessage(unitsim::UnitSim.UnitFrames.BoardFrame(1, 2, t1));
            Assert.Equal(2, uc.board_id);
            Assert.Equal(t1, uc.board_id_datetime_next_roll);
            // Board 3, 90 minutes later, shifts the times: the last roll starts at t1 and the next
            // at t2.
            unit.ProcessMessage(unitsim::UnitSim.UnitFrames.BoardFrame(1, 3, t2));
            Assert.Equal(t1, uc.board_id_datetime_last_roll);
            Assert.Equal(t2, uc.board_id_datetime_next_roll);
            // The line is id;start;end;minutes with one decimal, and t1 to t2 gives '90.0'.
            Assert.Equal("2;2026-03-01 08:00:00;2026-03-01 09:30:00;90.0", LabelPrint.RollLengthLine(2, t1, t2));
            // When the start is the early default, the minutes field stays empty and the line ends
            // in ';'.
            Assert.Equal("1;2001-01-01 00:00:00;2026-03-01 08:00:00;", LabelPrint.RollLengthLine(1, new DateTime(2001, 1, 1), t1));
        }

        [Fact]
        public void CombiSystemSpreadsTheSelectedUnitsChangesAndLabelsAFinishedBoard()
        {
            // Combi, control of all units and automatic metal labels are on, and board 1 starts
            // with both roll times at the early default.
            Settings.Default.CombiSystem = true;
            Settings.Default.AllUnitsControl = true;
            Settings.Default.AutoPrintMetalLabel = true;
            Settings.Default.BoardID = 1;
            Settings.Default.BoardIDLastDateTime = Settings.Default.BoardIDNextDateTime = new DateTime(2001, 1, 1);
            using (UnitSimFixture sim = StartSharkNet("1;2;1", "2;2;2"))
            {
                Connected(2);
                // getSelectedUnitNr is private and is called by reflection; unit 1 is the selected
                // unit whose changes are spread.
                Assert.Equal(1, (int)typeof(Form1).GetMethod("getSelectedUnitNr", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null));
                // Each of these commands changes simulated unit 1, and the loop below waits until
                // unit 2 shows the same change.
                sim.Command("1 teach");
                sim.Command("1 freeze 2");
                sim.Command("1 login 3");
                sim.Command("1 param 5 77");
                sim.Command("1 name SALAMI");
                foreach (string seen in new[] { "unit 2: TEACH START", "unit 2: FREEZE 2", "unit 2: USER LEVEL 3", "unit 2: PARAM 0005 = 77", "unit 2: PRODUCT NAME SALAMI" })
                    Assert.True(UnitLayerTests.Pump(() => sim.Output.Contains(seen)), seen + " missing");

                // Board 1 ends: its label report file holds its metal events, and its roll is recorded.
                AddMetalRow(1, 250, 1);
                AddMetalRow(2, 260, 1);
                // This row is on board 2, so it must not appear in board 1's report.
                AddMetalRow(2, 270, 2);
                // Unit 2 reporting board 2 ends board 1 for the whole system, not just for unit 2.
                sim.Command("2 board 2");
                string labels = dir + "Labels" + Path.DirectorySeparatorChar;
                Assert.True(UnitLayerTests.Pump(() => File.Exists(labels + "RollLength.csv")), "no roll length");
                // The board setting follows the new board.
                Assert.Equal(2, Settings.Default.BoardID);
                string[] roll = File.ReadAllLines(labels + "RollLength.csv");
                Assert.Equal(LabelPrint.ROLL_LENGTH_HEADER, roll[0]);
                // Board 1 started at the early default, so its roll line has no length.
                Assert.StartsWith("1;2001-01-01 00:00:00;", roll[1]);
                Assert.EndsWith(";", roll[1]);
                // The report is read as ISO-8859-1 text, and the amplitudes are searched in it as
                // plain text.
                string report = File.ReadAllText(labels + "Board_000001.pdf", Encoding.GetEncoding("ISO-8859-1"));
                Assert.Contains("250", report);
                Assert.Contains("260", report);
                // The amplitude 270 belongs to board 2.
                Assert.DoesNotContain("270", report);
                // No printer here: both labels were tried and reported as not printed.
                Assert.True(UnitLayerTests.Pump(() => File.ReadAllText(dir + "Logs/log_form.txt").Contains("of board 1 not printed")));
                // "Reprint metal labels" of board 1 prints those of the selected unit 1 only.
                Member<NumericUpDown>("numericUpDownBoardIDMetal").Value = 1;
                // The click handler is invoked by reflection with a null sender.
                typeof(Form1).GetMethod("buttonReprintMetalLabels_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
                string[] tries = File.ReadAllLines(dir + "Logs/log_form.txt").Where(l => l.Contains("of board 1 not printed")).ToArray();
                // Two automatic tries for board 1 and one reprint make three log lines, and the
                // last names metal label 1.
                Assert.Equal(3, tries.Length);
                Assert.Contains("metal label 1 of board 1", tries[2]);

                // The next change ends board 2, which ran from the first change.
                sim.Command("1 board 3");
                // Board 2 closes with its own report file and a third roll-length line.
                Assert.True(UnitLayerTests.Pump(() => File.Exists(labels + "Board_000002.pdf") && File.ReadAllLines(labels + "RollLength.csv").Length == 3), "board 2 not finished");
                Assert.Contains("270", File.ReadAllText(labels + "Board_000002.pdf", Encoding.GetEncoding("ISO-8859-1")));
                // Board 2 began at the first change, only moments earlier, so its length is 0 with
                // one decimal digit.
                Assert.Matches(@"^2;[-0-9]+ [:0-9]+;[-0-9]+ [:0-9]+;0\.\d$", File.ReadAllLines(labels + "RollLength.csv")[2]);
            }
        }

        private static string[] Lines(string file)
        {
            // A file not yet written counts as having no lines.
            return File.Exists(file) ? File.ReadAllLines(file) : new string[0];
        }

        [Fact]
        public void CheckweigherWeightsLandInTheBatchFilesAndBatchesCloseByCount()
        {
            // The autosave copies go to their own folder, which must exist before the form uses
            // it.
            Directory.CreateDirectory(dir + "AutoSave");
            Settings.Default.ProductAutoSavePath = dir + "AutoSave";
            using (UnitSimFixture sim = StartSharkNet("3;10;3", "4;11;4"))
            {
                // Only connection 1, the type-11 unit, is awaited here.
                Assert.True(UnitLayerTests.Pump(() => form._coordinator.SharkUnitConnection(1)), "Teltek did not connect");
                // The batch limits as the configuration sets them: 3 products, no time limit.
                Member<NumericUpDown>("numericUpDown1").Value = 3;
                Member<CheckBox>("checkBox1").Checked = true;
                Member<NumericUpDown>("numericUpDown2").Value = 5;
                Member<CheckBox>("checkBox2").Checked = true;
                Assert.Equal(5, form._coordinator.UnitConfig[1].max_batch_time);
                Member<CheckBox>("checkBox2").Checked = false;
                Assert.Equal(0, form._coordinator.UnitConfig[1].max_batch_time);
                // The count limit of 3 reaches both units' configurations.
                Assert.Equal(3, form._coordinator.UnitConfig[0].max_batch_size);
                Assert.Equal(3, form._coordinator.UnitConfig[1].max_batch_size);
                Member<TabControl>("tabControl1").SelectedTab = Member<TabPage>("tabPage5");

                // Counts the 'COUNTERS RESET' lines for one unit in the simulator output, so a
                // rise shows that a reset took place.
                Func<int, int> resets = nr => sim.Output.Split('\n').Count(l => l.Contains("unit " + nr + ": COUNTERS RESET"));
                Assert.True(UnitLayerTests.Pump(() => resets(4) > 0), "Teltek not reset at the start");
                // Baselines taken after the start, so only resets caused by a closed batch are
                // counted from here.
                int reset3 = resets(3), reset4 = resets(4);
                for (int i = 0; i < 5; i++)
                {
                    sim.Command("3 weight 0");
                    sim.Command("4 weight 0");
                    // Each round adds one row per unit across the autosave files. The header line
                    // is subtracted per file, so after round i there are 2*(i+1) rows.
                    int rows = 2 * (i + 1);
                    Assert.True(UnitLayerTests.Pump(() => Directory.GetFiles(dir + "AutoSave").Sum(f => Lines(f).Length - 1) == rows), "weight " + (i + 1) + " not saved");
                    // The third product closes the batch: the units are reset.
                    if (i == 2)
                        Assert.True(UnitLayerTests.Pump(() => resets(3) > reset3 && resets(4) > reset4), "batch not closed");
                }
                // Per unit: a closed batch of 3 and an open one of 2, each in its own file with its header.
                string[] batches = Directory.GetFiles(dir + "WeightData", "WEIGHTS_*.csv", SearchOption.AllDirectories).OrderBy(f => f).ToArray();
                // Sorted by name, the files have header plus 3 rows twice and header plus 2 rows
                // twice.
                Assert.Equal(new[] { 4, 4, 3, 3 }, batches.Select(f => Lines(f).Length).ToArray());
                Assert.All(batches, f => Assert.StartsWith("CountID;BatchIndex;DateTime;", Lines(f)[0]));
                Assert.Equal(new[] { 4, 4, 3, 3 }, Directory.GetFiles(dir + "AutoSave").OrderBy(f => f).Select(f => Lines(f).Length).ToArray());
                // The fifth column of the first batch file holds its three weights in arrival
                // order.
                Assert.Equal(new[] { "500.2", "498.7", "503.1" }, Lines(batches[0]).Skip(1).Select(l => l.Split(';')[4]).ToArray());

                // The unit's total counter in the tree and in the service grid.
                TreeNode[][] tree = Member<TreeNode[][]>("tvSubNode");
                DataGridView grid = Member<DataGridView>("dataGridView2");
                // tree[unit][2] holds the batch count text, 2 for each unit's open batch; the
                // failure message shows the first unit's text.
                Assert.True(UnitLayerTests.Pump(() => tree[0][2].Text == Resources.BatchCount + "2" && tree[1][2].Text == Resources.BatchCount + "2"), tree[0][2].Text);
                // The grid cell value is compared as the string "2".
                Assert.True(UnitLayerTests.Pump(() => "2".Equals(grid.Rows[0].Cells["TotalCounter"].Value) && "2".Equals(grid.Rows[1].Cells["TotalCounter"].Value)), "grid");

                // By time instead: once a batch has run longer than the limit (1 minute, its start set back here), it closes.
                Member<CheckBox>("checkBox1").Checked = false;
                Member<NumericUpDown>("numericUpDown2").Value = 1;
                Member<CheckBox>("checkBox2").Checked = true;
                // Unchecking the count box sets max_batch_size to 0.
                Assert.Equal(0, form._coordinator.UnitConfig[0].max_batch_size);
                reset3 = resets(3);
                reset4 = resets(4);
                // The first two units are reached through Coordinator's private array. Each one's
                // batch start is set two minutes back, which is past the one-minute limit.
                object[] units = (object[])typeof(Coordinator).GetField("_sharkUnits", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form._coordinator);
                foreach (object unit in units.Take(2))
                {
                    object cw = unit.GetType().GetField("_cw_dev", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(unit);
                    cw.GetType().GetField("m_batchStartTime", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(cw, DateTime.Now.AddMinutes(-2));
                }
                // The Teltek is checked on every message, the FINE when its next product is counted.
                sim.Command("3 weight 0");
                // One weight on unit 3 is enough, and resets are expected on both units.
                Assert.True(UnitLayerTests.Pump(() => resets(3) > reset3 && resets(4) > reset4), "batch not closed by time: " + resets(3) + "/" + reset3 + " " + resets(4) + "/" + reset4);
                // The time limit is switched off again.
                Member<CheckBox>("checkBox2").Checked = false;
            }
        }

        [Fact]
        public void ABatchFileIsAppendedToAfterARestartAndItsStatisticsHold()
        {
            // The first call creates the batch file and passes its path back through ref file; the
            // second call appends to it.
            WeightFileHandler handler = new WeightFileHandler();
            CWDataSet.ProductWeightsDataTable table = new CWDataSet.ProductWeightsDataTable();
            string file = "";
            WeightEntry w = new WeightEntry { BatchIndex = 7, NumberProduct = 1, WeightProduct = 500.5, GradeProduct = 1, WeightPass = 500 };
            Assert.True(handler.AddWeightsDataTableEntry(table, w, dir + "WeightData", "", ref file));
            Assert.True(handler.AddWeightsDataTableEntry(table, w, dir + "WeightData", "", ref file));
            // A new table (the program restarted) appends to the batch's file under its one header.
            table = new CWDataSet.ProductWeightsDataTable();
            w = new WeightEntry { BatchIndex = 7, NumberProduct = 1, WeightProduct = 480, GradeProduct = 0, WeightPass = 500, CountUnder = 1, CountTotal = 5 };
            // The third entry goes to the same file, through the path held in file.
            Assert.True(handler.AddWeightsDataTableEntry(table, w, dir + "WeightData", "", ref file));
            string[] lines = File.ReadAllLines(file);
            // One header line and three rows.
            Assert.Equal(4, lines.Length);
            Assert.Single(lines, l => l.StartsWith("CountID;"));
            // The new table's first CountID is 0, and the row keeps batch 7.
            Assert.StartsWith("0;7;", lines[3]);
            // NewBatchIndex looks at the folder and returns a number above the 7 already used.
            Assert.True(WeightFileHandler.NewBatchIndex(dir + "WeightData") > 7);
            // The last row has no pass and a total (5) other than the one counted (1): every ratio is still corrected.
            BatchStatistics stats = new BatchStatistics();
            stats.Calculate(table);
            // One under out of the total of five gives 20.
            Assert.Equal(20.0, stats.RatioWeightsUnder);
            Assert.Equal(0.0, stats.RatioGiveAway);
        }
    }
}
