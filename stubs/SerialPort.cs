// Stand-in for System.IO.Ports.SerialPort (System.dll), compiled into the program as source (it binds
// over System.dll's types, warning CS0436). Mono's SerialPort never raises DataReceived, so this one
// reaches the units through the unit stand-in (stubs/UnitSim) instead of a serial line: port "COMn"
// is the TCP port 127.0.0.1:(base + n), base from the environment variable SHARKNET2_SERIAL_TCP_BASE
// (default 47000). Only the members the program calls are here; line settings are kept and ignored.
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace System.IO.Ports
{
    public delegate void SerialDataReceivedEventHandler(object sender, SerialDataReceivedEventArgs e);

    public class SerialDataReceivedEventArgs : EventArgs
    {
    }

    public class SerialPort : IDisposable
    {
        public const int DefaultTcpBase = 47000;

        private TcpClient _client;
        private NetworkStream _stream;
        private Decoder _decoder;
        private readonly StringBuilder _in = new StringBuilder();
        private readonly object _lock = new object();

        public string PortName { get; set; } = "COM1";
        public int BaudRate { get; set; } = 9600;
        public int DataBits { get; set; } = 8;
        public StopBits StopBits { get; set; } = StopBits.One;
        public Parity Parity { get; set; } = Parity.None;
        /// <summary>
        /// ReadTimeout and WriteTimeout are stored but never read, so Write blocks for as long as
        /// the socket does, where the library throws TimeoutException once a finite WriteTimeout
        /// passes.
        /// </summary>
        public int ReadTimeout { get; set; } = -1;
        public int WriteTimeout { get; set; } = -1;
        public bool DtrEnable { get; set; }
        public Encoding Encoding { get; set; } = Encoding.ASCII;

        public event SerialDataReceivedEventHandler DataReceived;

        public bool IsOpen { get { return _stream != null; } }

        /// <summary>The TCP port that PortName stands for.</summary>
        public static int TcpPortOf(string portName)
        {
            int n, tcpBase;
            if (portName == null || !portName.StartsWith("COM", StringComparison.OrdinalIgnoreCase) || !int.TryParse(portName.Substring(3), out n) || n < 1)
                throw new ArgumentException("The given port name does not start with COM/com or does not resolve to a valid serial port.", "portName");
            if (!int.TryParse(Environment.GetEnvironmentVariable("SHARKNET2_SERIAL_TCP_BASE"), out tcpBase)) tcpBase = DefaultTcpBase;
            return tcpBase + n;
        }

        public void Open()
        {
            if (IsOpen) throw new InvalidOperationException("The port is already open.");
            int tcpPort = TcpPortOf(PortName);
            TcpClient client = new TcpClient(AddressFamily.InterNetwork);
            try
            {
                client.NoDelay = true;
                client.Connect("127.0.0.1", tcpPort);
            }
            catch (SocketException)
            {
                client.Close();
                throw new IOException("The port '" + PortName + "' does not exist.");
            }
            _client = client;
            _stream = client.GetStream();
            _decoder = Encoding.GetDecoder();
            lock (_lock) _in.Clear();
            Thread reader = new Thread(ReadLoop);
            reader.IsBackground = true;
            reader.Start(_stream);
        }

        /// <summary>Raises DataReceived for each chunk read; ends, and closes the port, when the unit side goes away.</summary>
        private void ReadLoop(object state)
        {
            NetworkStream stream = (NetworkStream)state;
            byte[] buf = new byte[4096];
            char[] chars = new char[4096 * 4];
            try
            {
                int n;
                while ((n = stream.Read(buf, 0, buf.Length)) > 0)
                {
                    int c = _decoder.GetChars(buf, 0, n, chars, 0);
                    lock (_lock) _in.Append(chars, 0, c);
                    SerialDataReceivedEventHandler handler = DataReceived;
                    // DataReceived fires only once a read decodes to at least one character, so
                    // bytes of a split multi-byte character raise no event until the rest arrives.
                    if (handler != null && c > 0) handler(this, new SerialDataReceivedEventArgs());
                }
            }
            catch (Exception)
            {
            }
            // When the unit side disconnects or a read fails, the port closes itself, so IsOpen
            // turns false and later writes throw; the library's SerialPort does not close on its
            // own.
            if (_stream == stream) Close();
        }

        public string ReadExisting()
        {
            lock (_lock)
            {
                string s = _in.ToString();
                _in.Clear();
                return s;
            }
        }

        public void Write(string text)
        {
            byte[] bytes = Encoding.GetBytes(text);
            Write(bytes, 0, bytes.Length);
        }

        public void Write(byte[] buffer, int offset, int count)
        {
            NetworkStream stream = _stream;
            if (stream == null) throw new InvalidOperationException("The port is closed.");
            stream.Write(buffer, offset, count);
        }

        public void Close()
        {
            NetworkStream stream = _stream;
            TcpClient client = _client;
            _stream = null;
            _client = null;
            if (stream != null) stream.Close();
            if (client != null) client.Close();
        }

        public void Dispose()
        {
            Close();
        }
    }
}
