// Stand-in for SQL Server: the System.Data.SqlClient members that the program calls, compiled into the
// program as source (it binds over System.Data's types, warning CS0436). It is not a SQL Server client:
// each catalog is the SQLite file $SHARKNET2_SQL_DIRECTORY/<catalog>.sqlite, reached through Mono.Data.Sqlite;
// the server name is ignored. Without the variable or the file, Open throws SqlException as a missing server would.
// Create a catalog from stubs/schema.sql.
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.SqlClient
{
    public sealed class SqlConnection : IDisposable
    {
        internal SqliteConnection Inner;

        public SqlConnection(string connectionString) { ConnectionString = connectionString; }

        public string ConnectionString { get; set; }

        public ConnectionState State { get { return Inner == null ? ConnectionState.Closed : Inner.State; } }

        public void Open()
        {
            var builder = new DbConnectionStringBuilder { ConnectionString = ConnectionString };
            object catalog;
            builder.TryGetValue("Initial Catalog", out catalog);
            string dir = Environment.GetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY");
            if (string.IsNullOrEmpty(dir) || !Directory.Exists(dir))
                throw new SqlException("SQL Server stand-in: server not found (SHARKNET2_SQL_DIRECTORY names no folder).", null);
            string file = Path.Combine(dir, catalog + ".sqlite");
            if (!File.Exists(file))
                throw new SqlException("SQL Server stand-in: cannot open database \"" + catalog + "\" (no file " + file + ").", null);
            Inner = new SqliteConnection("Data Source=" + file + ";Version=3");
            SqlCommand.Wrap(() => { Inner.Open(); return 0; });
        }

        public void Close()
        {
            if (Inner != null) Inner.Dispose();
            Inner = null;
        }

        public void Dispose() { Close(); }
    }

    public sealed class SqlParameter
    {
        public SqlParameter(string parameterName, object value) { ParameterName = parameterName; Value = value; }
        public string ParameterName { get; set; }
        public object Value { get; set; }
    }

    public sealed class SqlParameterCollection : List<SqlParameter>
    {
        public SqlParameter AddWithValue(string parameterName, object value)
        {
            var p = new SqlParameter(parameterName, value);
            Add(p);
            return p;
        }
    }

    public sealed class SqlCommand
    {
        public SqlCommand(string cmdText, SqlConnection connection) { CommandText = cmdText; Connection = connection; }

        public string CommandText { get; set; }
        public SqlConnection Connection { get; set; }
        public SqlParameterCollection Parameters { get; } = new SqlParameterCollection();

        public object ExecuteScalar()
        {
            using (var c = Make()) return Wrap(() => c.ExecuteScalar());
        }

        public int ExecuteNonQuery()
        {
            using (var c = Make()) return Wrap(() => c.ExecuteNonQuery());
        }

        // The SQLite command for this text and these parameters; dates are passed as ISO text.
        internal SqliteCommand Make()
        {
            if (Connection == null || Connection.Inner == null)
                throw new InvalidOperationException("The command needs an open connection.");
            var c = new SqliteCommand(ToSqlite(CommandText), Connection.Inner);
            foreach (SqlParameter p in Parameters)
            {
                object v = p.Value is DateTime ? ((DateTime)p.Value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) : (p.Value ?? DBNull.Value);
                c.Parameters.Add(new SqliteParameter(p.ParameterName, v));
            }
            return c;
        }

        // SQL Server text to SQLite: TOP (n) -> LIMIT n, catalog.dbo. / dbo. dropped, [x] -> "x".
        internal static string ToSqlite(string sql)
        {
            Match top = Regex.Match(sql, @"\bTOP\s*(?:\(\s*(\d+)\s*\)|(\d+))\s*", RegexOptions.IgnoreCase);
            if (top.Success)
                sql = sql.Remove(top.Index, top.Length).TrimEnd(' ', ';', '\t', '\r', '\n') + " LIMIT " + top.Groups[1].Value + top.Groups[2].Value;
            sql = Regex.Replace(sql, @"(?:(?:\[[^\]]*\]|\w+)\.)?(?:\[dbo\]|\bdbo)\.", "", RegexOptions.IgnoreCase);
            return Regex.Replace(sql, @"\[([^\]]*)\]", "\"$1\"");
        }

        internal static T Wrap<T>(Func<T> action)
        {
            try { return action(); }
            catch (SqliteException e) { throw new SqlException(e.Message, e); }
        }
    }

    public sealed class SqlDataAdapter
    {
        public SqlCommand SelectCommand { get; set; }

        // As SqlClient does: a closed connection is opened for the fill and closed again, an open one stays open.
        public int Fill(DataTable dataTable)
        {
            bool wasClosed = SelectCommand.Connection.State != ConnectionState.Open;
            if (wasClosed) SelectCommand.Connection.Open();
            try
            {
                using (var c = SelectCommand.Make())
                using (var da = new SqliteDataAdapter(c))
                    return SqlCommand.Wrap(() => da.Fill(dataTable));
            }
            finally
            {
                if (wasClosed) SelectCommand.Connection.Close();
            }
        }
    }

    public sealed class SqlException : DbException
    {
        // Like every SqlException, HResult is -2146232060 (0x80131904).
        internal SqlException(string message, Exception inner) : base(message, inner) { HResult = -2146232060; }
    }
}
