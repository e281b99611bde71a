using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace SharkNet2cs
{
    /// <summary>
    /// Password hashing for the program lock (the LockHash setting) and the licence check. No serial number
    /// scheme is known, so CheckSerialNumber accepts none and the program runs as the trial LicenseCheck describes.
    /// </summary>
    public class PassHash
    {
        /// <summary>A non-zero 64-bit hash of the password (first 8 bytes of its SHA-256); 0 stays "no password".</summary>
        public static long GetHash(string password)
        {
            using (SHA256 sha = SHA256.Create())
            {
                long hash = BitConverter.ToInt64(sha.ComputeHash(Encoding.UTF8.GetBytes(password ?? "")), 0);
                return hash == 0 ? 1 : hash;
            }
        }

        /// <summary>True when a password is set (lockHash not 0) and the given one hashes to it.</summary>
        public static bool Check(string password, long lockHash)
        {
            return lockHash != 0 && GetHash(password) == lockHash;
        }

        /// <summary>
        /// An identifier of the volume as 8 hex digits: a hash of its root path and total size (the drive letter
        /// names it on Windows; elsewhere the volume of the working directory). Never throws.
        /// </summary>
        public string GetVolumeSerial(string drive)
        {
            try
            {
                string root = Path.GetPathRoot(Environment.CurrentDirectory);
                if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                    root = drive.TrimEnd(':', '\\') + ":\\";
                DriveInfo info = new DriveInfo(root);
                return (GetHash(info.RootDirectory.FullName + info.TotalSize) & 0xFFFFFFFFL).ToString("X8");
            }
            catch (Exception)
            {
                return (GetHash(drive) & 0xFFFFFFFFL).ToString("X8");
            }
        }

        /// <summary>No serial number scheme is given, so no serial is accepted.</summary>
        public bool CheckSerialNumber(string volumeId, string serialNumber)
        {
            return false;
        }
    }
}
