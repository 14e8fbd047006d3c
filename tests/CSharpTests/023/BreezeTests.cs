/*
 * Seeds a Breeze DEM database with known records and runs the Breeze import over it into
 * tbSalesMain. BreezeDem creates the DEM tables from a SQL script and fills a day of records
 * through positional @p parameters. BreezeDatabase builds the LiveLink database, puts the DEM
 * tables in it and registers the repositories, once per test class. Each test works on its own day
 * and entity, so results in the shared tables never mix, and compares rows read back as
 * RecordType/RecordSubType/PollCount/PollAmount strings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Runtime.CompilerServices;
using Brinofen.Common.Data;
using Brinofen.Configuration;
using Brinofen.POS.Breeze;
using Brinofen.POS.Breeze.Data;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.Breeze
{
    /// <summary>
    /// The Breeze DEM database (BreezeDem.sql beside this file) and a day of its records.
    /// </summary>
    public static class BreezeDem
    {
        /// <summary>
        /// Base date for the Time columns: each time is this date plus an hour and minute, so only
        /// the time of day varies, while the day itself sits in Date.
        /// </summary>
        private static readonly DateTime Clock = new DateTime(1899, 12, 30);

        public static void Execute(string connectionString, string sql, params object[] values)
        {
            using (var connection = DataHelper.CreateDbConnection(connectionString))
            {
                connection.Open();
                var command = DataHelper.CreateCommand(sql, connection, CommandType.Text, null);
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.Add(DataHelper.CreateParameter("@p" + i, values[i] is DateTime ? SqlDbType.DateTime : values[i] is decimal ? SqlDbType.Money : values[i] is string ? SqlDbType.NVarChar : SqlDbType.Int, values[i]));
                command.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// CallerFilePath fills here with the calling source file's path at compile time. The
        /// script is therefore read from beside that source file, so the source tree must exist
        /// where the tests run.
        /// </summary>
        public static void CreateTables(string connectionString, [CallerFilePath] string here = "")
        {
            var lines = Array.FindAll(File.ReadAllLines(Path.Combine(Path.GetDirectoryName(here), "BreezeDem.sql")), line => !line.StartsWith("--"));
            // Only lines that begin with -- are dropped before splitting. Every ; ends a
            // statement, and each statement runs on its own; empty pieces, such as the one after
            // the final ;, are skipped.
            foreach (var statement in string.Join("\n", lines).Split(';'))
                if (statement.Trim().Length > 0)
                    Execute(connectionString, statement);
        }

        private static object[] Key(DateTime day, int hour, int minute, int sequence)
        {
            return new object[] { day, Clock.AddHours(hour).AddMinutes(minute), sequence };
        }

        /// <summary>
        /// Register 1, shift 1, operator 7: two sale dockets (the second a refund) with their
        /// tenders, a docket paid with no sale lines, a drop and a final drop, the shift's start
        /// and end, a no-sale, a pay-in and a pump test. Docket 101 holds a line of an undefined
        /// record type ('x'), which the import logs and leaves out.
        /// </summary>
        public static void Fill(string cs, DateTime day)
        {
            const string line = "INSERT INTO VW_SalesTransactions (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, Docket, UnitTaxPayClaim, ProductCode, ProductDescription, Quantity, Value, RecordType) VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)";
            var t = Key(day, 9, 15, 1);
            Execute(cs, line, t[0], t[1], 1, 101, 0.1m, "1001", "Unleaded 91", 40, 60m, "i");
            Execute(cs, line, t[0], t[1], 2, 101, 0.32m, "2002", "Coffee", 2, 7m, "i");
            Execute(cs, line, t[0], t[1], 3, 101, 0m, "ROUNDING", "Rounding", 1, 0.02m, "i");
            Execute(cs, line, t[0], t[1], 4, 101, 0m, "3003", "Unknown", 1, 5m, "x");
            const string tender = "INSERT INTO Tenders (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, Docket, SaleValue, PaymentType, TenderGrp1Amt3, TenderGrp1Amt5, TenderGrp2Amt1) VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p3, @p4, @p5, @p6, @p7, @p8)";
            // The tender for docket 101 totals 50 + 12.02 + 5 = 67.02, matching its SaleValue. The
            // import writes the three amounts as separate Payment rows.
            Execute(cs, tender, t[0], t[1], 5, 101, 67.02m, "G", 50m, 12.02m, 5m);
            var r = Key(day, 10, 30, 6);
            // Refund docket 102 has quantity -1 and value -3.5 on the same product, so its tax row
            // becomes -1 × 0.32 = -0.32.
            Execute(cs, line, r[0], r[1], 6, 102, 0.32m, "2002", "Coffee", -1, -3.5m, "c");
            Execute(cs, tender, r[0], r[1], 7, 102, -3.5m, "", 3.5m, 0m, 0m);
            var o = Key(day, 11, 0, 8);
            // Docket 103 has a tender but no sale lines, which is read back as a zero header and
            // one Payment row of 10.
            Execute(cs, tender, o[0], o[1], 8, 103, 10m, "", 10m, 0m, 0m);
            const string drop = "INSERT INTO CashDrop (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, TradeDate, DropNumber, Type, [$fifty], Coin) VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p0, @p3, @p4, @p5, @p6)";
            var d = Key(day, 14, 0, 201);
            // @p0 fills both Date and TradeDate. Drop 201 holds 100 + 5 = 105, read back as
            // DrawerSkim; the type 2 drop 202 gives 50 + 2.5 = 52.5 as DrawerSkimFinal.
            Execute(cs, drop, d[0], d[1], 201, 1, 1, 100m, 5m);
            var f = Key(day, 21, 55, 202);
            Execute(cs, drop, f[0], f[1], 202, 2, 2, 50m, 2.5m);
            var s = Key(day, 6, 0, 301);
            Execute(cs, "INSERT INTO StartShift VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p0)", s);
            var e = Key(day, 22, 0, 302);
            Execute(cs, "INSERT INTO EndShift VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p0)", e);
            var n = Key(day, 12, 0, 401);
            Execute(cs, "INSERT INTO NoSale (Site, Date, Time, POSId, Shift, Operator, SequenceNumber) VALUES (1, @p0, @p1, 1, 1, 7, @p2)", n);
            var p = Key(day, 13, 0, 501);
            Execute(cs, "INSERT INTO PayIn (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, Amount, Description) VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p3, 'Float')", p[0], p[1], p[2], 20m);
            var q = Key(day, 7, 0, 601);
            Execute(cs, "INSERT INTO PumpTest VALUES (1, @p0, @p1, 1, 1, 7, @p2, 3, 1, 2, '91', 5, 1.5, 7.5)", q);
        }
    }

    /// <summary>
    /// The LiveLink database and, beside it on the same SQL Server stand-in, the Breeze DEM
    /// tables; the Breeze repositories registered as the poll loop registers them.
    /// </summary>
    public sealed class BreezeDatabase : IDisposable
    {
        private readonly LiveLinkDatabase _liveLink = new LiveLinkDatabase();

        public BreezeDatabase()
        {
            try
            {
                // The DEM tables are created inside the LiveLink database, reached through the
                // same connection string.
                BreezeConfiguration.BreezeConnectionString = MxAppSettings.ConnectionString;
                BreezeDem.CreateTables(BreezeConfiguration.BreezeConnectionString);
                BreezeFactory.RegisterRepositories();
            }
            catch
            {
                // The field initializer has already built the LiveLink database. A constructor
                // that throws leaves no object to dispose, so that database is released here
                // before the exception goes on.
                _liveLink.Dispose();
                throw;
            }
        }

        public void Dispose()
        {
            _liveLink.Dispose();
        }
    }

    /// <summary>
    /// 023: the Breeze import as the poll loop runs it (BreezePOS: LoadData, then Process for a
    /// day) from the DEM database into tbSalesMain. Each test uses its own day.
    /// </summary>
    public class BreezeTests : IClassFixture<BreezeDatabase>
    {
        private static List<string> Rows(string where)
        {
            var rows = new List<string>();
            using (var connection = DataHelper.CreateDbConnection())
            {
                connection.Open();
                // The caller's filter is placed into the query text as given, and rows come back
                // in SalesMainID order.
                var command = DataHelper.CreateCommand("SELECT RecordType, RecordSubType, PollCount, PollAmount FROM tbSalesMain WHERE " + where + " ORDER BY SalesMainID", connection, CommandType.Text, null);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(reader[0] + "/" + reader[1] + "/" + reader[2] + "/" + Convert.ToDecimal(reader[3]).ToString("0.##"));
            }
            return rows;
        }

        [Fact]
        public void TheDaysSalesDropsShiftsAndPumpTest_AreImportedOnce()
        {
            var day = DateTime.Today.AddDays(-1);
            BreezeDem.Fill(BreezeConfiguration.BreezeConnectionString, day);

            var configuration = new BreezeImportConfiguration { Import = new BreezePOS() };
            configuration.Import.LoadData();
            Assert.Equal(2, configuration.Import.Process(11, day));
            // A second Process for the same day writes nothing and returns 0.
            Assert.Equal(0, configuration.Import.Process(11, day));

            // Docket 101's tax of 4.64 is 40 × 0.1 + 2 × 0.32, UnitTaxPayClaim times Quantity. Its
            // record-type x line of 5 gets no row, and its 0.02 rounding line is written with the
            // sign turned, as -0.02.
            Assert.Equal(new[]
            {
                "H//1/72.02", "I/Item/40/60", "I/Item/2/7", "F/Rounding/1/-0.02",
                "F/Payment/1/50", "F/Payment/1/12.02", "F/Payment/1/5", "F/Tax/1/4.64",
            }, Rows("EntityID = 11 AND TransactionID = 101"));
            Assert.Equal(new[] { "H//1/-3.5", "I/Item/-1/-3.5", "F/Payment/-1/-3.5", "F/Refunds/1/-3.5", "F/Tax/1/-0.32" },
                Rows("EntityID = 11 AND TransactionID = 102"));
            Assert.Equal(new[] { "H//0/0", "F/Payment/1/10" }, Rows("EntityID = 11 AND TransactionID = 103"));
            Assert.Equal(new[] { "H//0/0", "F/DrawerSkim/1/105", "H//0/0", "F/DrawerSkimFinal/1/52.5" },
                Rows("EntityID = 11 AND TransactionID IN (201, 202)"));
            Assert.Equal(new[] { "H//0/0", "C/PumpTest/5/7.5", "H//0/0", "C/ShiftOpen/1/0", "H//0/0", "C/ShiftClose/1/0", "H//0/0", "C/NoSale/1/0", "H//0/20", "F/PayIn/1/20" },
                Rows("EntityID = 11 AND TransactionID IN (601, 301, 302, 401, 501)"));
            // Ten headers: three dockets, two drops and five other records. Nothing else on the
            // day, including the x line, added a header.
            Assert.Equal(10, Rows("EntityID = 11 AND RecordType = 'H'").Count);
        }

        [Fact]
        public void ARegistersEnteredTotals_AreImportedOnlyWhenOneIsNotZero()
        {
            var day = DateTime.Today.AddDays(-2);
            var cs = BreezeConfiguration.BreezeConnectionString;
            var clock = new DateTime(1899, 12, 30).AddHours(23);
            // Register 1 has 150 cash and 80 EFT over 3 entries. Register 2's totals are all zero,
            // so only register 1 gives Payment rows and a RegisterClose.
            BreezeDem.Execute(cs, "INSERT INTO OpEnteredTotals1 (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, Cash) VALUES (1, @p0, @p1, @p2, 1, 7, @p3, @p4)", day, clock, 1, 701, 150m);
            BreezeDem.Execute(cs, "INSERT INTO OpEnteredTotals3 (Date, Time, POSId, Shift, Operator, EFT1, QtyEFT1) VALUES (@p0, @p1, @p2, 1, 7, @p3, @p4)", day, clock, 1, 80m, 3);
            BreezeDem.Execute(cs, "INSERT INTO OpEnteredTotals1 (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, Cash) VALUES (1, @p0, @p1, @p2, 1, 7, @p3, @p4)", day, clock, 2, 702, 0m);
            BreezeDem.Execute(cs, "INSERT INTO OpEnteredTotals3 (Date, Time, POSId, Shift, Operator, EFT1, QtyEFT1) VALUES (@p0, @p1, @p2, 1, 7, @p3, @p4)", day, clock, 2, 0m, 0);

            new BreezePOS().Process(12, day);

            Assert.Equal(new[] { "H//0/0", "F/Payment/1/150", "F/Payment/3/80", "C/RegisterClose/1/0" }, Rows("EntityID = 12"));
        }

        [Fact]
        public void ATenderWhosePaymentTypeIsShorterThanItsNonCashPayments_IsImported()
        {
            var day = DateTime.Today.AddDays(-4);
            var clock = new DateTime(1899, 12, 30).AddHours(16);
            // PaymentType has one character, G, while two non-cash amounts, 5 and 4, are set. Both
            // still become Payment rows.
            BreezeDem.Execute(BreezeConfiguration.BreezeConnectionString, "INSERT INTO Tenders (Site, Date, Time, POSId, Shift, Operator, SequenceNumber, Docket, SaleValue, PaymentType, TenderGrp2Amt1, TenderGrp2Amt2) VALUES (1, @p0, @p1, 1, 1, 7, @p2, @p3, @p4, @p5, @p6, @p7)",
                day, clock, 801, 104, 9m, "G", 5m, 4m);

            new BreezePOS().Process(14, day);

            Assert.Equal(new[] { "H//0/0", "F/Payment/1/5", "F/Payment/1/4" }, Rows("EntityID = 14"));
        }

        [Fact]
        public void ATransactionAlreadyInSalesMain_IsNotWrittenAgain_WhenItsExportMarkIsLost()
        {
            var day = DateTime.Today.AddDays(-3);
            BreezeDem.Fill(BreezeConfiguration.BreezeConnectionString, day);
            new BreezePOS().Process(13, day);
            int rows = Rows("EntityID = 13").Count;
            // Deleting the day's tbMxDEMTransaction rows removes the export marks. The next
            // Process then sees the day as new, and the row count must still not grow.
            BreezeDem.Execute(BreezeConfiguration.BreezeConnectionString, "DELETE FROM tbMxDEMTransaction WHERE [Date] = @p0", day);

            new BreezePOS().Process(13, day);

            Assert.Equal(rows, Rows("EntityID = 13").Count);
            // A later run also reports nothing written.
            Assert.Equal(0, new BreezePOS().Process(13, day));
        }

        [Fact]
        public void TheLoader_IsSkippedWhenMissing_AndATimeoutReachesTheCaller()
        {
            try
            {
                BreezeConfiguration.BreezeDEMLoaderEnabled = true;
                BreezeConfiguration.BreezeDEMLoaderExecutable = "/nonexistent/DEMLoader.exe";
                // With the loader enabled but its executable missing, LoadData returns without
                // throwing.
                new BreezePOS().LoadData();

                BreezeConfiguration.BreezeDEMLoaderExecutable = "/bin/sleep";
                BreezeConfiguration.BreezeDEMLoaderArguments = "5";
                BreezeConfiguration.BreezeDEMLoaderExecutionTimeout = 1;
                // sleep 5 runs past the configured timeout of 1, and the TimeoutException reaches
                // the caller.
                Assert.Throws<TimeoutException>(() => new BreezePOS().LoadData());
            }
            finally
            {
                // Turns the loader off again on the static configuration that the other tests
                // share. The executable, arguments and timeout stay set.
                BreezeConfiguration.BreezeDEMLoaderEnabled = false;
            }
        }
    }
}
