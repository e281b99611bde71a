' Stand-in for SQL Server: the System.Data.SqlClient members that Sharknet2SqlDB.vb calls, compiled into the
' program as source (declared under Global so that it binds over System.Data's types). It is not a SQL Server
' client: each catalog is the SQLite file $SHARKNET2_SQL_DIRECTORY/<catalog>.sqlite, reached through
' Mono.Data.Sqlite; the server name is ignored. Without the variable or the file, Open throws SqlException as a
' missing server would. Create a catalog from stubs/schema.sql.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlConnection
        Implements IDisposable

        Friend Inner As SqliteConnection

        ''' <summary>
        ''' Any string is accepted here unchecked, unlike SqlClient, which parses the connection
        ''' string when it is set and throws ArgumentException on an unknown keyword.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, Inner.State)
            End Get
        End Property

        ''' <summary>
        ''' Only Initial Catalog is read, and Data Source, credentials and timeouts are ignored,
        ''' unlike SqlClient, which connects to the named server; with no catalog the file sought is
        ''' just .sqlite.
        ''' </summary>
        Public Sub Open()
            Dim builder As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim catalog As Object = Nothing
            builder.TryGetValue("Initial Catalog", catalog)
            Dim dir As String = Environment.GetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY")
            If String.IsNullOrEmpty(dir) OrElse Not Directory.Exists(dir) Then
                Throw New SqlException("SQL Server stand-in: server not found (SHARKNET2_SQL_DIRECTORY names no folder).", Nothing)
            End If
            Dim file As String = Path.Combine(dir, catalog & ".sqlite")
            If Not IO.File.Exists(file) Then
                Throw New SqlException("SQL Server stand-in: cannot open database """ & catalog & """ (no file " & file & ").", Nothing)
            End If
            Inner = New SqliteConnection("Data Source=" & file & ";Version=3")
            SqlCommand.Wrap(Function()
                                Inner.Open()
                                Return 0
                            End Function)
        End Sub

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Dispose()
            Inner = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public NotInheritable Class SqlParameter
        Public Sub New(ByVal parameterName As String, ByVal value As Object)
            Me.ParameterName = parameterName
            Me.Value = value
        End Sub
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    Public NotInheritable Class SqlParameterCollection
        Inherits List(Of SqlParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqlParameter
            Dim p As New SqlParameter(parameterName, value)
            Add(p)
            Return p
        End Function
    End Class

    Public NotInheritable Class SqlCommand
        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property CommandText As String
        Public Property Connection As SqlConnection
        Public ReadOnly Property Parameters As New SqlParameterCollection()

        Public Function ExecuteScalar() As Object
            Using c As SqliteCommand = Make()
                Return Wrap(Function() c.ExecuteScalar())
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = Make()
                Return Wrap(Function() c.ExecuteNonQuery())
            End Using
        End Function

        ' The SQLite command for this text and these parameters; dates are passed as ISO text.
        Friend Function Make() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Inner Is Nothing Then
                Throw New InvalidOperationException("The command needs an open connection.")
            End If
            If Regex.IsMatch(CommandText, "\bsysdatabases\b", RegexOptions.IgnoreCase) Then
                FillSysDatabases(Connection.Inner)
            End If
            Dim c As New SqliteCommand(ToSqlite(CommandText), Connection.Inner)
            For Each p As SqlParameter In Parameters
                ' A Value of Nothing is sent as DBNull here, whereas SqlClient treats such a
                ' parameter as not supplied and the query fails; a DateTime is sent as text, not
                ' as a datetime type.
                Dim v As Object = If(TypeOf p.Value Is DateTime, CDate(p.Value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture), If(p.Value, DBNull.Value))
                c.Parameters.Add(New SqliteParameter(p.ParameterName, v))
            Next
            Return c
        End Function

        ' master.dbo.sysdatabases: a temporary table with the name of each catalog file.
        Private Shared Sub FillSysDatabases(ByVal con As SqliteConnection)
            Dim dir As String = Environment.GetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY")
            Using c As New SqliteCommand("CREATE TEMP TABLE IF NOT EXISTS sysdatabases (name NVARCHAR(128)); DELETE FROM temp.sysdatabases;", con)
                c.ExecuteNonQuery()
            End Using
            For Each file As String In Directory.GetFiles(dir, "*.sqlite")
                Using c As New SqliteCommand("INSERT INTO temp.sysdatabases (name) VALUES (@name)", con)
                    c.Parameters.Add(New SqliteParameter("@name", Path.GetFileNameWithoutExtension(file)))
                    c.ExecuteNonQuery()
                End Using
            Next
        End Sub

        ' SQL Server text to SQLite: TOP (n) -> LIMIT n, catalog.dbo. / dbo. dropped, [x] -> "x".
        Friend Shared Function ToSqlite(ByVal sql As String) As String
            ' Only TOP, dbo qualifiers and brackets are rewritten before SQLite runs the text,
            ' where SQL Server would run the T-SQL as written; only the first TOP becomes a LIMIT,
            ' appended at the end.
            Dim top As Match = Regex.Match(sql, "\bTOP\s*(?:\(\s*(\d+)\s*\)|(\d+))\s*", RegexOptions.IgnoreCase)
            If top.Success Then
                sql = sql.Remove(top.Index, top.Length).TrimEnd(" "c, ";"c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf) & " LIMIT " & top.Groups(1).Value & top.Groups(2).Value
            End If
            sql = Regex.Replace(sql, "(?:(?:\[[^\]]*\]|\w+)\.)?(?:\[dbo\]|\bdbo)\.", "", RegexOptions.IgnoreCase)
            Return Regex.Replace(sql, "\[([^\]]*)\]", """$1""")
        End Function

        Friend Shared Function Wrap(Of T)(ByVal action As Func(Of T)) As T
            Try
                Return action()
            Catch e As SqliteException
                Throw New SqlException(e.Message, e)
            End Try
        End Function
    End Class

    Public NotInheritable Class SqlDataAdapter
        Public Property SelectCommand As SqlCommand

        ' As SqlClient does: a closed connection is opened for the fill and closed again, an open one stays open.
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim wasClosed As Boolean = SelectCommand.Connection.State <> ConnectionState.Open
            If wasClosed Then SelectCommand.Connection.Open()
            Try
                Using c As SqliteCommand = SelectCommand.Make()
                    Using da As New SqliteDataAdapter(c)
                        Return SqlCommand.Wrap(Function() da.Fill(dataTable))
                    End Using
                End Using
            Finally
                If wasClosed Then SelectCommand.Connection.Close()
            End Try
        End Function
    End Class

    Public NotInheritable Class SqlException
        Inherits DbException

        ' Like every SqlException, HResult is -2146232060 (0x80131904).
        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
            HResult = -2146232060
        End Sub
    End Class

End Namespace
