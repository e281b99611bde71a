// Stand-in for Microsoft.Reporting.WinForms.LocalReport (not served here). It keeps the report name, data sources and
// parameters, and Render gives a plain rendering of the parameters and the rows of the data sources (no layout from
// the report definition): PDF, a .docx for WORDOPENXML, tab-separated text for Excel, PNG pages for Image.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security;
using System.Text;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    public delegate Stream CreateStreamCallback(string name, string extension, Encoding encoding, string mimeType, bool willSeek);

    public class LocalReport
    {
        internal const int LinesPerPage = 60;
        private readonly List<ReportParameter> parameters = new List<ReportParameter>();

        public LocalReport() { DataSources = new ReportDataSourceCollection(); }

        /// <summary>
        /// This is used only to name the streams of the callback Render. The framework's
        /// LocalReport loads the report definition from this resource, which is never read here.
        /// </summary>
        public string ReportEmbeddedResource { get; set; }
        public string DisplayName { get; set; }
        public ReportDataSourceCollection DataSources { get; private set; }

        /// <summary>
        /// Any name is accepted, and it replaces an earlier parameter of the same name. The
        /// framework's LocalReport checks each name against the report definition and throws for a
        /// name the definition does not declare.
        /// </summary>
        public void SetParameters(IEnumerable<ReportParameter> newParameters)
        {
            foreach (ReportParameter p in newParameters)
            {
                parameters.RemoveAll(x => x.Name == p.Name);
                parameters.Add(p);
            }
        }

        internal IList<ReportParameter> Parameters { get { return parameters; } }

        public byte[] Render(string format) { return Render(format, null); }

        public byte[] Render(string format, string deviceInfo)
        {
            string mimeType, encoding, extension; string[] streams; Warning[] warnings;
            return Render(format, deviceInfo, out mimeType, out encoding, out extension, out streams, out warnings);
        }

        /// <summary>
        /// deviceInfo is ignored here. The framework reads page size, margins and output options
        /// from it.
        /// </summary>
        public byte[] Render(string format, string deviceInfo, out string mimeType, out string encoding,
            out string fileNameExtension, out string[] streams, out Warning[] warnings)
        {
            encoding = null; streams = new string[0]; warnings = new Warning[0];
            List<string> lines = TextLines();
            switch ((format ?? "").ToUpperInvariant())
            {
                case "PDF":
                    mimeType = "application/pdf"; fileNameExtension = "pdf";
                    return Pdf(lines);
                case "WORDOPENXML":
                    mimeType = "application/vnd.openxmlformats-officedocument.wordprocessingml.document"; fileNameExtension = "docx";
                    return Docx(lines);
                // This gives tab-separated UTF-8 text under an xls extension, whereas the
                // framework's EXCEL renderer writes a binary Excel workbook.
                case "EXCEL":
                    mimeType = "text/tab-separated-values"; fileNameExtension = "xls";
                    return Encoding.UTF8.GetBytes(string.Join("\r\n", lines) + "\r\n");
                // This gives only the first page, as PNG. The framework's IMAGE renderer gives
                // TIFF by default, with every page in one file.
                case "IMAGE":
                    mimeType = "image/png"; fileNameExtension = "png";
                    return PagePng(lines, 0);
                default:
                    throw new NotSupportedException("Rendering format not supported: " + format);
            }
        }

        /// <summary>Writes one PNG page per stream the callback gives (libgdiplus cannot write EMF).</summary>
        public void Render(string format, string deviceInfo, CreateStreamCallback createStream, out Warning[] warnings)
        {
            warnings = new Warning[0];
            // format and deviceInfo are ignored here, so every call writes PNG pages. The
            // framework renders the requested format and device settings into each stream.
            List<string> lines = TextLines();
            int pages = Math.Max(1, (lines.Count + LinesPerPage - 1) / LinesPerPage);
            for (int page = 0; page < pages; page++)
            {
                Stream stream = createStream((ReportEmbeddedResource ?? "report") + "_" + page, "png", null, "image/png", true);
                byte[] png = PagePng(lines, page);
                stream.Write(png, 0, png.Length);
            }
        }

        /// <summary>The data source's rows as a table: DataTable, DataView, DataSet, BindingSource or a list of objects.</summary>
        internal static DataTable ToTable(object value)
        {
            if (value == null) return new DataTable();
            if (value is DataTable) return (DataTable)value;
            if (value is DataView) return ((DataView)value).ToTable();
            if (value is DataSet) return ((DataSet)value).Tables.Count > 0 ? ((DataSet)value).Tables[0] : new DataTable();
            if (value is BindingSource) return ToTable(((BindingSource)value).List);
            if (value is IListSource && !(value is IList)) return ToTable(((IListSource)value).GetList());
            DataTable table = new DataTable();
            IEnumerable items = value as IEnumerable;
            if (items == null) return table;
            PropertyDescriptorCollection props = null;
            foreach (object item in items)
            {
                if (item is DataRowView)
                {
                    DataRowView rv = (DataRowView)item;
                    if (table.Columns.Count == 0)
                        foreach (DataColumn c in rv.Row.Table.Columns) table.Columns.Add(c.ColumnName, typeof(object));
                    table.Rows.Add(rv.Row.ItemArray);
                    continue;
                }
                if (props == null)
                {
                    props = TypeDescriptor.GetProperties(item);
                    foreach (PropertyDescriptor p in props) table.Columns.Add(p.Name, typeof(object));
                }
                table.Rows.Add(props.Cast<PropertyDescriptor>().Select(p => p.GetValue(item)).ToArray());
            }
            return table;
        }

        internal List<string> TextLines()
        {
            List<string> lines = new List<string>();
            foreach (ReportParameter p in parameters)
                if (p.Values.Count > 0 && !string.IsNullOrEmpty(p.Values[0])) lines.Add(p.Name + ": " + p.Values[0]);
            foreach (ReportDataSource ds in DataSources)
            {
                DataTable table = ToTable(ds.Value);
                lines.Add("");
                lines.Add(string.Join("\t", table.Columns.Cast<DataColumn>().Select(c => c.ColumnName)));
                foreach (DataRow row in table.Rows)
                    lines.Add(string.Join("\t", row.ItemArray.Select(v => Convert.ToString(v))));
            }
            return lines;
        }

        private static byte[] Pdf(List<string> lines)
        {
            int pages = Math.Max(1, (lines.Count + LinesPerPage - 1) / LinesPerPage);
            // Objects: 1 catalog, 2 pages, 3 font, then a page and its content per page.
            List<string> objects = new List<string>();
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            objects.Add("<< /Type /Pages /Kids [" + string.Join(" ", Enumerable.Range(0, pages).Select(i => (4 + 2 * i) + " 0 R")) + "] /Count " + pages + " >>");
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>");
            for (int page = 0; page < pages; page++)
            {
                StringBuilder content = new StringBuilder("BT /F1 9 Tf 12 TL 40 800 Td\n");
                foreach (string line in lines.Skip(page * LinesPerPage).Take(LinesPerPage))
                {
                    string text = line.Replace("\t", "   ");
                    if (text.Length > 120) text = text.Substring(0, 120);
                    content.Append("(").Append(text.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") Tj T*\n");
                }
                content.Append("ET");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (5 + 2 * page) + " 0 R >>");
                string body = content.ToString();
                objects.Add("<< /Length " + Latin1(body).Length + " >>\nstream\n" + body + "\nendstream");
            }
            MemoryStream ms = new MemoryStream();
            Action<string> write = s => { byte[] b = Latin1(s); ms.Write(b, 0, b.Length); };
            write("%PDF-1.4\n");
            List<long> offsets = new List<long>();
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(ms.Position);
                write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            long xref = ms.Position;
            write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long o in offsets) write(o.ToString("D10") + " 00000 n \n");
            write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            return ms.ToArray();
        }

        private static byte[] Latin1(string s)
        {
            return Encoding.GetEncoding("iso-8859-1").GetBytes(s);
        }

        private static byte[] Docx(List<string> lines)
        {
            MemoryStream ms = new MemoryStream();
            using (ZipArchive zip = new ZipArchive(ms, ZipArchiveMode.Create, true))
            {
                Action<string, string> add = (name, text) =>
                {
                    using (StreamWriter w = new StreamWriter(zip.CreateEntry(name).Open(), new UTF8Encoding(false))) w.Write(text);
                };
                add("[Content_Types].xml", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>" +
                    "<Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\">" +
                    "<Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/>" +
                    "<Default Extension=\"xml\" ContentType=\"application/xml\"/>" +
                    "<Override PartName=\"/word/document.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml\"/></Types>");
                add("_rels/.rels", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>" +
                    "<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\">" +
                    "<Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument\" Target=\"word/document.xml\"/></Relationships>");
                StringBuilder body = new StringBuilder();
                foreach (string line in lines)
                    body.Append("<w:p><w:r><w:t xml:space=\"preserve\">").Append(SecurityElement.Escape(line.Replace("\t", "    "))).Append("</w:t></w:r></w:p>");
                add("word/document.xml", "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>" +
                    "<w:document xmlns:w=\"http://schemas.openxmlformats.org/wordprocessingml/2006/main\"><w:body>" + body + "</w:body></w:document>");
            }
            return ms.ToArray();
        }

        private static byte[] PagePng(List<string> lines, int page)
        {
            using (Bitmap bmp = new Bitmap(827, 1169))
            using (Graphics g = Graphics.FromImage(bmp))
            using (Font font = new Font(FontFamily.GenericSansSerif, 9f))
            {
                g.Clear(Color.White);
                float y = 40;
                foreach (string line in lines.Skip(page * LinesPerPage).Take(LinesPerPage))
                {
                    g.DrawString(line.Replace("\t", "   "), font, Brushes.Black, 40, y);
                    y += 18;
                }
                MemoryStream ms = new MemoryStream();
                bmp.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
    }
}
