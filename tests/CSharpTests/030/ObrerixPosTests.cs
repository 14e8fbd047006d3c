/*
 * Seeds Obrerix POS tables in the LiveLink database, runs the ObrerixPos import over them and
 * checks the rows it writes to tbSalesMain. ObrerixDatabase is an xUnit class fixture, so its
 * constructor creates and seeds the shared tables once for the class. Each fact then adds its own
 * rows under sequence numbers no other fact uses (101–103 and 900, or 201–202). Execute writes
 * through ObrerixConfiguration.ObrerixConnectionString, which the fixture sets first, and Rows
 * reads tbSalesMain back as short strings for the assertions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Brinofen.Common.Data;
using Brinofen.Configuration;
using Brinofen.POS.Obrerix;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.ObrerixImport
{
    /// <summary>
    /// The LiveLink database with, beside it on the same SQL Server stand-in, the tables of the
    /// Obrerix POS database that the import reads.
    /// </summary>
    public sealed class ObrerixDatabase : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so this LiveLinkDatabase is built
        /// before the Obrerix connection string below is set.
        /// </summary>
        private readonly LiveLinkDatabase _liveLink = new LiveLinkDatabase();

        public ObrerixDatabase()
        {
            // The Obrerix tables and tbSalesMain end up in one database, because the Obrerix side
            // reuses the LiveLink connection string; Execute and the import both read this static
            // value, so it must be set before either runs.
            ObrerixConfiguration.ObrerixConnectionString = MxAppSettings.ConnectionString;
            ObrerixConfiguration.ObrerixPreviousDaysToCheckOnLivelinkStart = 1;
            // The tables declare only the columns the facts fill. The seeded employee 1, service
            // types 1 and 2, and pc 1 are the ids that Check and the no-sale row refer to.
            foreach (var sql in new[]
            {
                "CREATE TABLE empldef (id int, number int, name1 nvarchar(50))",
                "CREATE TABLE trans_type (id int, name1 nvarchar(50))",
                "CREATE TABLE rvc (id int, number int)",
                "CREATE TABLE pc (id int, number int)",
                "CREATE TABLE checks (chk_seq int, chk_num int, emp_seq int, emplname nvarchar(50), trans_type_seq int, rvc_seq int, pc_seq int, cov_cnt int, chk_open_date_time datetime, chk_clsd_date_time datetime, chk_cancelled bit, training bit, sub_ttl money, other_svc_ttl money, tax_ttl money, pymnt_ttl money, status int)",
                "CREATE TABLE transactions (trans_seq int, chk_seq int, type nvarchar(1), business_date datetime, end_time datetime, trans_emp_seq int, emplname nvarchar(50), rvc_seq int, pc_seq int, loan_pickup_ttl money, tax1 money, tax2 money, tax3 money, tax4 money, tax5 money, tax6 money, tax7 money, tax8 money, rounding money, autosvc money)",
                "CREATE TABLE Details (trans_seq int, chk_seq int, dtl_seq int, dtl_type nvarchar(1), number int, name nvarchar(50), voided bit, entrydate datetime, chk_cnt int, chk_ttl money, rpt_ttl money, ds_parent_dtl_seq int, remarks1 nvarchar(50))",
                "CREATE TABLE shift (emp_seq int, enddate datetime)",
                "CREATE TABLE eod_log (seq int, enddate datetime, processtime datetime)",
                "CREATE TABLE salesttl (busidate datetime, empl int, tVoid money, stVoid money, cVoid int, scVoid int, tmgrVoid money, stmgrVoid money, cmgrVoid int, scmgrVoid int)",
                "CREATE TABLE grandttl (busidate datetime, grandTotal money)",
                "CREATE TABLE discttl (busidate datetime, total money)",
                "CREATE TABLE system (busidate datetime)",
                "INSERT INTO empldef VALUES (1, 21, 'Ann')",
                "INSERT INTO trans_type VALUES (1, 'EAT IN'), (2, 'HOME SERVICE')",
                "INSERT INTO pc VALUES (1, 3)",
            })
                ObrerixPosTests.Execute(sql);
        }

        public void Dispose()
        {
            _liveLink.Dispose();
        }
    }

    /// <summary>
    /// 030: the Obrerix POS database imported as CompositePOS runs ObrerixPos (SetupDatabase, then
    /// ProcessData) into tbSalesMain.
    /// </summary>
    public class ObrerixPosTests : IClassFixture<ObrerixDatabase>
    {
        private static readonly DateTime Today = DateTime.Today;

        internal static void Execute(string sql, params object[] values)
        {
            using (var connection = DataHelper.CreateDbConnection(ObrerixConfiguration.ObrerixConnectionString))
            {
                connection.Open();
                var command = DataHelper.CreateCommand(sql, connection, CommandType.Text, null);
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.Add(DataHelper.CreateParameter("@p" + i, values[i] is DateTime ? SqlDbType.DateTime : values[i] is decimal ? SqlDbType.Money : SqlDbType.Int, values[i]));
                command.ExecuteNonQuery();
            }
        }

        /// <summary>A closed check of one item (tax included in chk_ttl) paid by one tender.</summary>
        private static void Check(int seq, int serviceType, decimal price, int status = 0)
        {
            // For Check(101, 1, 10m) the check opens at 12:41 (101 % 60 = 41) and closes at 12:46,
            // with sub_ttl 10, tax 1 and payment 11. The five minutes match the 300 expected for
            // CheckClosed and DrawerClosed.
            var opened = Today.AddHours(12).AddMinutes(seq % 60);
            // Cover count 2, revenue centre, pc and employee are fixed at 1 or 2, and only
            // trans_type follows serviceType; the covers give the expected "F/Covers/2/0".
            Execute("INSERT INTO checks VALUES (@p0, @p0, 1, 'Ann', @p1, 1, 1, 2, @p2, @p3, 0, 0, @p4, 0, @p5, @p6, @p7)", seq, serviceType, opened, opened.AddMinutes(5), price, price / 10, price * 1.1m, status);
            Execute("INSERT INTO transactions (trans_seq, chk_seq, type, business_date, end_time, trans_emp_seq, pc_seq, tax1, rounding, autosvc) VALUES (@p0, @p0, 'S', @p1, @p2, 1, 1, @p3, 0, 0)", seq, Today, opened.AddMinutes(5), price / 10);
            // The item row carries chk_ttl 11 and rpt_ttl 10 for a 10 price, and the tender row
            // carries 11 in both columns.
            Execute("INSERT INTO Details VALUES (@p0, @p0, 1, 'M', 100, 'Burger', 0, @p1, 1, @p2, @p3, NULL, NULL)", seq, opened, price * 1.1m, price);
            Execute("INSERT INTO Details VALUES (@p0, @p0, 2, 'T', 1, 'Cash', 0, @p1, 1, @p2, @p2, NULL, NULL)", seq, opened.AddMinutes(5), price * 1.1m);
        }

        private static List<string> Rows(string where, params object[] values)
        {
            var rows = new List<string>();
            using (var connection = DataHelper.CreateDbConnection())
            {
                connection.Open();
                // The filter text is concatenated into the query while its values go in as @p0….
                // Strings are sent as NVarChar and anything else as BigInt, which is why facts
                // pass TransactionID as a long such as 101L.
                var command = DataHelper.CreateCommand("SELECT RecordType, RecordSubType, PollCount, PollAmount FROM tbSalesMain WHERE " + where + " ORDER BY SalesMainID", connection, CommandType.Text, null);
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.Add(DataHelper.CreateParameter("@p" + i, values[i] is string ? SqlDbType.NVarChar : SqlDbType.BigInt, values[i]));
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(reader[0] + "/" + reader[1] + "/" + reader[2] + "/" + Convert.ToDecimal(reader[3]).ToString("0.##"));
            }
            return rows;
        }

        private static void Import()
        {
            // ProcessData runs twice on one import, so the assertions also show that a second pass
            // over the same rows adds nothing.
            var import = new ObrerixPos();
            import.SetupDatabase();
            import.ProcessData(7);
            import.ProcessData(7);
        }

        [Fact]
        public void TheDaysChecksNoSaleShiftAndDayClose_AreImportedOnce()
        {
            Check(101, 1, 10m);
            Check(102, 1, 20m);
            // Check 103 uses service type 2, and the fact expects no rows for it, while checks 101
            // and 102 give eight rows each.
            Check(103, 2, 30m);
            // This is a no-sale transaction at 15:00 with no check, expected as one header and one
            // "C" row under TransactionID 900.
            Execute("INSERT INTO transactions (trans_seq, type, business_date, end_time, trans_emp_seq, pc_seq, loan_pickup_ttl) VALUES (900, 'N', @p0, @p1, 1, 1, 0)", Today, Today.AddHours(15));
            Execute("INSERT INTO shift VALUES (1, @p0)", Today.AddHours(16));
            Execute("INSERT INTO eod_log VALUES (28, @p0, @p1)", Today, Today.AddHours(23));
            Execute("INSERT INTO salesttl VALUES (@p0, 1, -5, -2, 2, 1, 0, 0, 0, 0)", Today);
            // The grand totals are 1000 yesterday and 1060 today, with a discount of 10 yesterday.
            // The expected opening and closing readings, 990 and 1050, each lie 10 below those
            // totals.
            Execute("INSERT INTO grandttl VALUES (@p0, 1000), (@p1, 1060)", Today.AddDays(-1), Today);
            Execute("INSERT INTO discttl VALUES (@p0, 10)", Today.AddDays(-1));

            Import();

            Assert.Equal(new[] { "H/Sales/1/10", "I//1/10", "F/Covers/2/0", "F/Payment/1/11", "F/Tax/1/1", "S/first-key/1/0", "S/CheckClosed/1/300", "S/DrawerClosed/1/300" }, Rows("TransactionID = @p0", 101L));
            Assert.Equal(8, Rows("TransactionID = @p0", 102L).Count);
            Assert.Empty(Rows("TransactionID = @p0", 103L));
            Assert.Equal(new[] { "H/NoSales/0/0", "C/NoSales/0/0" }, Rows("TransactionID = @p0", 900L));
            Assert.Equal(2, Rows("RecordSubType = @p0", "CashierClose").Count);
            Assert.Equal(new[] { "H/OpeningReading/0/0", "C/OpeningReading/0/990", "H/ClosingReading/0/0", "C/ClosingReading/0/1050", "H/DeletionBefore/0/0", "C/DeletionBefore/1/3", "H/DeletionAfter/0/0", "C/DeletionAfter/1/2" },
                Rows("RecordSubType IN ('OpeningReading', 'ClosingReading', 'DeletionBefore', 'DeletionAfter')"));
        }

        [Fact]
        public void RefundCheck_IsReversedOnlyWhenItsStatusMarksAnOverring()
        {
            Check(201, 1, -10m);
            // 1 << 28 is 268435456. Both checks have amount -10, but only this one's status has
            // the bit set, and its header count is expected as -1 against 0 for check 201.
            Check(202, 1, -10m, 1 << 28);

            Import();

            Assert.Equal("H/Sales/0/-10", Rows("TransactionID = @p0", 201L)[0]);
            Assert.Equal("H/Sales/-1/-10", Rows("TransactionID = @p0", 202L)[0]);
        }
    }
}
