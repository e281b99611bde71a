/*
 * Runs the WinForms main form against simulated units and checks what the user sees and what lands
 * on disk: parameter sheet views, XML save and load, automatic PDF and Word sheet files, the teach
 * area graph and diagnostics CSV and ZIP output. Each test starts a fresh Form1 in its own
 * temporary directory, drives it through UI controls, and reaches private fields and handlers by
 * reflection. Modal dialogs are answered by a timer that must be armed before the click that opens
 * them. The simulator is driven by text commands, and the tests wait on results with
 * UnitLayerTests.Pump.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;
using Xunit;

namespace SharkNet2cs.Tests
{
    /// <summary>
    /// Parameter sheets (view, XML save/load, auto-save), the teach area graph and the diagnostics data, through
    /// Form1 started on a devices.csv whose units 1 and 2 are UnitSimFixture's Shark-2 units on COM1 and COM2.
    /// </summary>
    public class SheetAndDiagnosticsTests : IClassFixture<UnitSimFixture>, IDisposable
    {
        private readonly UnitSimFixture _sim;
        private readonly string _dir;
        private Form1 _form;

        public SheetAndDiagnosticsTests(UnitSimFixture sim)
        {
            _sim = sim;
            // The trailing separator lets tests build paths by plain concatenation, as in _dir +
            // "unit2.xml" or _dir + "parameter sheets".
            _dir = Path.Combine(Path.GetTempPath(), "sheets-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(_dir);
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", _dir);
            // Both flags are reset per test because the configuration test turns
            // AnalysisDataSendAllUnits on and settings outlive a single test.
            Properties.Settings.Default.AnalysisDataSendAllUnits = false;
            Properties.Settings.Default.CombiSystem = false;
        }

        public void Dispose()
        {
            ServiceJobsTests.Close(_form);
            Properties.Settings.Default.AnalysisDataSendAllUnits = false;
            // Saving persists the reset value, so a setting switched on by the configuration
            // dialog does not carry into later runs.
            Properties.Settings.Default.Save();
            // Any failure to delete the directory is swallowed so cleanup never fails a test.
            try { Directory.Delete(_dir, true); } catch { }
        }

        /// <summary>Starts Form1 as Main does, on units 1 and 2 (unit 1 with analysis data on), and waits for both.</summary>
        private void StartForm()
        {
            _form = ServiceJobsTests.StartForm(_dir, true);
        }


        private T Field<T>(string name)
        {
            // GetField returns null for a wrong name, so a renamed field surfaces here as a
            // NullReferenceException rather than a clear message.
            return (T)typeof(Form1).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(_form);
        }

        private object Call(string name, params object[] args)
        {
            // An exception thrown inside the invoked method reaches the test wrapped in a
            // TargetInvocationException.
            return typeof(Form1).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(_form, args);
        }

        /// <summary>Clicks the unit's node in the tree and opens the parameters tab, as the user does.</summary>
        private void ShowUnit(int unitNr)
        {
            TreeView tree = Field<TreeView>("treeView1");
            // Unit nodes are the children of the first root node and carry the unit number in Tag;
            // First throws if the unit is not in the tree.
            tree.SelectedNode = tree.Nodes[0].Nodes.Cast<TreeNode>().First(n => Convert.ToInt32(n.Tag) == unitNr);
            Field<TabControl>("tabControl1").SelectedTab = Field<TabPage>("tabPage4");
            // DoEvents lets the selection and tab-change handlers run before the caller inspects
            // the viewer.
            Application.DoEvents();
        }

        /// <summary>Answers the next modal dialog (file dialog, message box) from inside its own loop: fill, then the button.</summary>
        private static void AnswerNextDialog(string button, Action<Form> fill = null)
        {
            // A WinForms timer still ticks while a modal dialog runs its own message loop, which
            // is what lets it answer a dialog opened by a blocking PerformClick.
            System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = 200 };
            t.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                {
                    // The ampersand is stripped so a mnemonic caption such as "&Save" matches
                    // "Save".
                    Button b = Controls(f).OfType<Button>().FirstOrDefault(x => x.Visible && x.Text.Replace("&", "") == button);
                    // The timer keeps ticking until some visible form other than Form1 shows the
                    // button, so it waits out a dialog that opens late.
                    if (f is Form1 || !f.Visible || b == null) continue;
                    // Stopping before the click keeps this answer from also being applied to a
                    // later dialog.
                    t.Stop();
                    if (fill != null) fill(f);
                    b.PerformClick();
                    return;
                }
            };
            t.Start();
        }

        private static IEnumerable<Control> Controls(Control c)
        {
            // Walks the control tree depth first, yielding each parent before its descendants.
            foreach (Control child in c.Controls)
            {
                yield return child;
                foreach (Control d in Controls(child)) yield return d;
            }
        }

        private static void TypeFileName(Form dialog, string path)
        {
            // The editable drop-down combo box is taken as the file-name field; First throws if
            // the dialog has none.
            Controls(dialog).OfType<ComboBox>().First(c => c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
        }

        /// <summary>The report's parameters and rows as the viewer renders them (one "name: value" line a parameter).</summary>
        private static string Rendered(ReportViewer viewer)
        {
            // The leading newline lets the first rendered line match the same "\nName: value\r"
            // pattern as every other line.
            return "\n" + Encoding.UTF8.GetString(viewer.LocalReport.Render("EXCEL"));
        }

        private static DataTable Shown(ReportViewer viewer)
        {
            // The cast assumes the first data source holds a DataTable and throws
            // InvalidCastException otherwise.
            return (DataTable)viewer.LocalReport.DataSources[0].Value;
        }

        [Fact]
        public void SelectedUnitShowsItsSheetAndANewSheetRefreshesIt()
        {
            StartForm();
            _sim.Command("1 sheet");
            _sim.Command("2 oldsheet");
            // Coordinator indices are zero-based: unit 1's new-format sheet sits at 0 and unit 2's
            // old-format sheet at 1.
            Assert.True(UnitLayerTests.Pump(() => _form._coordinator.GetParameterSheetData(0).Count > 0 && _form._coordinator.GetOldParameterSheetData(1).Count > 0));
            ReportViewer viewer = Field<ReportViewer>("paraReportViewer");

            ShowUnit(1);
            // A unit with a new-format sheet is shown through the ParamSheetDataSet1 source and
            // the ParSheetReport layout.
            Assert.True(UnitLayerTests.Pump(() => viewer.LocalReport.DataSources.Count == 1 && viewer.LocalReport.DataSources[0].Name == "ParamSheetDataSet1"));
            Assert.Equal("SharkNet2cs.ParSheetReport-en.rdlc", viewer.LocalReport.ReportEmbeddedResource);
            Assert.Contains(Shown(viewer).Rows.Cast<DataRow>(), r => (string)r["ParaName"] == "LANGUAGE" && (string)r["ParaValue"] == "ENGLISH");
            Assert.Contains("\nUnitName: Line A\r", Rendered(viewer));
            Assert.Contains("\nVersionSW: 1.52c\r", Rendered(viewer));
            Assert.Contains("\ntxtParameterSheet: ", Rendered(viewer));

            // Renaming and resending checks that the open view follows new data without the unit
            // being reselected.
            _sim.Command("1 name CHEESE");
            _sim.Command("1 sheet");
            Assert.True(UnitLayerTests.Pump(() => Shown(viewer).Rows.Cast<DataRow>().Any(r => (string)r["ParaValue"] == "CHEESE")), "a new sheet did not refresh the view");

            ShowUnit(2);
            // Unit 2 only has an old-format sheet, so the viewer switches to the other data source
            // and ParameterReport layout.
            Assert.True(UnitLayerTests.Pump(() => viewer.LocalReport.DataSources[0].Name == "SharkNetIIDataSet_Parameter"));
            Assert.Equal("SharkNet2cs.ParameterReport-en.rdlc", viewer.LocalReport.ReportEmbeddedResource);
            Assert.Contains(Shown(viewer).Rows.Cast<DataRow>(), r => (string)r["NameString"] == "MAGNETISATION" && (int)r["ParaValue"] == 300);
            Assert.Contains("\nUnitName: Line B\r", Rendered(viewer));
        }

        [Fact]
        public void ParameterDataSavedAsXmlAndLoadedBack()
        {
            StartForm();
            _sim.Command("2 oldsheet");
            Assert.True(UnitLayerTests.Pump(() => _form._coordinator.GetOldParameterSheetData(1).Count > 0));
            ShowUnit(2);
            ReportViewer viewer = Field<ReportViewer>("paraReportViewer");
            // The old-format sheet from the simulator yields 66 parameter rows, the count checked
            // after the round trip.
            Assert.True(UnitLayerTests.Pump(() => Shown(viewer).Rows.Count == 66));

            string file = _dir + "unit2.xml";
            AnswerNextDialog("Save", d => TypeFileName(d, file));
            Field<Button>("buttonParaSave").PerformClick();
            Assert.True(File.Exists(file));
            DataSet saved = new DataSet();
            // Reading the file back with DataSet.ReadXml checks that it holds a table named
            // "Parameter" with all 66 rows.
            saved.ReadXml(file);
            Assert.Equal(66, saved.Tables["Parameter"].Rows.Count);

            // Unit 1 shows its own (new) sheet; loading the file shows unit 2's saved rows instead.
            _sim.Command("1 sheet");
            Assert.True(UnitLayerTests.Pump(() => _form._coordinator.GetParameterSheetData(0).Count > 0));
            ShowUnit(1);
            Assert.True(UnitLayerTests.Pump(() => viewer.LocalReport.DataSources[0].Name == "ParamSheetDataSet1"));
            AnswerNextDialog("Open", d => TypeFileName(d, file));
            Field<Button>("buttonParaLoad").PerformClick();
            // No wait is needed here because the load finishes inside PerformClick once the dialog
            // closes.
            Assert.Equal("SharkNetIIDataSet_Parameter", viewer.LocalReport.DataSources[0].Name);
            Assert.Equal(66, Shown(viewer).Rows.Count);
            Assert.Contains(Shown(viewer).Rows.Cast<DataRow>(), r => (string)r["NameString"] == "TEACH AREA 63");
            // The unit header stays that of the selected unit 1 even though the rows come from
            // unit 2's file.
            Assert.Contains("\nUnitName: Line A\r", Rendered(viewer));
        }

        [Fact]
        public void FinishedSheetIsSavedAsPdfAndWordAndTheUnitIsTold()
        {
            StartForm();
            _sim.Command("2 oldsheet");
            Assert.True(UnitLayerTests.Pump(() => _form._coordinator.GetOldParameterSheetData(1).Count > 0));
            ShowUnit(2);
            Assert.True(UnitLayerTests.Pump(() => !_form._coordinator.GetOldParameterSheetData(1).NewData));   // timer1 has taken it
            // The count taken before the command means only a new acknowledgement, not an earlier
            // one, satisfies the wait.
            int saved = Regex.Matches(_sim.Output, "unit 1: SHEET SAVED").Count;
            _sim.Command("1 sheet");
            string folder = _dir + "parameter sheets";
            // A finished sheet produces exactly two files, a Word and a PDF version with the same
            // base name.
            Assert.True(UnitLayerTests.Pump(() => Directory.Exists(folder) && Directory.GetFiles(folder).Length == 2 && Regex.Matches(_sim.Output, "unit 1: SHEET SAVED").Count > saved));
            // The view still shows the selected unit 2's sheet.
            ReportViewer viewer = Field<ReportViewer>("paraReportViewer");
            Assert.Equal("SharkNet2cs.ParameterReport-en.rdlc", viewer.LocalReport.ReportEmbeddedResource);
            Assert.Contains("\nUnitName: Line B\r", Rendered(viewer));
            // Sorting puts ".docx" before ".pdf", so names[0] is the Word file and names[1] the
            // PDF.
            string[] names = Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(n => n).ToArray();
            Assert.Matches(@"^1001_4711_\d{8}_\d{4}_EN\.docx$", names[0]);
            Assert.Equal(Path.ChangeExtension(names[0], ".pdf"), names[1]);

            // Decoding as ISO-8859-1 maps each byte to one character, so plain text inside the PDF
            // can be searched.
            string pdf = Encoding.GetEncoding("iso-8859-1").GetString(File.ReadAllBytes(Path.Combine(folder, names[1])));
            Assert.StartsWith("%PDF", pdf);
            Assert.Contains("PRODUCT NAME", pdf);
            Assert.Contains("IDString: 1001", pdf);
            // A .docx file is a ZIP archive, and its body text lives in word/document.xml.
            using (Ionic.Zip.ZipFile docx = Ionic.Zip.ZipFile.Read(Path.Combine(folder, names[0])))
            using (StreamReader r = new StreamReader(docx["word/document.xml"].OpenReader()))
                Assert.Contains("SENSITIVITY", r.ReadToEnd());
        }

        /// <summary>The file name: device and project number, the stop time to the minute, the sheet's language code.</summary>
        [Fact]
        public void SavedSheetFileNameCarriesTheSheetsLanguage()
        {
            const string language = "DEUTSCH", code = "DE";
            StartForm();
            // Index 1 is unit 2's sheet; filling it directly skips the simulator and controls
            // which language the sheet declares.
            ParameterSheetData sheet = _form._coordinator.GetParameterSheetData(1);
            sheet.ClearBuf();
            sheet.AddBuf(DateTime.Now, 1, "SYSTEM", "MAIN/SYSTEM", 0x6f, "LANGUAGE", language, 2, 0);
            // AddBuf only stages rows; TransferBuf makes them the sheet's current data for
            // SaveParameterSheet to use.
            sheet.TransferBuf();
            DateTime stop = new DateTime(2024, 3, 5, 7, 8, 59);
            // The stop time's seconds are dropped in the name, so 07:08:59 becomes 0708.
            Call("SaveParameterSheet", "77", "88", -1, 2, stop.AddMinutes(-1), stop);
            string folder = _dir + "parameter sheets";
            Assert.Equal(new[] { "77_88_20240305_0708_" + code + ".docx", "77_88_20240305_0708_" + code + ".pdf" },
                Directory.GetFiles(folder).Select(Path.GetFileName).OrderBy(n => n).ToArray());
            // The PDF records the culture derived from the sheet's LANGUAGE value, de-DE for
            // DEUTSCH.
            Assert.Contains("CultureInfo: de-DE",
                Encoding.GetEncoding("iso-8859-1").GetString(File.ReadAllBytes(Path.Combine(folder, "77_88_20240305_0708_" + code + ".pdf"))));
        }

        [Fact]
        public void TeachAreaGraphIsDrawnFromTheOldSheet()
        {
            StartForm();
            _sim.Command("2 oldsheet");
            Assert.True(UnitLayerTests.Pump(() => _form._coordinator.GetOldParameterSheetData(1).Count > 0));
            ShowUnit(2);
            ZedGraph.GraphPane pane = Field<ZedGraph.ZedGraphControl>("zedGraphControlTA").GraphPane;
            Assert.True(UnitLayerTests.Pump(() => pane.CurveList.Count == 1));
            Assert.Equal("Teach Area", pane.Title.Text);
            ZedGraph.IPointList points = pane.CurveList[0].Points;
            // The curve's 129 points are the 128 teach area slots plus one repeated point that
            // closes the outline.
            Assert.Equal(128 + 1, points.Count);     // the 128 slots and the point that closes the loop
            // The unit's teach area: radius 200 + 100 sin(i pi / 32) in the low half, half of it in the high half.
            double[] radii = Enumerable.Range(0, points.Count).Select(i => Math.Sqrt(points[i].X * points[i].X + points[i].Y * points[i].Y)).ToArray();
            // Each point's distance from the origin is its radius; with zero decimal places of
            // precision, the rounded maximum must be 300 and the minimum 50.
            Assert.Equal(300, radii.Max(), 0);
            Assert.Equal(50, radii.Min(), 0);
        }

        [Fact]
        public void DiagnosticsDataRecordedForAnalysisUnitsAndZipped()
        {
            StartForm();
            string folder = _dir + "DiagnosticsData";
            // Only unit 1 has analysis data switched on at start, so only its CSV file should
            // appear.
            Assert.True(UnitLayerTests.Pump(() => Directory.Exists(folder) && Directory.GetFiles(folder, "Unit001_*.csv").Length == 1));
            Assert.Empty(Directory.GetFiles(folder, "Unit002_*.csv"));
            string[] lines = File.ReadAllLines(Directory.GetFiles(folder, "Unit001_*.csv")[0]);
            Assert.Equal(Shark2Interface.Shark2.ANALYSIS_CSV_HEADER, lines[0]);

            // The ZIP handler asks a yes/no question before archiving; the timer answers it.
            AnswerNextDialog("Yes");
            Call("createZIPToolStripMenuItem_Click", null, EventArgs.Empty);
            // Single throws unless exactly one DIAG_DATA archive was created.
            string zip = Directory.GetFiles(folder, "DIAG_DATA_*.zip").Single();
            using (Ionic.Zip.ZipFile archive = Ionic.Zip.ZipFile.Read(zip))
                Assert.Contains(archive.Entries, e => Path.GetFileName(e.FileName).StartsWith("Unit001_") && e.FileName.EndsWith(".csv"));

            // "Analysis data from all units" in the configuration turns it on for unit 2 as well.
            AnswerNextDialog("OK", d => Controls(d).OfType<CheckBox>().Single(c => c.Name == "AnalysisDataSendAllUnits").Checked = true);
            Call("configurationToolStripMenuItem_Click", null, EventArgs.Empty);
            // The dialog writes the change through to devices.csv, where unit 2's line now has the
            // analysis field set.
            Assert.Contains("2;2;91625968898;Line B;second;2;230400;1;SHARKNET2;1;", File.ReadAllLines(_dir + "devices.csv"));
            Assert.True(UnitLayerTests.Pump(() => Directory.GetFiles(folder, "Unit002_*.csv").Length == 1));
        }
    }
}
