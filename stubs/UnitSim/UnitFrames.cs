// Part of the unit stand-in: the frames the units send, built to the layouts that the program reads
// (002_SharkNet2cs/src/Shark2Interface/Shark2Protocol.cs, Shark2Command.cs and Shark1.cs).
using System;
using System.Text;
using Shark2Interface;

namespace UnitSim
{
    public static class UnitFrames
    {
        public static int ToUnitTime(DateTime t) { return Convert.ToInt32((t - Shark2Protocol.TimeBase).TotalSeconds); }

        /// <summary>Parameter indexes of #0003 (set parameter) that reset the counters.</summary>
        public const int PARAM_RESET_PRODUCT_COUNTER = 0x0009;
        public const int PARAM_RESET_METAL_COUNTER = 0x000A;

        /// <summary>
        /// 0x0000 status reply: unit nr, metal counter, product counter, UID low then high word,
        /// software version, status byte: "#0000nnMMMMMMMMPPPPPPPPLLLLLLLLHHHHHHHHVVVVVVVVss!".
        /// </summary>
        public static string StatusFrame(int unitNr, int metalCounter, int productCounter, long uid, int swVersion, int status)
        {
            return "#0000" + unitNr.ToString("X2") + metalCounter.ToString("X8") + productCounter.ToString("X8") +
                ((uint)uid).ToString("X8") + ((uint)(uid >> 32)).ToString("X8") + swVersion.ToString("X8") + status.ToString("X2") + "!";
        }

        /// <summary>
        /// 0x0004 metal event: time (unit clock), value1 amplitude, value2 phase in 0.1 degree,
        /// value3 metal counter, value4 product counter, value5 product number, value6 position of
        /// the metal in mm (-1: none).
        /// </summary>
        public static string MetalFrame(DateTime time, int amplitude, int phase, int metalCounter, int productCounter, int productNr, int positionMm)
        {
            return "#0004" + ToUnitTime(time).ToString("X8") + (amplitude & 0xFFFF).ToString("X4") + (phase & 0xFFFF).ToString("X4") +
                (metalCounter & 0xFFFF).ToString("X4") + productCounter.ToString("X8") + (productNr & 0xFF).ToString("X2") + positionMm.ToString("X8") + "!";
        }

        /// <summary>
        /// 0x0900 board change on the unit (combi system): unit nr, the new board ID, the time of the
        /// change (unit clock): "#0900nnBBBBBBBBTTTTTTTT!". The board before it ended at that time.
        /// </summary>
        public static string BoardFrame(int unitNr, int boardId, DateTime time)
        {
            return "#0900" + unitNr.ToString("X2") + boardId.ToString("X8") + ToUnitTime(time).ToString("X8") + "!";
        }

        /// <summary>Text of the frames that carry 8-bit characters as two hex digits each.</summary>
        public static string HexText(string s)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in s) sb.Append(((byte)c).ToString("X2"));
            return sb.ToString();
        }

        /// <summary>
        /// 0x0701 parameter sheet line: the six ';' fields MenuNr;MenuName;MenuPath;ParaNr;ParaName;ParaValue
        /// (the order of ParameterData's constructor), sent as a character count and UTF-16 code units.
        /// </summary>
        public static string ParamSheetLineFrame(int menuNr, string menuName, string menuPath, int paraNr, string paraName, string paraValue)
        {
            string text = menuNr + ";" + menuName + ";" + menuPath + ";" + paraNr + ";" + paraName + ";" + paraValue;
            StringBuilder sb = new StringBuilder("#0701" + text.Length.ToString("X4"));
            foreach (char c in text) sb.Append(((int)c).ToString("X4"));
            return sb.Append('!').ToString();
        }

        // Screen (0x000B): a reply frame "#000BrrrrnnnnDD..!" carries rows rrrr .. rrrr+nnnn-1, run-length
        // coded as (count 1..255, byte) pairs. The request "#000Btttt" asks for the rows changed since the
        // last reply with type 1, for the whole screen otherwise.
        public const int SCREEN_ROWS_PER_FRAME = 8;
        public const int SCREEN_REQUEST_CHANGES = 1;

        public static byte[] RleEncode(byte[] raw, int offset, int length)
        {
            byte[] tmp = new byte[length * 2];
            int n = 0;
            for (int i = 0; i < length; )
            {
                byte b = raw[offset + i];
                int run = 1;
                while (i + run < length && run < 255 && raw[offset + i + run] == b) run++;
                tmp[n++] = (byte)run;
                tmp[n++] = b;
                i += run;
            }
            byte[] result = new byte[n];
            Array.Copy(tmp, result, n);
            return result;
        }

        public static string ScreenFrame(int firstRow, int rows, byte[] rle)
        {
            StringBuilder sb = new StringBuilder("#000B" + firstRow.ToString("X4") + rows.ToString("X4"));
            foreach (byte b in rle) sb.Append(b.ToString("X2"));
            return sb.Append('!').ToString();
        }

        /// <summary>Shark-1 (SHARK-100): the poll "#,0,nr,,&amp;" is answered "#,0,nr,status,&amp;", the status in decimal.</summary>
        public static string Shark1Reply(int unitNr, int status)
        {
            return string.Format("#,0,{0},{1},&", unitNr, status);
        }
    }
}
