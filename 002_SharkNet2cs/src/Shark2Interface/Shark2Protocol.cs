using System;
using System.Text;

namespace Shark2Interface
{
    /// <summary>
    /// The readings of the unit frames that the code itself leaves open, kept in this one place.
    /// The program parses with Shark2Command and this class; the unit stand-in (stubs/UnitSim)
    /// compiles this file as source to build the same frames, so it must not use other program types.
    /// </summary>
    public static class Shark2Protocol
    {
        /// <summary>Unit clock: seconds since 2005-01-01 local time, as the time sync (#0008) sends.</summary>
        public static readonly DateTime TimeBase = new DateTime(2005, 1, 1, 0, 0, 0);

        public static int ToUnitTime(DateTime t) { return Convert.ToInt32((t - TimeBase).TotalSeconds); }
        public static DateTime FromUnitTime(int seconds) { return TimeBase.AddSeconds((uint)seconds); }

        /// <summary>Status byte of the 0x0000 reply and of the Shark-1 poll reply; values as UnitConfiguration.status.</summary>
        public const int STATUS_OK = 0;
        public const int STATUS_FAULT = 1;
        public const int STATUS_IDLE = 2;

        /// <summary>Any other status byte counts as a fault.</summary>
        public static int UnitStatus(int statusByte)
        {
            return (statusByte == STATUS_OK || statusByte == STATUS_IDLE) ? statusByte : STATUS_FAULT;
        }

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

        /// <summary>
        /// 0x0200 login on the unit: value1 is the user level asked for (0..4). The program keeps no
        /// user list, so a level in range is granted under the name LoginName gives.
        /// </summary>
        public const int MAX_USER_LEVEL = 4;
        public static string LoginName(int level) { return "LEVEL " + level; }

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

        // ---------------------------------------------------------------------------------------
        // Screen (0x000B): 320 x 240 pixels, one bit each, 40 bytes a row, the leftmost pixel in the
        // highest bit, a set bit is dark. A reply frame "#000BrrrrnnnnDD..!" carries rows rrrr ..
        // rrrr+nnnn-1, run-length coded as (count 1..255, byte) pairs. The request "#000Btttt" asks
        // for the whole screen with type 2 and for the rows changed since the last reply with type 1.
        public const int SCREEN_WIDTH = 320;
        public const int SCREEN_HEIGHT = 240;
        public const int SCREEN_BYTES_PER_ROW = SCREEN_WIDTH / 8;
        public const int SCREEN_ROWS_PER_FRAME = 8;
        public const int SCREEN_REQUEST_CHANGES = 1;
        public const int SCREEN_REQUEST_FULL = 2;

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

        /// <summary>Decodes rleLength bytes into dst from dstOffset; returns the bytes written, or -1 if they do not fit.</summary>
        public static int RleDecode(byte[] rle, int rleLength, byte[] dst, int dstOffset)
        {
            int n = 0;
            for (int i = 0; i + 1 < rleLength; i += 2)
            {
                if (dstOffset + n + rle[i] > dst.Length) return -1;
                for (int k = 0; k < rle[i]; k++) dst[dstOffset + n++] = rle[i + 1];
            }
            return n;
        }

        public static string ScreenFrame(int firstRow, int rows, byte[] rle)
        {
            StringBuilder sb = new StringBuilder("#000B" + firstRow.ToString("X4") + rows.ToString("X4"));
            foreach (byte b in rle) sb.Append(b.ToString("X2"));
            return sb.Append('!').ToString();
        }

        // ---------------------------------------------------------------------------------------
        // Shark-1 (SHARK-100): the poll "#,0,nr,,&" is answered "#,0,nr,status,&" with the status
        // byte as above in decimal.
        public static string Shark1Reply(int unitNr, int status)
        {
            return string.Format("#,0,{0},{1},&", unitNr, status);
        }

        /// <summary>Reads a poll or its reply; false for any other frame.</summary>
        public static bool ParseShark1(string frame, out int unitNr, out int status)
        {
            unitNr = -1;
            status = STATUS_OK;
            string[] f = frame.Trim().Split(',');
            if (f.Length < 5 || f[0] != "#" || f[1] != "0" || !f[f.Length - 1].StartsWith("&") || !int.TryParse(f[2], out unitNr))
                return false;
            return f[3] == "" || int.TryParse(f[3], out status);
        }
    }
}
