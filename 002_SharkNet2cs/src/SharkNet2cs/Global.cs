using System;
using System.IO;
using System.Threading;

namespace SharkNet2cs
{
    /// <summary>
    /// Exception log of the unit layer. Like Form1.LogMessageToFile it appends a time-stamped line
    /// under SHARKNET2_LIGHT_DIRECTORY + "Logs": log_exception.txt, or log_exception_unit_NNN.txt
    /// for a unit. Failures to write are swallowed, so logging never stops the caller.
    /// </summary>
    public static class Global
    {
        private static readonly object logLock = new object();

        public static void LogExceptionToFile(string msg)
        {
            WriteLine("log_exception.txt", msg);
        }

        public static void LogExceptionToFile(string msg, int unitNr)
        {
            WriteLine("log_exception_unit_" + unitNr.ToString("D3") + ".txt", msg);
        }

        /// <summary>Type, message, stack trace and inner exceptions, as Exception.ToString gives them.</summary>
        public static string GetExceptionString(Exception ex)
        {
            return ex == null ? string.Empty : ex.ToString();
        }

        private static void WriteLine(string fileName, string msg)
        {
            string logDirectory = Environment.GetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY") + "Logs";
            try
            {
                lock (logLock)
                {
                    if (!Directory.Exists(logDirectory))
                    {
                        Directory.CreateDirectory(logDirectory);
                    }
                    using (StreamWriter sw = new StreamWriter(logDirectory + "\\" + fileName, true, System.Text.Encoding.Default))
                    {
                        string longTime = Thread.CurrentThread.CurrentCulture.DateTimeFormat.LongTimePattern.Replace("ss", "ss.ff");
                        sw.WriteLine(DateTime.Now.ToString("yyyy-MM-dd " + longTime) + " " + msg);
                    }
                }
            }
            catch
            {
            }
        }
    }
}
