using System;
using System.Drawing;
using System.Windows.Forms;

namespace SharkNet2cs
{
    /// <summary>
    /// Borderless, maximized window showing one metal detector text in large letters; Escape or a click closes it.
    /// </summary>
    public class MetalFullScreenForm : Form
    {
        private readonly Label labelText = new Label
        {
            Dock = DockStyle.Fill,
            TextAlign = ContentAlignment.MiddleCenter,
            ForeColor = Color.Red,
            Font = new Font(FontFamily.GenericSansSerif, 72f, FontStyle.Bold)
        };

        public MetalFullScreenForm()
        {
            Text = "Metal";
            FormBorderStyle = FormBorderStyle.None;
            WindowState = FormWindowState.Maximized;
            BackColor = Color.Black;
            KeyPreview = true;
            Controls.Add(labelText);
            labelText.Click += (s, e) => Close();
            Click += (s, e) => Close();
            KeyUp += (s, e) => { if (e.KeyCode == Keys.Escape) Close(); };
        }

        public void SetText(string text)
        {
            labelText.Text = text;
        }
    }
}
