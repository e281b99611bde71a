/*
 * Borderless, maximized black window that shows one text in large yellow letters. SetText replaces
 * the text, and Escape or a click on the form or the big label closes it. The font size is derived
 * from the form width when it loads.
 */
namespace SharkNet2cs
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    public class WeightForm : Form
    {
        private System.ComponentModel.IContainer components;
        private Label labelBigWeight;
        private Label label1;

        public WeightForm()
        {
            InitializeComponent();
        }

        public void SetText(string newText)
        {
            labelBigWeight.Text = newText;
        }

        private void WeightForm_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        private void WeightForm_Load(object sender, EventArgs e)
        {
            // Uses 15% of the width in points, clamped to 4 to 512; a 1920-pixel-wide form gives
            // 288.
            float size = 0.15f * this.Size.Width;
            if (size < 4)
                size = 4;
            if (size > 512)
                size = 512;
            Font BigFont = new Font("Arial Rounded MT Bold", size);
            labelBigWeight.Font = BigFont;
        }

        private void WeightForm_MouseClick(object sender, MouseEventArgs e)
        {
            Close();
        }

        private void labelBigWeight_MouseClick(object sender, MouseEventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeightForm));
            this.labelBigWeight = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // labelBigWeight
            // 
            this.labelBigWeight.AccessibleDescription = null;
            this.labelBigWeight.AccessibleName = null;
            resources.ApplyResources(this.labelBigWeight, "labelBigWeight");
            this.labelBigWeight.Name = "labelBigWeight";
            this.labelBigWeight.MouseClick += new System.Windows.Forms.MouseEventHandler(this.labelBigWeight_MouseClick);
            // 
            // label1
            // 
            this.label1.AccessibleDescription = null;
            this.label1.AccessibleName = null;
            resources.ApplyResources(this.label1, "label1");
            this.label1.Font = null;
            this.label1.ForeColor = System.Drawing.SystemColors.GrayText;
            this.label1.Name = "label1";
            // 
            // WeightForm
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.Black;
            this.BackgroundImage = null;
            this.Controls.Add(this.label1);
            this.Controls.Add(this.labelBigWeight);
            this.Font = null;
            this.ForeColor = System.Drawing.Color.Yellow;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "WeightForm";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.WeightForm_Load);
            this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.WeightForm_MouseClick);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.WeightForm_KeyUp);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
