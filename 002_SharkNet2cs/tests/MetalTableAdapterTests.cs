/*
 * Checks the four fill queries of MetalTableAdapter and the checkweigher frame parser against a
 * SQLite catalog in a temporary folder per test instance. The constructor builds the catalog from
 * schema.sql and inserts six metal rows through Sql, the helper MailCombiWeightTests also uses to
 * seed its rows. Dispose clears the SQLite pools before deleting the folder.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Mono.Data.Sqlite;
using SharkNet2cs;
using SharkNet2cs.SharkNetIIDataSetTableAdapters;
using SharkUnits;
using Xunit;

namespace SharkNet2cs.Tests
{
    /// <summary>
    /// The four fill queries of MetalTableAdapter that the metal alert mail uses, on a SHARKNET2
    /// catalog made from stubs/schema.sql in the folder the SQL Server stand-in reads.
    /// </summary>
    public class MetalTableAdapterTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "sn2-" + Guid.NewGuid().ToString("N"));
        private readonly DateTime t0 = new DateTime(2026, 3, 1, 8, 0, 0);

        public MetalTableAdapterTests()
        {
            Directory.CreateDirectory(dir);
            // The light directory gets a trailing separator and the SQL directory does not; both
            // name the same folder.
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", dir + Path.DirectorySeparatorChar);
            Environment.SetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY", dir);
            Sql(dir, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")));
            // IDs 1..6, one a minute: units 4 and 5 alternate, amplitudes 10, 20, ... 60; ID 6 has no counters.
            for (int n = 1; n <= 6; n++)
            {
                // Metal counter n and product counter 100+n, or NULL for ID 6. The ID asserts rely
                // on the rows being numbered 1 to 6 in insert order.
                Sql(dir, "INSERT INTO Metal (DateTime, UnitNr, Amplitude, Phase, MetalPos, MetalCounter, ProductCounter, BoardID, BatchNr) VALUES (@p0, @p1, @p2, 12.5, 1500, @p3, @p4, 7, -1)",
                    t0.AddMinutes(n), n % 2 == 0 ? 4 : 5, 10 * n, n < 6 ? (object)n : DBNull.Value, n < 6 ? (object)(100 + n) : DBNull.Value);
            }
        }

        public void Dispose()
        {
            SqliteConnection.ClearAllPools();
            // The pools are cleared first; otherwise the catalog file stays open and the delete
            // fails.
            Directory.Delete(dir, true);
        }

        /// <summary>Runs the SQL on the SHARKNET2 catalog in the folder, the values as @p0, @p1, ... (dates as the stand-in keeps them).</summary>
        internal static void Sql(string dir, string text, params object[] values)
        {
            // A new connection for each call, on SHARKNET2.sqlite in the folder, disposed at the
            // end.
            using (var con = new SqliteConnection("Data Source=" + Path.Combine(dir, "SHARKNET2.sqlite")))
            {
                con.Open();
                using (var cmd = new SqliteCommand(text, con))
                {
                    for (int i = 0; i < values.Length; i++)
                        cmd.Parameters.AddWithValue("@p" + i, values[i] is DateTime ? ((DateTime)values[i]).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) : values[i]);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        private static int[] Ids(SharkNetIIDataSet.MetalDataTable table)
        {
            return table.Select(r => r.ID).ToArray();
        }

        [Fact]
        public void FillQueriesSelectByIdOrTimeRangeUnitAndMinimumAmplitude()
        {
            var adapter = new MetalTableAdapter { ClearBeforeFill = true };
            var ds = new SharkNetIIDataSet();

            // IDs 2 to 4 with minimum amplitude 0 give three rows, and the fill returns that
            // count.
            Assert.Equal(3, adapter.FillByMetalID(ds.Metal, 2, 4, 0));
            Assert.Equal(new[] { 2, 3, 4 }, Ids(ds.Metal));
            SharkNetIIDataSet.MetalRow row = ds.Metal[0];
            Assert.Equal(t0.AddMinutes(2), row.DateTime);
            Assert.Equal(4, row.UnitNr);
            Assert.Equal(20, row.Amplitude);
            Assert.Equal(12.5, row.Phase);
            Assert.Equal(102, row.ProductCounter);
            Assert.False(row.IsBatchNrNull());

            // Unit 5 has IDs 1, 3 and 5 with amplitudes 10, 30 and 50. A minimum of 30, bound
            // included, keeps 3 and 5.
            adapter.FillByUnitNrAndMetalId(ds.Metal, 5, 1, 6, 30);
            Assert.Equal(new[] { 3, 5 }, Ids(ds.Metal));

            // Minutes 5 to 6 after t0 give IDs 5 and 6, both bounds included; row 6 comes back
            // with NULL counters.
            adapter.FillByTime(ds.Metal, t0.AddMinutes(5), t0.AddMinutes(6), 0);
            Assert.Equal(new[] { 5, 6 }, Ids(ds.Metal));
            Assert.True(ds.Metal[1].IsProductCounterNull());
            Assert.True(ds.Metal[1].IsMetalCounterNull());

            // Unit 4 has IDs 2, 4 and 6 with amplitudes 20, 40 and 60. A minimum of 40 keeps 4 and
            // 6.
            adapter.FillByUnitNrAndTime(ds.Metal, 4, t0, t0.AddMinutes(6), 40);
            Assert.Equal(new[] { 4, 6 }, Ids(ds.Metal));
        }

        [Fact]
        public void FineWeightsParseTheSameOnACommaDecimalPc()
        {
            CultureInfo saved = Thread.CurrentThread.CurrentCulture;
            // German culture uses a comma as the decimal separator, and the parsed weight must not
            // depend on that.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                var cmd = new CWCommand();
                // The frame is enclosed by the STX and ETX control characters.
                Assert.True(cmd.SplitMessageFine("\u000212P0500.0\u0003", new UnitConfiguration()));
                Assert.Equal((int)CWCmdType.MSG_W, cmd.msgType);
                Assert.Equal((int)ClassifyResult.Okay, cmd.grade);
                Assert.Equal(500.0, cmd.Weights[0]);
            }
            finally
            {
                // Restored in finally, since the culture is set per thread and other tests run on
                // this thread.
                Thread.CurrentThread.CurrentCulture = saved;
            }
        }
    }
}
