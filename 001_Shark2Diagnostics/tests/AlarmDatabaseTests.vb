Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports Mono.Data.Sqlite
Imports Shark2Diagnostics

''' <summary>
''' The alarm jobs of Form1 through Sharknet2SqlDB, on a SHARKNET2 catalog made from the shipped
''' schema script (stubs/schema.sql) in the folder the SQL Server stand-in reads.
''' </summary>
Public Class AlarmDatabaseTests
    Inherits Form1TestBase

    ''' <summary>
    ''' Base time of the seeded alarms. Alarm n is stamped n minutes after it, so the newest seeded
    ''' alarm, 600, lies 600 minutes later.
    ''' </summary>
    Private ReadOnly t0 As New DateTime(2026, 3, 1, 8, 0, 0)

    Public Sub New()
        MyBase.New("s2db-")
        ' Builds the tables from schema.sql copied beside the test assembly, so every test starts
        ' from the same catalog.
        Sql(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")))
        ' Units 4 and 6 have UnitType 2 and unit 5 has UnitType 1; PickUnit expects only 4 and 6
        ' in the list.
        Sql("INSERT INTO Units (UnitNr, UnitType, UnitName, Description, ComPort) VALUES (4, 2, 'Line D', 'Cheese', 5), (5, 1, 'Old', 'Shark 1', 6), (6, 2, 'Line F', 'Fish', 7)")
        ' 600 alarms of unit 4, one a minute from t0; alarm n has amplitude 100 + n and set 1
        Sql("WITH RECURSIVE n(x) AS (SELECT 1 UNION ALL SELECT x + 1 FROM n WHERE x < 600) " &
            "INSERT INTO Metal (DateTime, UnitNr, Amplitude, Phase, SetID) SELECT strftime('%Y-%m-%d %H:%M:%f', @p0, '+' || x || ' minutes'), 4, 100 + x, 270, 1 FROM n", t0)
    End Sub

    ' Runs the SQL on the SHARKNET2 catalog, the values as @p0, @p1, ... (dates as the stand-in keeps them).
    Private Sub Sql(text As String, ParamArray values() As Object)
        ' Opens a fresh connection for each call, so seeding never holds the file open while the
        ' form reads it.
        Using con As New SqliteConnection("Data Source=" & Path.Combine(dir, "SHARKNET2.sqlite"))
            con.Open()
            Using cmd As New SqliteCommand(text, con)
                For i As Integer = 0 To values.Length - 1
                    ' Turns DateTime values into invariant text of the form yyyy-MM-dd
                    ' HH:mm:ss.fff, the same shape strftime '%f' gives the seeded rows, so
                    ' inserted and seeded times sort and compare as text. Other values are bound
                    ' unchanged.
                    cmd.Parameters.AddWithValue("@p" & i, If(TypeOf values(i) Is DateTime, CDate(values(i)).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture), values(i)))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes a header plus 50 data rows, each a timestamp and 19 semicolon-separated copies of its
    ''' row index, and returns the path. The header is not counted, so a chart of it has 50 points.
    ''' </summary>
    Private Function WriteRecording(name As String) As String
        Dim file As String = Path.Combine(dir, name)
        Dim lines As New List(Of String) From {"header"}
        For i As Integer = 0 To 49
            lines.Add("2026-03-01 09:00:00;" & String.Join(";", Enumerable.Repeat(i.ToString(), 19)))
        Next
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    Private Shared Sub PressKey(f As Form1, key As Keys)
        ' Calls the private key handler through the base helper, with the raw-X checkbox as
        ' sender.
        Invoke(f, "Main_PreviewKeyDown", f.CheckBoxRawX, New PreviewKeyDownEventArgs(key))
    End Sub

    <Fact>
    Public Sub PickUnit_ListsShark2UnitsOfTheDatabase()
        Dim f = StartForm()
        ' Items take the form "UNIT #n - UnitName, Description".
        Assert.Equal({"UNIT #4 - Line D, Cheese", "UNIT #6 - Line F, Fish"}, f.ComboBoxUnits.Items.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub AlarmOverview_ShowsNewest512Alarms_AndTheMarkedOne()
        Dim f = StartForm()
        Dim amplitude = f.ChartMetalAlarms.Series(0).Points
        Assert.Equal(512, amplitude.Count)
        ' The list is newest first, so index 0 is alarm 600 with amplitude 100 + 600 = 700.
        Assert.Equal(700.0, amplitude(0).YValues(0))
        ' Index 511 is alarm 600 - 511 = 89, amplitude 189, so only the newest 512 of the 600
        ' alarms are shown.
        Assert.Equal(189.0, amplitude(511).YValues(0))
        ' The stored phase of 270 is shown as 270 - 360 = -90.
        Assert.Equal(-90.0, f.ChartMetalAlarms.Series(1).Points(0).YValues(0))
        Assert.True(f.ChartMetalAlarms.ChartAreas(0).AxisY.IsLogarithmic)
        Assert.Equal(t0.AddMinutes(600).ToString(), f.LabelDateTime.Text)
        Assert.Equal(700.ToString("N0") & " mV / " & (-90.0).ToString("N2") & "°", f.LabelAmpPhase.Text)
    End Sub

    <Fact>
    Public Sub Polling_NewAlarmOfTheSelectedUnitAppearsAtTheNextTick()
        Dim f = StartForm()
        ' A row stamped 20 hours after t0 is newer than every seeded alarm, so after the tick it
        ' sorts to index 0.
        Sql("INSERT INTO Metal (DateTime, UnitNr, Amplitude, Phase, SetID) VALUES (@p0, 4, 4321, 10, 1)", t0.AddHours(20))
        Invoke(f, "Timer1_Tick", f, EventArgs.Empty)
        Assert.Equal(4321.0, f.ChartMetalAlarms.Series(0).Points(0).YValues(0))
    End Sub

    <Fact>
    Public Sub SelectAlarm_DrawsItsRecording_OrClearsWhenItHasNone()
        Dim rec = WriteRecording("alarm599.csv")
        ' alarm 599 (the second newest, index 1) lies inside this recording's time span
        Sql("INSERT INTO AnalysisDataFiles (UnitNr, DateTimeStart, DateTimeEnd, FileName) VALUES (4, @p0, @p1, @p2)",
            t0.AddMinutes(599).AddSeconds(-1), t0.AddMinutes(599).AddSeconds(30), rec)
        Dim f = StartForm()
        ' Right moves the selection from the newest alarm at index 0 to index 1, which is alarm
        ' 599; the strip line offset marks that index.
        PressKey(f, Keys.Right)
        Assert.Equal(1, f.ChartMetalAlarms.ChartAreas(0).AxisX.StripLines(0).IntervalOffset)
        Dim chart = f.PanelGraphs.Controls.OfType(Of Chart)().Single()
        Assert.Equal(50, chart.Series(0).Points.Count)
        ' Index 2 is alarm 598, which falls outside the recording's span of one second before to
        ' 30 seconds after alarm 599.
        PressKey(f, Keys.Right)
        Assert.Equal("No analysis data found!", f.LabelClassification.Text)
        Assert.Empty(f.PanelGraphs.Controls)
        ' the old recording is not drawn again under the new alarm
        Invoke(f, "GenerateCharts")
        Assert.Empty(f.PanelGraphs.Controls)
    End Sub

    <Fact>
    Public Sub DigitalChannelNames_ComeFromTheAlarmsParameterSet()
        ' Parameter set 1 maps to MapID 9, whose rows 51 to 66 hold the channel names.
        Sql("INSERT INTO ParaUpdate (SetID, MapID) VALUES (1, 9)")
        For i As Integer = 51 To 66
            Sql("INSERT INTO Parameter (SetID, ParaIndex, ValueString) VALUES (9, @p0, @p1)", i, "IO" & i)
        Next
        Sql("INSERT INTO AnalysisDataFiles (UnitNr, DateTimeStart, DateTimeEnd, FileName) VALUES (4, @p0, @p1, @p2)",
            t0.AddMinutes(600).AddSeconds(-1), t0.AddMinutes(600).AddSeconds(30), WriteRecording("alarm600.csv"))
        AppSettings.DisplaySelection = &H8000 Or &H4000 ' Digital In and Digital Out
        Dim f = StartForm()
        Dim chart = f.PanelGraphs.Controls.OfType(Of Chart)().Single()
        Dim labels = Function(area As Integer) chart.ChartAreas(area).AxisY.CustomLabels.Cast(Of CustomLabel)().Select(Function(l) l.Text).ToArray()
        ' The 16 names are split eight per chart area, highest index first: 66 to 59 in the first
        ' area, 58 to 51 in the second.
        Assert.Equal({"IO66", "IO65", "IO64", "IO63", "IO62", "IO61", "IO60", "IO59"}, labels(0))
        Assert.Equal({"IO58", "IO57", "IO56", "IO55", "IO54", "IO53", "IO52", "IO51"}, labels(1))
    End Sub

    <Fact>
    Public Sub SaveClassification_CommentReadsBackAsText()
        Sql("INSERT INTO AnalysisDataFiles (UnitNr, DateTimeStart, DateTimeEnd, FileName) VALUES (4, @p0, @p0, 'a.csv')", t0)
        Dim db As New Sharknet2SqlDB(".", "SHARKNET2", Nothing)
        ' Key 1 is used to write the classification, and GetComment(1) reads the comment back with
        ' the same key.
        Assert.True(db.SetClassification(1, 5, "belt check"))
        Assert.Equal("belt check", db.GetComment(1))
    End Sub
End Class
