Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.DataVisualization.Charting
Imports Mono.Data.Sqlite
Imports Shark2Diagnostics

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Form1 shown as the program shows it (Form1_Load runs), on a data and SQL folder of the test's own, with the
''' settings reset; the shown forms are closed and the folder removed at the end.
''' </summary>
Public MustInherit Class Form1TestBase
    Implements IDisposable

    ''' <summary>
    ''' Per-test folder that both environment variables point at; the tests write devices.csv and
    ''' recordings into it, and Dispose deletes it with everything inside.
    ''' </summary>
    Protected ReadOnly dir As String
    Private ReadOnly forms As New List(Of Form1)
    ''' <summary>
    ''' One shared Default settings instance serves the whole process, so a Save in one test would
    ''' reach the next; that is why the constructor resets it and why the assembly turns off
    ''' parallel test runs.
    ''' </summary>
    Friend Shared ReadOnly AppSettings As Shark2Diagnostics.My.MySettings = Shark2Diagnostics.My.MySettings.Default

    Protected Sub New(prefix As String)
        ' The "N" format gives 32 hex digits with no hyphens, so each test instance gets a new
        ' folder named s2diag- plus those digits under the temp path.
        dir = Path.Combine(Path.GetTempPath(), prefix & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' Environment variables are process-wide and must be set before any form is created;
        ' SqlConnection.Open reads SHARKNET2_SQL_DIRECTORY each time, and this folder holds no
        ' .sqlite file, so every Open throws SqlException.
        Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", dir)
        Environment.SetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY", dir)
        ' Reset runs before any form loads, so each test starts from the default selections rather
        ' than from what an earlier test saved.
        AppSettings.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms are closed before the folder is deleted, so nothing they hold is still in use.
        For Each f In forms
            f.Close()
            f.Dispose()
        Next
        ' Pooled SQLite connections can keep a file open after Close; clearing the pools first
        ' lets the recursive delete below succeed.
        SqliteConnection.ClearAllPools()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>
    ''' Show raises Load, and DoEvents then processes the queued window messages so the controls can
    ''' be read; each form is kept so Dispose can close it.
    ''' </summary>
    Protected Function StartForm() As Form1
        Dim f As New Form1()
        forms.Add(f)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Calls a non-public instance method of Form1 by name; an unknown name makes GetMethod return
    ''' Nothing, and an exception thrown inside the method arrives wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Protected Shared Function Invoke(f As Form1, name As String, ParamArray args() As Object) As Object
        Return GetType(Form1).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, args)
    End Function
End Class

''' <summary>
''' The file jobs of Form1, driven as the program drives them: the form is shown (Form1_Load runs),
''' controls are clicked, and what the user sees is read back. No database: the SQL directory
''' points at an empty folder, so the program goes on offline.
''' </summary>
Public Class Form1Tests
    Inherits Form1TestBase

    Public Sub New()
        MyBase.New("s2diag-")
    End Sub

    ''' <summary>
    ''' Same reflection as Invoke, for non-public instance fields such as currentADFileName.
    ''' </summary>
    Private Shared Sub SetField(f As Form1, name As String, value As Object)
        GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, value)
    End Sub

    Private Shared Function GetField(f As Form1, name As String) As Object
        Return GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared Function ShownChart(f As Form1) As Chart
        ' Gives Nothing when no chart is shown; SingleOrDefault throws if the panel holds two
        ' charts, so callers also confirm that a rebuilt chart replaced the old one.
        Return f.PanelGraphs.Controls.OfType(Of Chart)().SingleOrDefault()
    End Function

    ''' <summary>
    ''' Writes the header and then a number of rows equal to lines, each with 20 fields; row i has
    ''' RawX = i*3, RawY = -i, DigIn = i And 255 and Position = i, so row 99 has RawX 297. The
    ''' default writeTime is DateTime.MinValue, which leaves the file's own write time in place.
    ''' </summary>
    Private Function WriteRecording(name As String, lines As Integer, Optional writeTime As DateTime = Nothing) As String
        Dim file As String = Path.Combine(dir, name)
        Using w As New StreamWriter(file)
            w.WriteLine("DateTime;UnitNr;DataPos;RawX;RawY;LPX;LPY;BPX;BPY;DetectM;MicroX;MicroY;FineX;FineY;CoarseX;CoarseY;DigIn;DigOut;Speed;Position")
            For i As Integer = 0 To lines - 1
                w.WriteLine(String.Join(";", New String() {DateTime.Now.ToString(), "1", i.ToString(), (i * 3).ToString(), (-i).ToString(),
                    "1", "2", "3", "4", "0", "0", "0", "0", "0", "0", "0", (i And 255).ToString(), "5", "800", i.ToString()}))
            Next
        End Using
        If writeTime <> Nothing Then IO.File.SetLastWriteTimeUtc(file, writeTime)
        Return file
    End Function

    <Fact>
    Public Sub Start_ShowsDetailAndConfigTabs_AndLogsSoftwareStarted()
        Dim f = StartForm()
        ' The tab captions keep their leading and trailing spaces.
        Assert.Equal({" DETAIL ", " CONFIG "}, f.TabControlMain.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text).ToArray())
        ' The tick is run by hand with the form as sender, and the start message is expected in
        ' the log only after it.
        Invoke(f, "Timer1_Tick", f, EventArgs.Empty)
        Assert.Contains("Software started", f.TextBoxLog.Text)
    End Sub

    <Fact>
    Public Sub PickUnit_ListsDevicesCsv_AndChoiceComesBackAfterRestart()
        File.WriteAllLines(Path.Combine(dir, "devices.csv"), {
            "Sep=;",
            "UnitNr;UnitType;UID;UnitName;Description;ComPort;BaudRate;UnitActive;DatabaseName;AnalysisDataSend;ImageDirectory",
            "3;2;1001;Line A;Bakery;1;115200;1;SHARKNET2;1;",
            "7;2;1002;Line B;Meat;2;115200;1;SHARKNET2;0;"})
        Dim f = StartForm()
        ' Each item is built as UNIT #UnitNr - UnitName, Description, in file order; the Sep=;
        ' line and the title line give no item.
        Assert.Equal({"UNIT #3 - Line A, Bakery", "UNIT #7 - Line B, Meat"}, f.ComboBoxUnits.Items.Cast(Of String)().ToArray())
        f.ComboBoxUnits.SelectedIndex = 1
        ' Save followed by Reload plays a restart, so the second form must read the chosen index 1
        ' back from the settings.
        AppSettings.Save()
        AppSettings.Reload()
        Assert.Equal(1, StartForm().ComboBoxUnits.SelectedIndex)
    End Sub

    <Fact>
    Public Sub LoadCsv_DrawsOneChartAreaPerSelectedSignal_DigitalAsBitBands()
        ' Two bits are set, so two chart areas are expected below.
        AppSettings.DisplaySelection = &H1 Or &H8000 ' Raw X and Digital In
        Dim f = StartForm()
        SetField(f, "currentADFileName", WriteRecording("rec.csv", 100))
        Invoke(f, "GenerateCharts")
        Dim chart = ShownChart(f)
        Assert.Equal(2, chart.ChartAreas.Count)
        Assert.Equal(100, chart.Series(0).Points.Count)
        ' The last point is row 99, whose RawX is 99 * 3 = 297.
        Assert.Equal(297.0, chart.Series(0).Points(99).YValues(0))
        Assert.Equal(SeriesChartType.RangeColumn, chart.Series(1).ChartType)
        ' Eight labels, matching the eight bits that DigIn values up to 255 can hold.
        Assert.Equal(8, chart.ChartAreas(1).AxisY.CustomLabels.Count)
    End Sub

    <Fact>
    Public Sub ChooseSignals_CheckBoxAddsAndRemovesChart_AndSelectionSurvivesRestart()
        Dim f = StartForm()
        SetField(f, "currentADFileName", WriteRecording("rec.csv", 10))
        Invoke(f, "GenerateCharts")
        Dim first = ShownChart(f)
        ' The reset selection gives six areas; the final value checked below shows it is &H3F, the
        ' bits &H1 to &H20.
        Assert.Equal(6, first.ChartAreas.Count)
        ' Checking a box rebuilds the chart at once, with no further call to GenerateCharts.
        f.CheckBoxSpeed.Checked = True
        Assert.Equal(7, ShownChart(f).ChartAreas.Count)
        ' the rebuilt chart replaces the old one, which is disposed
        Assert.True(first.IsDisposed)
        f.CheckBoxRawX.Checked = False
        Assert.Equal(6, ShownChart(f).ChartAreas.Count)
        AppSettings.Save()
        AppSettings.Reload()
        Dim g = StartForm()
        ' the designer's checked Raw X must not come back by itself
        Assert.False(g.CheckBoxRawX.Checked)
        Assert.True(g.CheckBoxSpeed.Checked)
        ' &H3F with Speed &H40 added and Raw X &H1 cleared is &H7E, and it comes back unchanged
        ' after Save and Reload.
        Assert.Equal(&H3E Or &H40, AppSettings.DisplaySelection)
    End Sub

    <Fact>
    Public Sub StepThroughRecordings_NextAndPrevFollowWriteTime_AndWrapAround()
        ' By write time the order is b, a, c, unlike the alphabetical order, so sorting by name
        ' would give different answers.
        Dim t0 As New DateTime(2026, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Dim first = WriteRecording("b.csv", 5, t0)
        Dim second = WriteRecording("a.csv", 5, t0.AddMinutes(1))
        Dim third = WriteRecording("c.csv", 5, t0.AddMinutes(2))
        Dim f = StartForm()
        SetField(f, "currentADFileName", first)
        f.ButtonNext.PerformClick()
        Assert.Equal(second, GetField(f, "currentADFileName"))
        Assert.NotNull(ShownChart(f))
        ' From a.csv, Next goes to c.csv and then wraps from the newest file back to b.csv.
        f.ButtonNext.PerformClick()
        f.ButtonNext.PerformClick()
        Assert.Equal(first, GetField(f, "currentADFileName"))
        ' Prev from the oldest file wraps to the newest, c.csv.
        f.ButtonPrev.PerformClick()
        Assert.Equal(third, GetField(f, "currentADFileName"))
        ' A file that is not in the folder gives an empty string rather than a neighbour.
        Assert.Equal("", f.GetNextCSVFileName(Path.Combine(dir, "missing.csv"), 1))
    End Sub

    <Fact>
    Public Sub ReadAnalysisFile_SkipsHeaderAndLinesWithoutTwentyOrTwentyOneFields()
        Dim f = StartForm()
        Dim file = WriteRecording("rec.csv", 2)
        Dim row = "2026-01-01 10:00:00;1;0;1;2;3;4;5;6;7;8;9;10;11;12;13;14;15;16;17"
        ' Appended rows: 21 fields (kept), 19 (dropped), 22 (dropped), an empty line (dropped) and
        ' the 20-field row after a tab (kept); with the two rows WriteRecording wrote, that makes
        ' 4.
        IO.File.AppendAllLines(file, {row & ";extra", row.Substring(0, row.LastIndexOf(";"c)), row & ";a;b", "", vbTab & row})
        Assert.Equal(4, Invoke(f, "ReadAnalysisFileToBuffer", file))
        ' a header line with 20 fields is skipped all the same
        IO.File.WriteAllLines(file, {row, row})
        ' Two data rows with no header give 1, because the first line is skipped as a header.
        Assert.Equal(1, Invoke(f, "ReadAnalysisFileToBuffer", file))
    End Sub

    <Fact>
    Public Sub DevicesCsv_CheckFileWantsTheTitleLineInTheFirstLines()
        Dim devices As New SharkNETDevices()
        Dim file = Path.Combine(dir, "devices.csv")
        Dim title = "UnitNr;UnitType;UID;UnitName;Description;ComPort;BaudRate;UnitActive;DatabaseName;AnalysisDataSend;ImageDirectory"
        ' The title on the second line passes the check.
        IO.File.WriteAllLines(file, {"Sep=;", title, "1;2;3;a;b;1;9600;1;db;0;"})
        Assert.True(devices.CheckFile(file))
        ' A wrong title line first, with the real title only on the fourth line, fails.
        IO.File.WriteAllLines(file, {"Sep=;", "UnitNr;Name", "1;2;3;a;b;1;9600;1;db;0;", title})
        Assert.False(devices.CheckFile(file))
        ' A file that does not exist passes the check.
        Assert.True(devices.CheckFile(Path.Combine(dir, "none.csv")))
    End Sub
End Class
