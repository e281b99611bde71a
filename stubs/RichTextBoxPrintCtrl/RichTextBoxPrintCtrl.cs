// Stand-in for the RichTextBoxPrintCtrl library (not served here): a RichTextBox whose Print draws its plain text
// with Graphics into the page's margins, without the rich formatting.
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace RichTextBoxPrintCtrl
{
    public class RichTextBoxPrintCtrl : RichTextBox
    {
        /// <summary>
        /// Draws the characters from charFrom up to charTo that fit on the page and returns the index of the next
        /// character to print, or charTo when all are printed (e.HasMorePages is left to the caller).
        /// </summary>
        public int Print(int charFrom, int charTo, PrintPageEventArgs e)
        {
            string text = Text;
            if (charTo > text.Length) charTo = text.Length;
            if (charFrom >= charTo) return charTo;
            RectangleF area = e.MarginBounds;
            StringFormat format = new StringFormat(StringFormatFlags.LineLimit);
            int chars, lines;
            e.Graphics.MeasureString(text.Substring(charFrom, charTo - charFrom), Font, area.Size, format, out chars, out lines);
            if (chars <= 0) chars = 1;
            e.Graphics.DrawString(text.Substring(charFrom, chars), Font, Brushes.Black, area, format);
            return charFrom + chars;
        }
    }
}
