/*
 * Integration tests run Coordinator, RS485Handler and the Shark1/Shark2 frame parsers against
 * UnitSim, a separate process that serves each COM port as a TCP port at a base number plus the
 * port number. xUnit builds UnitSimFixture once for the test class, before any test instance. The
 * fixture sets the data-folder and serial-TCP-base environment variables, so each Coordinator the
 * tests later create sees them. A test starts units on worker threads and steers the simulated
 * units by writing commands to UnitSim's standard input. It then polls the Coordinator or
 * UnitSim's collected output until the expected state appears or the wait times out.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Shark1Interface;
using Shark2Interface;
using SharkNet2cs;
using SharkUnits;
using Xunit;

// The tests set process-wide environment variables (data folder, serial TCP base), so they run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SharkNet2cs.Tests
{
    /// <summary>Starts the unit stand-in (UnitSim.exe, copied next to the tests) once for the tests that talk to units.</summary>
    public class UnitSimFixture : IDisposable
    {
        /// <summary>49300, or SHARKNET2_TEST_TCP_BASE when set (so that test runs side by side don't share ports).</summary>
        public static readonly int TcpBase = int.TryParse(Environment.GetEnvironmentVariable("SHARKNET2_TEST_TCP_BASE"), out int b) ? b : 49300;
        private readonly Process _sim;
        /// <summary>
        /// Filled from UnitSim's output on a thread-pool thread and read by test threads through
        /// Output, so both sides lock it.
        /// </summary>
        private readonly StringBuilder _out = new StringBuilder();

        /// <summary>
        /// The default setup has three shark2 units (numbers 1 to 3 on COM1 to COM3) and one shark1
        /// unit (number 4 on COM4), and waits until "COM4 on" appears in UnitSim's output.
        /// </summary>
        public UnitSimFixture() : this(TcpBase, "COM1=shark2:1 COM2=shark2:2 COM3=shark2:3 COM4=shark1:4", "COM4 on")
        {
        }

        /// <summary>Starts UnitSim on tcpBase with the given units; it is ready when its output shows readyText.</summary>
        protected internal UnitSimFixture(int tcpBase, string units, string readyText)
        {
            string DataDir = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY");
            // An existing data directory from the environment is reused; otherwise a fresh,
            // uniquely named temp folder ending in a directory separator is created and published
            // to the process environment.
            if (string.IsNullOrEmpty(DataDir))
            {
                DataDir = Path.Combine(Path.GetTempPath(), "unitlayer-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
                Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", DataDir);
            }
            Directory.CreateDirectory(DataDir);
            // Serial ports opened by the tested code map to TCP ports from this base; the RS485
            // test listens on TcpBase + 9 for COM9, which is 49309 by default.
            Environment.SetEnvironmentVariable("SHARKNET2_SERIAL_TCP_BASE", tcpBase.ToString());
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UnitSim.exe");
            _sim = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" --seconds 900 --base " + tcpBase + " " + units)
            { UseShellExecute = false, RedirectStandardInput = true, RedirectStandardOutput = true });
            _sim.OutputDataReceived += (s, e) => { lock (_out) _out.AppendLine(e.Data); };
            // OutputDataReceived is raised only after asynchronous reading starts.
            _sim.BeginOutputReadLine();
            // If the ready text has not appeared within 20 seconds, fixture construction fails, so
            // every test in the class fails.
            Assert.True(UnitLayerTests.WaitFor(() => Output.Contains(readyText), 20000), "UnitSim did not start");
        }

        public string Output { get { lock (_out) return _out.ToString(); } }

        public void Command(string line)
        {
            _sim.StandardInput.WriteLine(line);
            // Flushed so that UnitSim receives the command at once, not when the buffer fills.
            _sim.StandardInput.Flush();
        }

        public void Dispose()
        {
            // Closing standard input comes first; the process is killed only if it is still
            // running after 5 seconds. Any exception, for example from a process that has already
            // exited, is ignored so that disposal does not fail.
            try { _sim.StandardInput.Close(); if (!_sim.WaitForExit(5000)) _sim.Kill(); } catch { }
        }
    }

    public class UnitLayerTests : IClassFixture<UnitSimFixture>, IDisposable
    {
        private readonly UnitSimFixture _sim;
        /// <summary>
        /// xUnit creates a new class instance for each test, so each test gets its own Coordinator.
        /// </summary>
        private readonly Coordinator _co = new Coordinator();

        public UnitLayerTests(UnitSimFixture sim)
        {
            _sim = sim;
        }

        public void Dispose()
        {
            // Stops every thread slot, whether or not the test started it, so no unit keeps its
            // port open into the next test.
            for (int i = 0; i < Coordinator.MAX_UNITS; i++) _co.StopUnit(i);
        }

        public static bool WaitFor(Func<bool> condition, int ms = 15000)
        {
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end)
            {
                if (condition()) return true;
                Thread.Sleep(100);
            }
            // One last check after the deadline, so a condition that becomes true during the final
            // sleep still counts.
            return condition();
        }

        /// <summary>Runs the window's message loop (its timers and events) until the condition holds.</summary>
        public static bool Pump(Func<bool> condition, int ms = 20000)
        {
            DateTime end = DateTime.Now.AddMilliseconds(ms);
            while (DateTime.Now < end)
            {
                // Handles pending window messages on the calling thread, so timers and events
                // bound to it can run between checks.
                System.Windows.Forms.Application.DoEvents();
                if (condition()) return true;
                Thread.Sleep(20);
            }
            return condition();
        }

        /// <summary>Configures and starts a unit as Form1's startSingleUnit does.</summary>
        private void StartUnit(int thread, int nr, int type, int com)
        {
            UnitConfiguration c = new UnitConfiguration();
            c.sharkNetNr = nr;
            c.ThreadNr = thread;
            c.baudRate = 230400;
            c.comPort = com;
            c.unitType = type;
            c.polling_time = 1000;
            Assert.True(_co.ConfigureUnit(c));
            Assert.True(_co.StartUnit(thread));
        }

        private void Connected(int thread)
        {
            // A unit counts as connected only when the connection flag is set and its status reads
            // 1.
            Assert.True(WaitFor(() => _co.SharkUnitConnection(thread) && _co.GetUnitStatus(thread) == 1), "unit did not connect");
        }

        [Fact]
        public void Shark1PollSetsStatus()
        {
            // Thread 0 runs unit number 4 of type 1 on COM4, which matches the fixture's
            // COM4=shark1:4.
            StartUnit(0, 4, 1, 4);
            Connected(0);
            _sim.Command("4 status 1");
            // Once UnitSim reports status 1 for unit 4, the polled status of thread 0 must become
            // 5.
            Assert.True(WaitFor(() => _co.GetUnitStatus(0) == 5));
        }

        [Fact]
        public void ParameterCopyIsAppliedByItsTargetNotSpreadBack()
        {
            StartUnit(0, 1, 2, 1);
            StartUnit(1, 2, 2, 2);
            Connected(0);
            Connected(1);
            // UnitSim makes unit 1 announce parameter 5 with value 4711. Unit 1 runs on thread 0
            // and unit 2 on thread 1.
            _sim.Command("1 param 5 4711");
            Assert.True(WaitFor(() => _co.UnitConfig[0].par_menu_idx == 5));
            int nr, value;
            Assert.True(_co.CheckActiveParameterChange(0, out nr, out value));
            Assert.Equal(4711, value);
            // The change must be pending only on the thread of unit 1. Unit 2 is expected to write
            // it to its own unit, and unit 1 must never receive it back.
            Assert.False(_co.CheckActiveParameterChange(1, out nr, out value));   // the copy is unit 2's to apply
            Assert.True(WaitFor(() => _sim.Output.Contains("unit 2: PARAM 0005 = 4711")));
            Assert.DoesNotContain("unit 1: PARAM 0005", _sim.Output);
        }

        [Fact]
        public void RS485WriterSendsAfterFailedOpenAndKeepsFullQueue()
        {
            UnitConfiguration c = new UnitConfiguration();
            c.comPort = 9;
            c.baudRate = 9600;
            RS485Handler h = new RS485Handler();
            // No listener exists yet on COM9's TCP port, so the first open must fail with
            // IOException.
            Assert.Throws<IOException>(() => h.Open(c));   // nothing on COM9 yet
            TcpListener unit = new TcpListener(IPAddress.Loopback, UnitSimFixture.TcpBase + 9);
            unit.Start();
            try
            {
                Assert.True(h.Open(c));
                string sent = "";
                // Only frames the handler accepts (returns true) are added to sent. A full queue
                // may refuse frames, but every accepted frame must arrive in order and unchanged.
                for (int i = 0; i < 64; i++)
                    if (h.RS485WriteData("#," + i + ",0,&", null)) sent += "#," + i + ",0,&";
                // Accepting only after all writes means the writer must have queued the frames
                // while the connection was pending.
                NetworkStream s = unit.AcceptTcpClient().GetStream();
                // A missing byte then ends the read with an IOException after 30 seconds instead
                // of blocking the test.
                s.ReadTimeout = 30000;
                StringBuilder got = new StringBuilder();
                byte[] buf = new byte[4096];
                while (got.Length < sent.Length) got.Append(Encoding.ASCII.GetString(buf, 0, s.Read(buf, 0, buf.Length)));
                Assert.Equal(sent, got.ToString());
            }
            finally
            {
                h.Close();
                unit.Stop();
            }
        }

        [Fact]
        public void ShortOrBrokenFramesChangeNothing()
        {
            UnitConfiguration uc = new UnitConfiguration();
            uc.sharkNetNr = 1;
            Shark2 shark2 = new Shark2(uc);
            shark2.ProcessMessage("#0000010000000500000009");                  // status frame cut short
            shark2.ProcessMessage("#0104" + "0000" + new string('1', 100) + "!"); // config section cut short
            shark2.ProcessMessage("#000B00000001" + "FF00" + "!");              // screen row that decodes to 255 bytes, not 40
            // Two of the three frames must count as parse errors, while the screen row must leave
            // pixel (0,0) at red 255.
            Assert.Equal(2, uc.parse_errors);
            Assert.Equal(255, uc.screenBMP.GetPixel(0, 0).R);
            // uid, metal_counter and configData must keep their initial values after the broken
            // frames.
            Assert.Equal(0, uc.uid);
            Assert.Equal(-1, uc.metal_counter);
            Assert.True(uc.configData.All(v => v == 0));

            // Shark1 parses into the same configuration object, whose sharkNetNr is 1.
            Shark1 shark1 = new Shark1(uc);
            shark1.ProcessMessage("#,0,2,1,&");                                 // reply of another unit
            // The test expects status 2 after a reply naming another unit, and 1 after the
            // following reply naming unit 1.
            Assert.Equal(2, uc.status);
            shark1.ProcessMessage("#,0,1,1,&");
            Assert.Equal(1, uc.status);
        }
    }
}
