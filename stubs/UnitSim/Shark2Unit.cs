// Stand-in for a Shark-2 unit (part of stubs/UnitSim): status and counters, clock, a screen that shows the
// keys and commands received, configuration memory, firmware upload, parameter sheets, metal events and
// analysis data. Its frames are built in UnitFrames.cs.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Text;
using Shark2Interface;

namespace UnitSim
{
    class Shark2Unit : Unit
    {
        public const int CONFIG_WORDS = 33792;
        const int UID_HIGH_WORD = 32779, UID_LOW_WORD = 32780;

        readonly long _uid;
        int _swVersion = 0x01050203;     // "1.52c"
        int _metalCounter, _productCounter, _productNr = 1;
        DateTime _lastCount = DateTime.Now;
        TimeSpan _clockOffset = TimeSpan.Zero;
        bool _analysis;
        int _dataPos;
        readonly int[] _config = new int[CONFIG_WORDS];
        int[] _configIn;
        List<byte> _firmware;
        readonly Dictionary<int, int> _params = new Dictionary<int, int>();
        string _productName = "PRODUCT 1";
        int _userLevel, _freezeMode;
        bool _teach;
        readonly List<string> _events = new List<string>();
        byte[] _lastScreen;

        public Shark2Unit(int nr, long uid, Port port) : base(nr, port)
        {
            _uid = uid;
            for (int i = 0; i < CONFIG_WORDS; i++) _config[i] = i * 31 + nr;
            _config[UID_HIGH_WORD] = (int)(uid >> 32);
            _config[UID_LOW_WORD] = (int)uid;
            Event("STARTED");
        }

        DateTime Clock { get { return DateTime.Now + _clockOffset; } }

        void Event(string text)
        {
            _events.Add(text);
            if (_events.Count > 8) _events.RemoveAt(0);
            Program.Log("unit " + Nr + ": " + text);
        }

        static int Hex(string s, int pos, int len) { return Convert.ToInt32(s.Substring(pos, len), 16); }

        static string Text(string hex)
        {
            var sb = new StringBuilder();
            for (int i = 0; i + 1 < hex.Length; i += 2)
            {
                char c = (char)Convert.ToInt32(hex.Substring(i, 2), 16);
                if (c == 0) break;
                sb.Append(c);
            }
            return sb.ToString();
        }

        public override void Frame(string frame)
        {
            string f = frame.Trim();
            if (f.Length < 5 || f[0] != '#') return;
            int id;
            if (!int.TryParse(f.Substring(1, 4), NumberStyles.HexNumber, null, out id)) return;
            string d = f.Substring(5).TrimEnd('!');
            switch (id)
            {
                case 0x0000:
                    Count();
                    Send(UnitFrames.StatusFrame(Nr, _metalCounter, _productCounter, _uid, _swVersion, Status));
                    if (_analysis) SendAnalysis(10);
                    break;
                case 0x0801: _analysis = d.Length >= 4 && Hex(d, 2, 2) != 0; break;
                case 0x0001:
                case 0x0010:
                    int idx = Hex(d, 2, 4), val = (int)Convert.ToUInt32(d.Substring(10, 8), 16);
                    if (idx != 0xFFFF) _params[idx] = val;
                    Event(string.Format("PARAM {0:X4} = {1}", idx, val));
                    break;
                case 0x0003:
                    int pidx = Hex(d, 0, 4);
                    if (pidx == UnitFrames.PARAM_RESET_METAL_COUNTER) { _metalCounter = 0; Event("METAL COUNTER RESET"); }
                    else if (pidx == UnitFrames.PARAM_RESET_PRODUCT_COUNTER) { _productCounter = 0; Event("PRODUCT COUNTER RESET"); }
                    else { _params[pidx] = (int)Convert.ToUInt32(d.Substring(4, 8), 16); Event(string.Format("PASSWORD {0:X4}", pidx)); }
                    break;
                case 0x0008:
                    _clockOffset = Shark2Protocol.FromUnitTime((int)Convert.ToUInt32(d.Substring(0, 8), 16)) - DateTime.Now;
                    Event("CLOCK SET " + Clock.ToString("yyyy-MM-dd HH:mm:ss"));
                    break;
                case 0x000B: SendScreen(Hex(d, 0, 4)); break;
                case 0x000C: Event(string.Format("KEY {0:X4}", Hex(d, 0, 4))); break;
                case 0x0015: Event(string.Format("KEY {0:X4} REPEAT", Hex(d, 0, 4))); break;
                case 0x000D: _teach = true; Event("TEACH START"); break;
                case 0x0012: _teach = false; Event("TEACH STOP"); break;
                case 0x000E: _productName = Text(d.Substring(2)); Event("PRODUCT NAME " + _productName); break;
                case 0x0011: _freezeMode = Hex(d, 0, 2); Event("FREEZE " + _freezeMode); break;
                case 0x0013: _userLevel = Hex(d, 0, 2); Event("USER LEVEL " + _userLevel); break;
                case 0x0108: Event("RESTART"); SilentUntil = DateTime.Now.AddSeconds(3); break;
                case 0x0103:
                    for (int sec = 0; sec < CONFIG_WORDS / 64; sec++)
                    {
                        var sb = new StringBuilder("#0104" + sec.ToString("X4"));
                        for (int k = 0; k < 64; k++) sb.Append(_config[sec * 64 + k].ToString("X8"));
                        Send(sb.Append('!').ToString());
                    }
                    Event("CONFIG READ");
                    break;
                case 0x0105: _configIn = new int[CONFIG_WORDS]; break;
                case 0x0107:
                    if (_configIn == null) break;
                    int pos = Hex(d, 0, 4) * 64;
                    for (int k = 4; k + 8 <= d.Length && pos < CONFIG_WORDS; k += 8) _configIn[pos++] = (int)Convert.ToUInt32(d.Substring(k, 8), 16);
                    break;
                case 0x0106:
                    if (_configIn == null) break;
                    if (new Crc16().ComputeChecksum(_configIn) == Hex(d, 0, 4)) { Array.Copy(_configIn, _config, CONFIG_WORDS); Event("CONFIG WRITTEN"); }
                    else Event("CONFIG CRC ERROR");
                    _configIn = null;
                    break;
                case 0x0100: _firmware = new List<byte>(); break;
                case 0x0102:
                    if (_firmware == null) break;
                    for (int k = 0; k + 2 <= d.Length; k += 2) _firmware.Add((byte)Hex(d, k, 2));
                    break;
                case 0x0101:
                    if (_firmware == null) break;
                    bool ok = new Crc16().ComputeChecksum(_firmware.ToArray()) == Hex(d, 0, 4);
                    Event(ok ? "FIRMWARE OK " + _firmware.Count + " BYTES" : "FIRMWARE CRC ERROR");
                    _firmware = null;
                    if (ok) SilentUntil = DateTime.Now.AddSeconds(3);
                    break;
                case 0x0201:
                    Event(Hex(d, 0, 2) != 0 ? "LOGIN " + Text(d.Substring(2)) : "LOGIN REFUSED");
                    break;
                case 0x0210: Event(string.Format("PRODUCT {0} = {1}", Hex(d, 0, 2), Text(d.Substring(2)))); break;
                case 0x0703: Event("SHEET SAVED"); break;
            }
        }

        void Count()
        {
            int n = (int)(DateTime.Now - _lastCount).TotalSeconds;
            _productCounter += n;
            _lastCount = _lastCount.AddSeconds(n);
        }

        void SendAnalysis(int samples)
        {
            for (int i = 0; i < samples; i++, _dataPos++)
            {
                double a = _dataPos * 0.2;
                int x = (int)(1000 * Math.Sin(a)), y = (int)(800 * Math.Cos(a));
                var sb = new StringBuilder("#0800" + Nr.ToString("X2") + (_dataPos & 0xFFFF).ToString("X4"));
                foreach (int v in new[] { x, y, x / 2, y / 2, x / 4, y / 4, Math.Abs(x) / 10, 1, -1, 10, -10, 100, -100 })
                    sb.Append((v & 0xFFFF).ToString("X4"));
                sb.Append(0x01.ToString("X2")).Append(0x02.ToString("X2")).Append(500.ToString("X4")).Append((_dataPos * 50).ToString("X8")).Append("00!");
                Send(sb.ToString());
            }
        }

        /// <summary>Draws the screen, packs it one bit a pixel and sends all rows (type 2) or the changed ones.</summary>
        void SendScreen(int type)
        {
            int bpr = Shark2Protocol.SCREEN_BYTES_PER_ROW, h = Shark2Protocol.SCREEN_HEIGHT;
            byte[] raw = new byte[bpr * h];
            using (var bmp = new Bitmap(Shark2Protocol.SCREEN_WIDTH, h))
            {
                using (Graphics g = Graphics.FromImage(bmp))
                using (var font = new Font(FontFamily.GenericMonospace, 10f, FontStyle.Bold, GraphicsUnit.Pixel))
                {
                    g.Clear(Color.White);
                    var lines = new List<string> {
                        string.Format("UNIT {0}   {1}", Nr, Clock.ToString("yyyy-MM-dd HH:mm:ss")),
                        string.Format("PRODUCTS {0}  METAL {1}", _productCounter, _metalCounter),
                        string.Format("{0}{1}  LEVEL {2}  FREEZE {3}", _productName, _teach ? "  TEACH" : "", _userLevel, _freezeMode),
                        "" };
                    lines.AddRange(_events);
                    for (int i = 0; i < lines.Count; i++) g.DrawString(lines[i], font, Brushes.Black, 4, 4 + i * 18);
                }
                for (int y = 0; y < h; y++)
                    for (int x = 0; x < Shark2Protocol.SCREEN_WIDTH; x++)
                        if (bmp.GetPixel(x, y).GetBrightness() < 0.5f) raw[y * bpr + x / 8] |= (byte)(0x80 >> (x & 7));
            }
            int step = UnitFrames.SCREEN_ROWS_PER_FRAME;
            for (int row = 0; row < h; row += step)
            {
                bool changed = _lastScreen == null || type != UnitFrames.SCREEN_REQUEST_CHANGES;
                for (int k = row * bpr; !changed && k < (row + step) * bpr; k++) changed = raw[k] != _lastScreen[k];
                if (changed) Send(UnitFrames.ScreenFrame(row, step, UnitFrames.RleEncode(raw, row * bpr, step * bpr)));
            }
            _lastScreen = raw;
        }

        public override bool Command(string cmd, string arg)
        {
            string[] a = arg.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            switch (cmd)
            {
                case "metal":
                    Count();
                    _metalCounter++;
                    Send(UnitFrames.MetalFrame(Clock, a.Length > 0 ? int.Parse(a[0]) : 250, 450, _metalCounter, _productCounter, _productNr, 1234));
                    Event("METAL " + _metalCounter);
                    return true;
                case "teach": _teach = true; Send("#000D" + Nr.ToString("X2") + "!"); return true;
                case "stopteach": _teach = false; Send("#0012" + Nr.ToString("X2") + "!"); return true;
                case "freeze": _freezeMode = int.Parse(a[0]); Send("#0011" + _freezeMode.ToString("X2") + "!"); return true;
                case "name": _productName = arg; Send("#000E" + Nr.ToString("X2") + UnitFrames.HexText(arg) + "!"); return true;
                case "password": Send("#0014" + int.Parse(a[0]).ToString("X4") + int.Parse(a[1]).ToString("X8") + "!"); return true;
                case "param":
                    int idx = int.Parse(a[0]), val = int.Parse(a[1]);
                    _params[idx] = val;
                    Send("#0001" + Nr.ToString("X2") + idx.ToString("X4") + idx.ToString("X4") + val.ToString("X8") + "!");
                    return true;
                case "board": Send(UnitFrames.BoardFrame(Nr, int.Parse(a[0]), Clock)); Event("BOARD " + a[0]); return true;
                case "login": Send("#0200" + int.Parse(a[0]).ToString("X8") + "!"); return true;
                case "sheet": SendSheet(); return true;
                case "oldsheet": SendOldSheet(); return true;
            }
            return base.Command(cmd, arg);
        }

        void SendSheet()
        {
            int device = 1000 + Nr, project = 4711;
            Send("#0703" + device.ToString("X8") + project.ToString("X8") + "!");
            Send("#0700!");
            Send(UnitFrames.ParamSheetLineFrame(1, "SYSTEM", "MAIN/SYSTEM", 0x6f, "LANGUAGE", "ENGLISH"));
            Send(UnitFrames.ParamSheetLineFrame(1, "SYSTEM", "MAIN/SYSTEM", 0xf4, "VERSION", "1.52c"));
            Send(UnitFrames.ParamSheetLineFrame(1, "SYSTEM", "MAIN/SYSTEM", 0x3b4, "DEVICE NR", device.ToString()));
            Send(UnitFrames.ParamSheetLineFrame(1, "SYSTEM", "MAIN/SYSTEM", 0xdd, "PROJECT NR", project.ToString()));
            Send(UnitFrames.ParamSheetLineFrame(1, "SYSTEM", "MAIN/SYSTEM", 0xee, "MODULE NR", "M" + Nr));
            Send(UnitFrames.ParamSheetLineFrame(2, "PRODUCT", "MAIN/PRODUCT", 0x120, "PRODUCT NAME", _productName));
            Send(UnitFrames.ParamSheetLineFrame(2, "PRODUCT", "MAIN/PRODUCT", 0x121, "SENSITIVITY", "80"));
            Send("#0702!");
            Event("SHEET SENT");
        }

        void SendOldSheet()
        {
            Action<int, int, string, string> line = (idx, val, name, text) =>
                Send("#000A" + idx.ToString("X8") + val.ToString("X8") + UnitFrames.HexText(name + "\t" + text) + "!");
            line(1, 80, "SENSITIVITY", "80");
            line(1036, 300, "MAGNETISATION", "300");
            for (int i = 0; i < 64; i++)
            {
                int r = 200 + (int)(100 * Math.Sin(i * Math.PI / 32));
                line(1088 + i, r | (r / 2 << 16), "TEACH AREA " + i, r.ToString());
            }
            Send(UnitFrames.StatusFrame(Nr, _metalCounter, _productCounter, _uid, _swVersion, Status));
            Event("OLD SHEET SENT");
        }
    }
}
