using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace SharkNet2cs
{
    /// <summary>
    /// Shows one X-ray image. Form1 keeps one instance and shows it again for each image, so closing it only hides it.
    /// </summary>
    public class XrayImageForm : Form
    {
        private readonly PictureBox pictureBox = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom, BackColor = Color.Black };

        public XrayImageForm()
        {
            Text = "X-ray image";
            ClientSize = new Size(640, 480);
            StartPosition = FormStartPosition.CenterScreen;
            Controls.Add(pictureBox);
        }

        public void SetTitle(string title)
        {
            Text = title;
        }

        /// <summary>Loads the image file; false when it is missing or not an image.</summary>
        public bool SetImage(string fileName)
        {
            try
            {
                if (!File.Exists(fileName))
                    return false;
                // Loaded from a copy in memory so that the file is not kept open.
                Image image = Image.FromStream(new MemoryStream(File.ReadAllBytes(fileName)));
                Image old = pictureBox.Image;
                pictureBox.Image = image;
                if (old != null)
                    old.Dispose();
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            if (e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                Hide();
            }
        }
    }
}
