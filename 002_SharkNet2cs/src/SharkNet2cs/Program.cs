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
            if (Run(new Form1(), args))
            {
                Application.Restart();
            }
        }

        /// <summary>Runs the main window with the arguments until it closes; true when it asks for a new start.</summary>
        internal static bool Run(Form1 form, string[] args)
        {
            form.cmd_args = args;
            Application.Run(form);
            return form.bRestartApplication;
        }
    }
}
