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
            Environment.SetEnvironmentVariable("SHARKNET2_LIGHT_DIRECTORY", dir + Path.DirectorySeparatorChar);
            Environment.SetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY", dir);
            Sql(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")));
            // IDs 1..6, one a minute: units 4 and 5 alternate, amplitudes 10, 20, ... 60; ID 6 has no counters.
            for (int n = 1; n <= 6; n++)
            {
                Sql(string.Format(CultureInfo.InvariantCulture,
                    "INSERT INTO Metal (DateTime, UnitNr, Amplitude, Phase, MetalPos, MetalCounter, ProductCounter, BoardID, BatchNr) VALUES ('{0:yyyy-MM-dd HH:mm:ss.fff}', {1}, {2}, 12.5, 1500, {3}, {4}, 7, -1)",
                    t0.AddMinutes(n), n % 2 == 0 ? 4 : 5, 10 * n, n < 6 ? n.ToString() : "NULL", n < 6 ? (100 + n).ToString() : "NULL"));
            }
        }

        public void Dispose()
        {
            SqliteConnection.ClearAllPools();
            Directory.Delete(dir, true);
        }

        private void Sql(string text)
        {
            using (var con = new SqliteConnection("Data Source=" + Path.Combine(dir, "SHARKNET2.sqlite")))
            {
                con.Open();
                using (var cmd = new SqliteCommand(text, con))
                {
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

            Assert.Equal(3, adapter.FillByMetalID(ds.Metal, 2, 4, 0));
            Assert.Equal(new[] { 2, 3, 4 }, Ids(ds.Metal));
            SharkNetIIDataSet.MetalRow row = ds.Metal[0];
            Assert.Equal(t0.AddMinutes(2), row.DateTime);
            Assert.Equal(4, row.UnitNr);
            Assert.Equal(20, row.Amplitude);
            Assert.Equal(12.5, row.Phase);
            Assert.Equal(102, row.ProductCounter);
            Assert.False(row.IsBatchNrNull());

            adapter.FillByUnitNrAndMetalId(ds.Metal, 5, 1, 6, 30);
            Assert.Equal(new[] { 3, 5 }, Ids(ds.Metal));

            adapter.FillByTime(ds.Metal, t0.AddMinutes(5), t0.AddMinutes(6), 0);
            Assert.Equal(new[] { 5, 6 }, Ids(ds.Metal));
            Assert.True(ds.Metal[1].IsProductCounterNull());
            Assert.True(ds.Metal[1].IsMetalCounterNull());

            adapter.FillByUnitNrAndTime(ds.Metal, 4, t0, t0.AddMinutes(6), 40);
            Assert.Equal(new[] { 4, 6 }, Ids(ds.Metal));
        }

        [Fact]
        public void FillKeepsEarlierRowsWithoutClearBeforeFill()
        {
            var adapter = new MetalTableAdapter { ClearBeforeFill = false };
            var ds = new SharkNetIIDataSet();
            adapter.FillByMetalID(ds.Metal, 1, 1, 0);
            adapter.FillByMetalID(ds.Metal, 6, 6, 0);
            Assert.Equal(new[] { 1, 6 }, Ids(ds.Metal));
        }

        [Fact]
        public void FillWithoutTheDatabaseThrowsSqlException()
        {
            Environment.SetEnvironmentVariable("SHARKNET2_SQL_DIRECTORY", Path.Combine(dir, "missing"));
            var ds = new SharkNetIIDataSet();
            var ex = Assert.ThrowsAny<System.Data.Common.DbException>(() => new MetalTableAdapter().FillByTime(ds.Metal, t0, t0.AddDays(1), 0));
            Assert.Equal(-2146232060, ex.HResult);
        }

        [Fact]
        public void FineWeightsParseTheSameOnACommaDecimalPc()
        {
            CultureInfo saved = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                var cmd = new CWCommand();
                Assert.True(cmd.SplitMessageFine("\u000212P0500.0\u0003", new UnitConfiguration()));
                Assert.Equal((int)CWCmdType.MSG_W, cmd.msgType);
                Assert.Equal((int)ClassifyResult.Okay, cmd.grade);
                Assert.Equal(500.0, cmd.Weights[0]);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = saved;
            }
        }
    }
}
