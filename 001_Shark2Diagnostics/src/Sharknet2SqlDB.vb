' Wraps access to a SQL Server database for the diagnostics form: it reads units, metal events,
' analysis-file records and per-set parameters, and it writes classifications. The constructor
' builds one connection string, probes the server and the database, and stores the result in
' bSqlConnected. Every query method checks that flag first and opens its own short-lived
' connection. On an exception it counts the error in sqlErrorCount, logs it through
' Form1.NewLogMessage and returns its default value. GetMetalAlarms and CheckNewMetalEvents share
' lastMetalEvents and lastUnitNr, so the first primes the state that the second compares against.
Imports System.Data.SqlClient

Public Class Sharknet2SqlDB
    ''' <summary>
    ''' Built once in the constructor and reused by every query, so changing server or catalog needs
    ''' a new instance.
    ''' </summary>
    Private connectString As String = ""
    Private serverPcName As String = ""
    Private serverCatalogName As String = ""
    Private parentForm As Form1 = Nothing
    ''' <summary>
    ''' Incremented by each caught query failure except in the startup probes, and reset to zero at
    ''' the end of construction.
    ''' </summary>
    Public sqlErrorCount As Integer = 0
    ''' <summary>
    ''' Overwritten by the constructor probes; when False, every query method skips the database and
    ''' returns its default.
    ''' </summary>
    Public bSqlConnected As Boolean = True
    ''' <summary>
    ''' Starting at -1 means the first CheckNewMetalEvents call always reports new events, because
    ''' the unit number differs.
    ''' </summary>
    Private lastMetalEvents As Integer = -1
    Private lastUnitNr As Integer = -1

    Public Sub New(ByVal _serverPcName As String, ByVal _serverCatalogName As String, ByRef _parentForm As Form1)
        serverPcName = _serverPcName
        serverCatalogName = _serverCatalogName
        parentForm = _parentForm

        ' Targets the SQLEXPRESS named instance on the given PC, with the given catalog as the
        ' default database.
        connectString = "Data Source=" + serverPcName & "\SQLEXPRESS;Initial Catalog=" + serverCatalogName + ";User Id=sa;Password=<password>;"

        ' The database check runs only if the server answered, so bSqlConnected ends True only
        ' when both probes succeed.
        bSqlConnected = IsSQLServerOnline(connectString)
        If bSqlConnected Then
            bSqlConnected = IsSharkNET2DBExists(connectString)
        End If
        sqlErrorCount = 0
    End Sub

    Private Function IsSQLServerOnline(ByVal conn As String) As Boolean
        'wird nur einmal zu Beginn des Programmes abgefragt, um zu sehen, ob die Verbindung funktioniert. 
        Dim output As Boolean
        Try
            Using con As New SqlConnection(conn)
                con.Open()
                ' Open throws rather than returning a closed connection, so failures arrive
                ' through the Catch; only SqlException is caught here, and other exceptions reach
                ' the constructor's caller.
                output = (con.State = ConnectionState.Open)
            End Using
        Catch ex As SqlException
            output = False
        End Try
        Return output
    End Function

    Private Function IsSharkNET2DBExists(ByVal conn As String) As Boolean
        'wird nur einmal zu Beginn des Programmes abgefragt, um zu sehen, ob die Verbindung funktioniert. 
        Dim isExist As Boolean = False
        Try
            Using con As New SqlConnection(conn)
                con.Open()

                ' Looks up the fixed name SHARKNET2 in the master catalog, whatever
                ' serverCatalogName was passed in.
                Dim str As String = "SELECT Count(*) FROM master.dbo.sysdatabases Where name = @SHARKNET2"
                Dim sqlComm As SqlCommand = New SqlCommand(str, con)

                sqlComm.Parameters.AddWithValue("@SHARKNET2", "SHARKNET2")

                isExist = Convert.ToInt16(sqlComm.ExecuteScalar()) > 0
            End Using
        Catch ex As Exception
            ' Logs the failure but does not count it in sqlErrorCount, and returns False.
            Form1.NewLogMessage("IsSharkNET2DBExists: " + ex.Message)
        End Try
        Return isExist
    End Function

    Public Function GetClassification(ByVal ID As Integer) As Integer
        Dim classInfo As Integer = 0
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    Dim str As String = "SELECT Classification from AnalysisDataFiles where (ID = @ID)"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@ID", ID)
                    ' If no row matches the ID, ExecuteScalar gives Nothing, and Convert.ToInt32
                    ' turns that into 0, which is the same result as a NULL column.
                    Dim obj As Object = sqlComm.ExecuteScalar()
                    If Not IsDBNull(obj) Then
                        classInfo = Convert.ToInt32(obj)
                    End If
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetClassification: " + ex.Message)
        End Try
        Return classInfo
    End Function
    Public Function GetComment(ByVal ID As Integer) As String
        Dim comment As String = ""
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    Dim str As String = "SELECT Comment from AnalysisDataFiles where (ID = @ID)"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@ID", ID)
                    ' If no row matches, Nothing converts to an empty string, the same as NULL.
                    Dim obj As Object = sqlComm.ExecuteScalar()
                    If Not IsDBNull(obj) Then
                        comment = Convert.ToString(obj)
                    End If
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetComment: " + ex.Message)
        End Try
        Return comment
    End Function

    Public Function SetClassification(ByVal ID As Integer, ByVal value As Integer, ByVal comment As String) As Boolean
        Dim OK As Boolean = False
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    ' Overwrites both columns together, so a caller that wants to keep the old
                    ' comment must pass it back in.
                    Dim str As String = "UPDATE [AnalysisDataFiles] SET Classification = @Classification, Comment = @Comment WHERE ID = @ID"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@Classification", value)
                    sqlComm.Parameters.AddWithValue("@Comment", comment)
                    sqlComm.Parameters.AddWithValue("@ID", ID)
                    sqlComm.ExecuteNonQuery()
                    ' Set after ExecuteNonQuery without checking the affected row count, so an ID
                    ' with no matching row still returns True.
                    OK = True
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("SetClassification: " + ex.Message)
        End Try
        Return OK
    End Function

    Public Function GetAmplificationXY(ByVal setID As Integer) As Double()
        Dim res As Double() = {1.0, 1.0}
        Dim dt As DataTable = Nothing
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    Dim str As String = "SELECT MapID from ParaUpdate where (SetID = @SetID)"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@SetID", setID)
                    ' ParaUpdate maps the given set to the SetID under which its parameters are
                    ' stored in Parameter.
                    Dim mapID As Integer = sqlComm.ExecuteScalar()

                    'XALPHA:  index 1031, XBETA: index 1032
                    str = "SELECT ParaIndex, ParaValue FROM Parameter WHERE (SetID = @MapID) AND (ParaIndex >= 1031) AND (ParaIndex <= 1032) ORDER BY ParaIndex"
                    sqlComm = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@MapID", mapID)
                    ' A Nothing table from GetDataTable or any row count other than two leaves the
                    ' 1.0 defaults.
                    dt = GetDataTable(sqlComm)
                    If Not IsNothing(dt) Then
                        If dt.Rows.Count = 2 Then
                            ' ORDER BY ParaIndex makes row 0 index 1031 (X alpha) and row 1 index
                            ' 1032 (X beta).
                            Dim xalpha As Integer = dt.Rows(0).Item("ParaValue")
                            Dim xbeta As Integer = dt.Rows(1).Item("ParaValue")
                            ' A value of 505 gives gain 1.0; above 505 each step halves it (507
                            ' gives 0.25), and below 505 each step doubles it (503 gives 4.0).
                            If (xalpha >= 505) Then
                                res(0) = 1.0 / (1 << (xalpha - 505))
                            Else
                                res(0) = 1.0 * (1 << (505 - xalpha))
                            End If
                            If (xbeta >= 505) Then
                                res(1) = 1.0 / (1 << (xbeta - 505))
                            Else
                                res(1) = 1.0 * (1 << (505 - xbeta))
                            End If
                        End If
                    End If

                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetAmplificationXY: " + ex.Message)
        End Try
        Return res
    End Function

    Public Function GetDigitalInOutNames(ByVal setID As Integer) As String()
        Dim res As String() = New String(16) {}
        Dim dt As DataTable = Nothing
        ' The first 16 names default to N/A, so a skipped or failed query still returns
        ' displayable text.
        For i = 0 To 15
            res(i) = "N/A"
        Next

        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    Dim str As String = "SELECT MapID from ParaUpdate where (SetID = @SetID)"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@SetID", setID)
                    Dim mapID As Integer = sqlComm.ExecuteScalar()

                    ' ParaIndex 51 through 66 gives sixteen rows, one for each input or output
                    ' name, in index order.
                    str = "SELECT ParaIndex, ValueString FROM Parameter WHERE (SetID = @MapID) AND (ParaIndex > 50) AND (ParaIndex < 67) ORDER BY ParaIndex"
                    sqlComm = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@MapID", mapID)
                    dt = GetDataTable(sqlComm)
                    Dim ok As Boolean = False
                    If Not IsNothing(dt) Then
                        ' Names are taken only when all sixteen rows exist.
                        If dt.Rows.Count = 16 Then
                            For i = 0 To 15
                                res(i) = dt.Rows(i).Item("ValueString").ToString.Trim
                            Next
                            ok = True
                        End If
                    End If

                    ' Resets the defaults whenever the full set is missing.
                    If Not ok Then
                        For i = 0 To 15
                            res(i) = "N/A"
                        Next
                    End If
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetDigitalInOutNames: " + ex.Message)
        End Try
        Return res
    End Function

    Public Function SqlConnected() As Boolean
        Return bSqlConnected
    End Function
    Public Function GetAllShark2Units() As DataTable
        Dim dt As DataTable = Nothing
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    ' Only units with UnitType 2 are listed, ordered by unit number.
                    Dim str As String = "SELECT UnitNr, UnitName, Description, ComPort FROM dbo.Units WHERE (UnitType = 2) ORDER BY UnitNr"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    dt = GetDataTable(sqlComm)
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetAllShark2Units: " + ex.Message)
        End Try
        Return dt
    End Function


    Public Function CheckNewMetalEvents(ByVal unitNr As Integer) As Boolean
        Dim bNew As Boolean = False
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    Dim str As String = "SELECT Count(*) FROM dbo.Metal WHERE (UnitNr = @UnitNr)"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@UnitNr", unitNr)
                    Dim metalEventCount As Object = sqlComm.ExecuteScalar()
                    ' Or evaluates both sides, and metalEventCount is compared as Object against the
                    ' stored Integer.
                    bNew = ((lastMetalEvents <> metalEventCount) Or unitNr <> lastUnitNr)
                    ' Stores this count and unit so the next call reports True only if the count
                    ' changes or a different unit is asked for.
                    lastMetalEvents = metalEventCount
                    lastUnitNr = unitNr
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("CheckNewMetalEvents: " + ex.Message)
        End Try
        Return bNew
    End Function

    Public Function GetMetalAlarms(ByVal unitNr As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()
                    Dim str As String = "SELECT Count(*) FROM dbo.Metal WHERE (UnitNr = @UnitNr)"
                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@UnitNr", unitNr)
                    ' Primes the state that CheckNewMetalEvents compares against, so polling after
                    ' a load reports nothing new until rows are added.
                    lastMetalEvents = sqlComm.ExecuteScalar()
                    lastUnitNr = unitNr
                    ' Returns the newest events first, capped at Form1.MAX_ANALYSIS_EVENTS rows.
                    str = "SELECT TOP (" & Form1.MAX_ANALYSIS_EVENTS.ToString & ") DateTime, UnitNr, Amplitude, Phase, MetalPos, MetalCounter, SetID, ID FROM dbo.Metal WHERE (UnitNr = @UnitNr)  ORDER BY ID DESC"
                    sqlComm = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@UnitNr", unitNr)
                    dt = GetDataTable(sqlComm)
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetMetalAlarms: " + ex.Message)
        End Try
        Return dt
    End Function

    Public Function GetAnalysisDataFilename(ByVal metalTime As DateTime, ByRef ID As Integer, ByRef classInfo As Integer, ByRef comment As String) As String
        Dim fileName As String = ""
        Try
            If bSqlConnected Then
                Using con1 As New SqlConnection(connectString)
                    con1.Open()

                    ' A file matches when its start is at most two seconds after the metal time
                    ' and its end at least two seconds before it; for 12:00:10 this means start ≤
                    ' 12:00:12 and end ≥ 12:00:08.
                    Dim str As String = "SELECT FileName, ID, Classification, Comment FROM dbo.AnalysisDataFiles WHERE (DateTimeStart <= @DateTimeStart) AND (DateTimeEnd >= @DateTimeEnd) AND (UnitNr = @UnitNr)"

                    Dim sqlComm As SqlCommand = New SqlCommand(str, con1)
                    sqlComm.Parameters.AddWithValue("@DateTimeStart", metalTime.AddSeconds(2.0))
                    sqlComm.Parameters.AddWithValue("@DateTimeEnd", metalTime.AddSeconds(-2.0))
                    ' The unit comes from My.Settings.LastUnitNr, not from a parameter of this
                    ' method.
                    sqlComm.Parameters.AddWithValue("@UnitNr", My.Settings.LastUnitNr)
                    Dim dt As DataTable = GetDataTable(sqlComm)
                    If Not IsNothing(dt) Then
                        ' If several files overlap the window, only the first returned row is
                        ' used, and NULL classification or comment become 0 and an empty string.
                        If dt.Rows.Count > 0 Then
                            fileName = dt.Rows(0).Item("FileName").ToString
                            ID = Convert.ToInt32(dt.Rows(0).Item("ID"))
                            If IsDBNull(dt.Rows(0).Item("Classification")) Then
                                classInfo = 0
                            Else
                                classInfo = Convert.ToInt32(dt.Rows(0).Item("Classification"))
                            End If
                            If IsDBNull(dt.Rows(0).Item("Comment")) Then
                                comment = ""
                            Else
                                comment = Convert.ToString(dt.Rows(0).Item("Comment"))
                            End If

                        Else
                            ' ID -1 marks no match; classInfo keeps the caller's value and the
                            ' file name stays empty.
                            comment = "No analysis data found!"
                            ID = -1
                        End If
                    End If
                    con1.Close()
                End Using
            End If
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetAnalysisDataFilename: " + ex.Message)
        End Try
        Return fileName
    End Function

    ''' <summary>
    ''' Returns Nothing on failure, which is why callers test IsNothing before reading rows; errors
    ''' are counted here as well as logged.
    ''' </summary>
    Public Function GetDataTable(ByVal cmd As SqlClient.SqlCommand) As DataTable
        Try
            Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter()
            da.SelectCommand = cmd
            Dim t1 As DataTable = New DataTable()
            ' The command's connection is already open when callers get here, so Fill uses it as
            ' it is.
            da.Fill(t1)
            Return t1
        Catch ex As SqlClient.SqlException
            sqlErrorCount += 1 : Form1.NewLogMessage("GetDataTable:" & ex.Message)
            Return Nothing
        Catch ex As Exception
            sqlErrorCount += 1 : Form1.NewLogMessage("GetDataTable:" & ex.Message)
            Return Nothing
        End Try
    End Function
End Class
