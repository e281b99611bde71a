using System;

namespace Shark2Interface
{
    /// <summary>
    /// The readings of the unit frames that Shark2Command does not fix, kept in this one place.
    /// The program parses with Shark2Command and this class; the unit stand-in (stubs/UnitSim)
    /// compiles this file as source beside its own frame builders, so it must not use other program types.
    /// </summary>
    public static class Shark2Protocol
    {
        /// <summary>Unit clock: seconds since 2005-01-01 local time, as the time sync (#0008) sends.</summary>
        public static readonly DateTime TimeBase = new DateTime(2005, 1, 1, 0, 0, 0);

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

        /// <summary>
        /// 0x0200 login on the unit: value1 is the user level asked for (0..4). The program keeps no
        /// user list, so a level in range is granted under the name LoginName gives.
        /// </summary>
        public const int MAX_USER_LEVEL = 4;
        public static string LoginName(int level) { return "LEVEL " + level; }

        // ---------------------------------------------------------------------------------------
        // Screen (0x000B): 320 x 240 pixels, one bit each, 40 bytes a row, the leftmost pixel in the
        // highest bit, a set bit is dark. A reply frame "#000BrrrrnnnnDD..!" carries rows rrrr ..
        // rrrr+nnnn-1, run-length coded as (count 1..255, byte) pairs.
        public const int SCREEN_WIDTH = 320;
        public const int SCREEN_HEIGHT = 240;
        public const int SCREEN_BYTES_PER_ROW = SCREEN_WIDTH / 8;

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

        // ---------------------------------------------------------------------------------------
        // Shark-1 (SHARK-100): the poll "#,0,nr,,&" is answered "#,0,nr,status,&" with the status
        // byte as above in decimal.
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
