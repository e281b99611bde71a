using System;
using System.Drawing;
using System.Windows.Forms;

namespace SharkNet2cs
{
    /// <summary>
    /// Start-up window with the program name and version. Form1 shows it while loading and hides it; shown
    /// modally (Help menu) it closes itself after three seconds or on a click.
    /// </summary>
    public class Splash : Form
    {
        private readonly Timer closeTimer = new Timer { Interval = 3000 };
        private bool painted;

        public Splash()
        {
            FormBorderStyle = FormBorderStyle.None;
            Text = "SHARKNET 2 LIGHT";
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            BackColor = Color.White;
            Size = new Size(420, 180);
            Label title = new Label
            {
                Text = "SHARKNET 2 LIGHT",
                Font = new Font(FontFamily.GenericSansSerif, 20f, FontStyle.Bold),
                TextAlign = ContentAlignment.MiddleCenter,
                Dock = DockStyle.Fill
            };
            Label version = new Label
            {
                Text = "Version " + Application.ProductVersion,
                TextAlign = ContentAlignment.MiddleCenter,
                Dock = DockStyle.Bottom,
                Height = 40
            };
            Controls.Add(title);
            Controls.Add(version);
            title.Paint += (s, e) => painted = true;
            title.Click += (s, e) => Dismiss();
            version.Click += (s, e) => Dismiss();
            Click += (s, e) => Dismiss();
            closeTimer.Tick += (s, e) => Dismiss();
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            if (Modal)
                closeTimer.Start();
        }

        protected override void SetVisibleCore(bool value)
        {
            base.SetVisibleCore(value);
            // Form1 shows it before its message loop runs and hides it when loaded: its window's events are
            // handled here until it is drawn (at most a second), or it is never drawn.
            DateTime end = DateTime.Now.AddSeconds(1);
            while (Visible && !Modal && !painted && DateTime.Now < end)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
        }

        private void Dismiss()
        {
            closeTimer.Stop();
            if (Modal)
                Close();
            else
                Hide();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                closeTimer.Dispose();
            base.Dispose(disposing);
        }
    }
}
