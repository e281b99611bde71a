// Stand-in for the FINE (STX/ETX frames) and Teltek (text lines) checkweighers (part of stubs/UnitSim):
// one product with pass weight 500.0, limits 15.0 below and above, tare 10.0, and the counters the
// weighed products raise. The frames follow what SharkNet2cs/CWCommand.cs parses.
using System;
using System.Globalization;

namespace UnitSim
{
    abstract class CheckweigherUnit : Unit
    {
        protected const double Pass = 500.0, Limit = 15.0, Tare = 10.0;
        protected int ProductNr = 1;
        protected string ProductName = "PRODUCT1";
        protected int CountPass, CountUnder, CountOver, CountMetal;
        int _next;

        protected CheckweigherUnit(int nr, Port port) : base(nr, port) { }

        protected static string W(double w, string format) { return w.ToString(format, CultureInfo.InvariantCulture); }

        /// <summary>Grade as CWCommand reads it: 0 under, 1 pass, 2 over.</summary>
        protected int Weigh(double weight)
        {
            int grade = weight < Pass - Limit ? 0 : weight > Pass + Limit ? 2 : 1;
            if (grade == 0) CountUnder++; else if (grade == 1) CountPass++; else CountOver++;
            return grade;
        }

        /// <summary>Weight 0 takes the next one of a fixed round of weights around the pass weight.</summary>
        protected double NextWeight(double weight)
        {
            double[] round = { 500.2, 498.7, 503.1, 480.0, 501.5, 520.4 };
            return weight > 0 ? weight : round[_next++ % round.Length];
        }

        protected abstract void ProductPassed(double weight);

        public override bool Command(string cmd, string arg)
        {
            if (cmd != "weight") return base.Command(cmd, arg);
            ProductPassed(double.Parse(arg, CultureInfo.InvariantCulture));
            return true;
        }
    }

    /// <summary>FINE (also ECO): sends each weight by itself; answers R with the counters, N with the name, C and CLR with ACK.</summary>
    class FineUnit : CheckweigherUnit
    {
        const char STX = '\x02', ETX = '\x03', ACK = '\x06';

        public FineUnit(int nr, Port port) : base(nr, port) { }

        string P { get { return ProductNr.ToString("D2"); } }

        /// <summary>Weights go out as six digits in 0.1 g; the program scales them (ScaleWeightCW, 0.1).</summary>
        static string T(double w) { return ((int)Math.Round(w * 10)).ToString("D6"); }

        protected override void ProductPassed(double weight)
        {
            weight = NextWeight(weight);
            int grade = Weigh(weight);
            Send(STX + P + "UPO"[grade] + T(weight) + ETX);
        }

        public override void Frame(string frame)
        {
            int s = frame.IndexOf(STX);
            if (s < 0) return;
            string f = frame.Substring(s + 1).TrimEnd(ETX);
            if (f == "CLR") Send("" + STX + ACK + ETX);
            else if (f.Length == 3 && f[2] == 'R')
                Send(STX + P + "A" + T(Pass) + T(Limit) + T(Pass - 2 * Limit) + T(Limit) + T(Pass + 2 * Limit) + T(Pass) + T(Tare) +
                    CountPass.ToString("D6") + CountUnder.ToString("D4") + CountOver.ToString("D4") + CountMetal.ToString("D4") + ETX);
            else if (f.Length == 3 && f[2] == 'N') Send(STX + P + "N" + ProductName.PadRight(8).Substring(0, 8) + ETX);
            else if (f.Length == 3 && f[2] == 'C')
            {
                CountPass = CountUnder = CountOver = CountMetal = 0;
                Program.Log("unit " + Nr + ": COUNTERS RESET");
                Send("" + STX + ACK + ETX);
            }
        }
    }

    /// <summary>Teltek: text lines ending CR LF; "X?" asks for a value, "E" resets, "Y&lt;n&gt;" sets the batch number.</summary>
    class TeltekUnit : CheckweigherUnit
    {
        int _batch = 1;
        double _sum, _sumSquares;
        int _sumCount;

        public TeltekUnit(int nr, Port port) : base(nr, port) { }

        void Line(string s) { Send(s + "\r\n"); }

        protected override void ProductPassed(double weight)
        {
            weight = NextWeight(weight);
            int grade = Weigh(weight);
            if (grade == 1) { _sum += weight; _sumSquares += weight * weight; _sumCount++; }
            // Grade codes on the line: '0' under, '2' pass, '1' over.
            Line("B" + W(weight, "0000.0") + "021"[grade]);
        }

        public override void Frame(string frame)
        {
            string f = frame.Trim();
            if (f.Length == 0) return;
            if (f == "E")
            {
                CountPass = CountUnder = CountOver = CountMetal = 0;
                _sum = _sumSquares = _sumCount = 0;
                Program.Log("unit " + Nr + ": COUNTERS RESET");
                Line("E");
                return;
            }
            if (f[0] == 'Y' && f != "Y?")
            {
                int.TryParse(f.Substring(1), out _batch);
                Program.Log("unit " + Nr + ": BATCH " + _batch);
                Line("Y" + _batch);
                return;
            }
            if (f.Length != 2 || f[1] != '?') return;
            switch (f[0])
            {
                case 'T': Line("T" + ProductNr.ToString("D3")); break;
                case 'Y': Line("Y" + _batch); break;
                case 'G': Line("G" + W(Pass, "0000.0")); break;
                case 'H': Line("H" + W(Tare, "0000.0")); break;
                case 'I': Line("I" + W(Limit, "0000.0")); break;
                case 'J': Line("J" + W(Limit, "0000.0")); break;
                case 'K': Line("K1"); break;
                case 'O': Line("O" + CountUnder.ToString("D5")); break;
                case 'P': Line("P" + CountOver.ToString("D5")); break;
                case 'Q': Line("Q" + CountPass.ToString("D5")); break;
                case 'S': Line("S00000"); break;
                case 'U': Line("U" + ProductName); break;
                case 'V': Line("V" + W(_sumCount > 0 ? _sum / _sumCount : 0, "0000.00")); break;
                case 'W': Line("W" + W(_sumCount > 1 ? Math.Sqrt(Math.Max(0, (_sumSquares - _sum * _sum / _sumCount) / (_sumCount - 1))) : 0, "0.00")); break;
            }
        }
    }
}
