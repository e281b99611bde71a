// Stand-in for the units on the production line. It plays Shark-2, Shark-1 (SHARK-100, also several on
// one RS-485 port) and FINE and Teltek checkweighers on the TCP ports that stubs/SerialPort.cs maps the
// program's COM ports to, answering the frames SharkUnits.cs, RS485Handler.cs and Checkweigher.cs send.
//
//   mono UnitSim.exe [--seconds N] [--base P] [--verbose] (devices.csv | COMn=kind:nr[,nr..][:uid] ...)
//   kind: shark2, shark1, fine, teltek; devices.csv as the program keeps it (UnitType 2, 1/3, 10/12/13, 11).
//
// Commands on stdin, one a line: "<unitNr> <command> [args]":
//   Shark-2: metal [amplitude] | teach | stopteach | freeze <mode> | name <text> | password <idx> <hash>
//            | param <idx> <value> | login <level> | sheet | oldsheet | status <s> | board <id>
//   Shark-1: status <s>        checkweighers: weight <grams>        all: silent <seconds>
// It stops when stdin closes, on "quit", or after --seconds.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Shark2Interface;

namespace UnitSim
{
    /// <summary>
    /// Arguments become Port objects holding their units, either from COMn=kind:nr specs or from
    /// devices.csv rows grouped by COM number. Each unit is registered by number, with a later
    /// duplicate replacing an earlier one, and each port listens on loopback at the base plus its
    /// COM number; the base comes from SHARKNET2_SERIAL_TCP_BASE, or 47000 when that is unset or
    /// not a number, unless --base is given. Each accepted connection is served on its own thread,
    /// and a new connection closes the previous stream, so replies go to the latest client.
    /// Incoming text is cut into frames at the port kind's end character, and each frame goes to
    /// every unit on the port that is not silent, under that unit's lock; each unit checks for
    /// itself whether the frame is addressed to it. The main thread runs stdin commands under the
    /// same unit lock, so a command and a frame never interleave on one unit.
    /// </summary>
    static class Program
    {
        public static bool Verbose;
        static readonly Dictionary<int, Unit> units = new Dictionary<int, Unit>();
        static Timer stopTimer;

        public static void Log(string s)
        {
            lock (units) Console.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff", CultureInfo.InvariantCulture) + " " + s);
        }

        static int Main(string[] args)
        {
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            int seconds = 0, tcpBase;
            if (!int.TryParse(Environment.GetEnvironmentVariable("SHARKNET2_SERIAL_TCP_BASE"), out tcpBase)) tcpBase = 47000;
            var ports = new List<Port>();
            for (int i = 0; i < args.Length; i++)
            {
                if (args[i] == "--seconds") seconds = int.Parse(args[++i]);
                else if (args[i] == "--base") tcpBase = int.Parse(args[++i]);
                else if (args[i] == "--verbose") Verbose = true;
                else if (args[i].EndsWith(".csv", StringComparison.OrdinalIgnoreCase)) ports.AddRange(ReadDevices(args[i]));
                else ports.Add(ParseSpec(args[i]));
            }
            if (ports.Count == 0)
            {
                Console.Error.WriteLine("usage: UnitSim [--seconds N] [--base P] [--verbose] (devices.csv | COMn=shark2|shark1|fine|teltek:nr[,nr..][:uid] ...)");
                return 2;
            }
            foreach (Port p in ports)
            {
                foreach (Unit u in p.Units) units[u.Nr] = u;
                p.Start(tcpBase);
            }
            if (seconds > 0) stopTimer = new Timer(_ => Environment.Exit(0), null, seconds * 1000, Timeout.Infinite);

            string line;
            while ((line = Console.In.ReadLine()) != null)
            {
                string[] w = line.Trim().Split(new[] { ' ' }, 3, StringSplitOptions.RemoveEmptyEntries);
                if (w.Length == 1 && w[0] == "quit") break;
                int nr;
                Unit u;
                if (w.Length < 2 || !int.TryParse(w[0], out nr) || !units.TryGetValue(nr, out u))
                {
                    Log("? " + line);
                    continue;
                }
                try
                {
                    lock (u)
                    {
                        if (w[1] == "silent") u.SilentUntil = DateTime.Now.AddSeconds(int.Parse(w[2]));
                        else if (!u.Command(w[1], w.Length > 2 ? w[2] : "")) Log("? " + line);
                    }
                }
                catch (Exception ex) { Log("! " + line + ": " + ex.Message); }
            }
            return 0;
        }

        static Port ParseSpec(string spec)
        {
            // COMn=kind:nr[,nr..][:uid]
            string[] a = spec.Split('=');
            string[] b = a[1].Split(':');
            var p = new Port(int.Parse(a[0].Substring(3)), b[0]);
            foreach (string nr in b[1].Split(','))
                p.Units.Add(Unit.Create(b[0], int.Parse(nr), b.Length > 2 ? long.Parse(b[2]) : 0, p));
            return p;
        }

        /// <summary>devices.csv: optional "Sep=x" line, a header, then UnitNr;UnitType;UID;UnitName;Description;ComPort;...</summary>
        static IEnumerable<Port> ReadDevices(string file)
        {
            var byCom = new Dictionary<int, Port>();
            char sep = ';';
            bool header = true;
            foreach (string line in File.ReadAllLines(file))
            {
                if (line.StartsWith("Sep=") && line.Length > 4) { sep = line[4]; continue; }
                if (header) { header = false; continue; }
                string[] f = line.Split(sep);
                if (f.Length < 6) continue;
                int type = int.Parse(f[1]), com = int.Parse(f[5]);
                string kind = type == 2 ? "shark2" : (type == 1 || type == 3) ? "shark1" : type == 11 ? "teltek" : (type >= 10 && type <= 13) ? "fine" : null;
                if (kind == null) continue;
                Port p;
                if (!byCom.TryGetValue(com, out p)) byCom[com] = p = new Port(com, kind);
                p.Units.Add(Unit.Create(kind, int.Parse(f[0]), long.Parse(f[2]), p));
            }
            return byCom.Values;
        }
    }

    /// <summary>One COM port: listens on its TCP port, frames what comes in and hands each frame to its unit(s).</summary>
    class Port
    {
        public readonly int Com;
        public readonly string Kind;
        public readonly List<Unit> Units = new List<Unit>();
        private NetworkStream _stream;
        private readonly object _writeLock = new object();

        public Port(int com, string kind) { Com = com; Kind = kind; }

        public void Start(int tcpBase)
        {
            var listener = new TcpListener(IPAddress.Loopback, tcpBase + Com);
            listener.Start();
            Program.Log(string.Format("COM{0} on 127.0.0.1:{1}: {2} {3}", Com, tcpBase + Com, Kind, string.Join(",", Units.Select(u => u.Nr))));
            var t = new Thread(() =>
            {
                while (true)
                {
                    TcpClient c = listener.AcceptTcpClient();
                    c.NoDelay = true;
                    Program.Log("COM" + Com + " connected");
                    var r = new Thread(() => Serve(c)) { IsBackground = true };
                    r.Start();
                }
            }) { IsBackground = true };
            t.Start();
        }

        void Serve(TcpClient c)
        {
            NetworkStream s = c.GetStream();
            lock (_writeLock) { if (_stream != null) _stream.Close(); _stream = s; }
            var buf = new byte[65536];
            var pending = new StringBuilder();
            try
            {
                int n;
                while ((n = s.Read(buf, 0, buf.Length)) > 0)
                {
                    pending.Append(Encoding.UTF8.GetString(buf, 0, n));
                    string frame;
                    while ((frame = NextFrame(pending)) != null)
                    {
                        if (Program.Verbose) Program.Log("COM" + Com + " << " + frame.Trim());
                        foreach (Unit u in Units)
                            lock (u)
                                if (DateTime.Now >= u.SilentUntil) u.Frame(frame);
                    }
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            Program.Log("COM" + Com + " disconnected");
            c.Close();
        }

        /// <summary>Takes the next whole frame off the buffer: '\n' ends Shark-2 and Teltek frames, '&amp;' Shark-1, ETX FINE.</summary>
        string NextFrame(StringBuilder b)
        {
            string s = b.ToString();
            char end = Kind == "shark1" ? '&' : Kind == "fine" ? '\x03' : '\n';
            int i = s.IndexOf(end);
            if (i < 0) return null;
            b.Remove(0, i + 1);
            return s.Substring(0, i + 1);
        }

        public void Send(string frame)
        {
            if (Program.Verbose) Program.Log("COM" + Com + " >> " + frame.Trim());
            byte[] bytes = Encoding.UTF8.GetBytes(frame);
            lock (_writeLock)
            {
                try { if (_stream != null) _stream.Write(bytes, 0, bytes.Length); }
                catch (Exception) { _stream = null; }
            }
        }
    }

    abstract class Unit
    {
        public readonly int Nr;
        protected readonly Port Port;
        public DateTime SilentUntil = DateTime.MinValue;
        public int Status = Shark2Protocol.STATUS_OK;

        protected Unit(int nr, Port port) { Nr = nr; Port = port; }

        public static Unit Create(string kind, int nr, long uid, Port port)
        {
            switch (kind)
            {
                case "shark2": return new Shark2Unit(nr, uid != 0 ? uid : 0x0000534B00000000L + nr, port);
                case "shark1": return new Shark1Unit(nr, port);
                case "fine": return new FineUnit(nr, port);
                case "teltek": return new TeltekUnit(nr, port);
            }
            throw new ArgumentException("unknown unit kind " + kind);
        }

        public abstract void Frame(string frame);
        public virtual bool Command(string cmd, string arg)
        {
            if (cmd != "status") return false;
            Status = int.Parse(arg);
            return true;
        }
        protected void Send(string frame) { Port.Send(frame); }
    }

    class Shark1Unit : Unit
    {
        public Shark1Unit(int nr, Port port) : base(nr, port) { }

        public override void Frame(string frame)
        {
            int nr, status;
            if (Shark2Protocol.ParseShark1(frame, out nr, out status) && nr == Nr)
            {
                // An RS-485 line turns round only after the sender drops DTR (10 ms); answer later.
                Thread.Sleep(50);
                Send(UnitFrames.Shark1Reply(Nr, Status));
            }
        }
    }
}
