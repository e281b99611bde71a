using System;
using System.Windows.Forms;

namespace SharkNet2cs
{
    static class Program
    {
        /// <summary>
        /// Entry point. Form1 shows the splash and checks for a second instance itself; it reads
        /// the arguments (-viewer, -id, -idstring, -quiet) from cmd_args when it loads, and sets
        /// bRestartApplication when a language change or a database restore needs a new start.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Form1 form = new Form1();
            form.cmd_args = args;
            Application.Run(form);
            if (form.bRestartApplication)
            {
                Application.Restart();
            }
        }
    }
}
