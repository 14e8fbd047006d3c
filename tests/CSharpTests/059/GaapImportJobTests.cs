/*
 * Runs the GAAP import for one business day against a back-office database that each test instance
 * builds in a temp SQLite file over ODBC, then reads what was written to tbSalesMain for that
 * instance's entity. The constructor creates the back-office tables and seeds one finalized day
 * with a cashier, a cashup, a skim, a sale with a linked modifier line and speed-of-service times,
 * and a void. Run wires a GaapConfiguration, captures the process date it reports and calls
 * Process. Rows renders each written row as a pipe-joined string, so the tests can match whole
 * rows.
 */
using System;
using System.Collections.Generic;
using System.Data.Odbc;
using System.Data.SqlClient;
using System.IO;
using Brinofen.Configuration;
using Brinofen.LiveLink.Interface;
using Brinofen.POS.Gaap;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.GaapImportJob
{
    /// <summary>
    /// 059: the GAAP import as the core runs it (GaapConfiguration.Import = new Gaap(entity, ConnectionString,
    /// ServiceTypeMapping); Process(day)) on a GAAP back-office database (SQLite through unixODBC standing in for
    /// Firebird), into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class GaapImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// Process is called with this moment, and a successful run is expected to report it back
        /// unchanged.
        /// </summary>
        private static readonly DateTime Day = new DateTime(2024, 3, 5, 9, 0, 0);
        /// <summary>
        /// A static counter shared by every instance; each instance takes the next value as its
        /// entity, so rows from different tests stay apart in the shared class fixture database.
        /// </summary>
        private static int _entity = 590;
        private readonly string _file = Path.Combine(Path.GetTempPath(), "gaap059_" + Guid.NewGuid().ToString("N") + ".db");
        private readonly int _entityId = ++_entity;

        public GaapImportJobTests()
        {
            // Execute splits this text on semicolons, so no literal in it may contain one. The
            // day, the shift and the cashup are finalized with T. The first header is an 11.50
            // cash sale whose ORGTRANNUM 41 equals the TRANNUM of the speed-of-service row, and
            // the second header, of type 8, is the void the tests expect.
            Execute(@"CREATE TABLE DAYS (BUSINESSDATE VARCHAR(10), FIRSTSHIFT INTEGER, LASTSHIFT INTEGER, FINALIZED CHAR(1), NODE INTEGER, LOCATION INTEGER, COMPLETE_ON TIMESTAMP);
CREATE TABLE SHIFTS (BUSINESSDATE VARCHAR(10), NODE INTEGER, SHIFTNUMBER INTEGER, FINALIZED CHAR(1));
CREATE TABLE CASHIERS (CASHIERCODE INTEGER, CASHIERNAME VARCHAR(30));
CREATE TABLE SERVICETYPES (SERVICETYPEID INTEGER, SERVICETYPEDESCRIPTION VARCHAR(30));
CREATE TABLE CASHUPS (NODE INTEGER, SHIFTNUMBER INTEGER, TRANTYPE INTEGER, TRANNUM INTEGER, CASHIERCODE INTEGER, CASHUPNUMBER INTEGER, TILLNUM INTEGER,
  STARTTIME TIMESTAMP, ENDTIME TIMESTAMP, AMOUNT NUMERIC(18,2), FIRSTTRANSACTION INTEGER, LASTTRANSACTION INTEGER, FINALIZED CHAR(1));
CREATE TABLE SKIMS (NODE INTEGER, SHIFTNUMBER INTEGER, TRANNUM INTEGER, CASHIERCODE INTEGER, CASHUPNUMBER INTEGER, TILLNUM INTEGER, ""DATETIME"" TIMESTAMP, AMOUNT NUMERIC(18,2));
CREATE TABLE SALESHEADERS (NODE INTEGER, SHIFTNUMBER INTEGER, LOCATION INTEGER, HEADERINDEX INTEGER, HEADERTYPE INTEGER, CASHIERCODE INTEGER, TILLNUM INTEGER, ""DATETIME"" TIMESTAMP,
  TRANTOTAL NUMERIC(18,2), TRANTAX NUMERIC(18,2), SERVICETYPEID INTEGER, NONTURNOVERSALE CHAR(1), COVERS INTEGER, SALEROUNDING NUMERIC(18,2), VOIDTOTAL NUMERIC(18,2),
  GRATUITY NUMERIC(18,2), PAIDOUTAMT NUMERIC(18,2), PAYOUTCODE VARCHAR(10), CASHTENDER NUMERIC(18,2), CARDTENDER NUMERIC(18,2), CHEQUETENDER NUMERIC(18,2),
  TRAVELLERSCHEQ NUMERIC(18,2), ACCOUNTTENDER NUMERIC(18,2), DEBITCARDTENDER NUMERIC(18,2), STAFFMEALTENDER NUMERIC(18,2), VOUCHERTENDER NUMERIC(18,2),
  MISCTENDER NUMERIC(18,2), MISCELLANEOUS2 NUMERIC(18,2), MISCELLANEOUS3 NUMERIC(18,2), MISCELLANEOUS4 NUMERIC(18,2), MISCELLANEOUS5 NUMERIC(18,2),
  MISC1DESCR VARCHAR(20), MISC2DESCR VARCHAR(20), MISC3DESCR VARCHAR(20), MISC4DESCR VARCHAR(20), MISC5DESCR VARCHAR(20), DISCOUNTSGIVEN NUMERIC(18,2),
  CARDTYPE INTEGER, ORGTRANNUM INTEGER, ORGTILLNUM INTEGER, DOCKETNUM VARCHAR(10));
CREATE TABLE SALESLINES (NODE INTEGER, HEADERINDEX INTEGER, LOCATION INTEGER, LINENUM SMALLINT, LINKEDTOLINE SMALLINT, LINETYPE SMALLINT, LINEISCOOKING CHAR(1),
  ITEMCODE VARCHAR(10), ITEMDESCRIPTION VARCHAR(30), ITEMSTATUS SMALLINT, QTYSOLD DOUBLE PRECISION, LINECOST NUMERIC(18,2), LINETOTAL NUMERIC(18,2), LINETAX NUMERIC(18,2),
  LINEEXCL NUMERIC(18,2), TAXDESCRIPTION VARCHAR(10), TAXRATE NUMERIC(18,2), AUTHTYPE1 SMALLINT, AUTHTYPE2 SMALLINT, AUTHTYPE3 SMALLINT, AUTHTYPE4 SMALLINT,
  GPITEM CHAR(1), DISCOUNTS NUMERIC(18,2));
CREATE TABLE SPEEDOFSERVICE (TRANNUM INTEGER, SOSDATE VARCHAR(11), FIRSTORDEREDTIME TIMESTAMP, FIRSTLINETIME TIMESTAMP, LASTORDEREDTIME TIMESTAMP,
  PAYMENTSTARTTIME TIMESTAMP, TRANDONETIME TIMESTAMP, LASTBUMPFROMKDS TIMESTAMP, BUMPFROMPACKER TIMESTAMP, BUMPFROMCONTROLLER TIMESTAMP,
  LASTRECALLEDBUMPTIME TIMESTAMP, LASTRECALLEDTIME TIMESTAMP, LASTPOSPICKUPTIME TIMESTAMP);
INSERT INTO DAYS VALUES ('05.03.2024', 1, 1, 'T', 1, 1, '2024-03-05 23:00:00');
INSERT INTO SHIFTS VALUES ('05.03.2024', 1, 1, 'T');
INSERT INTO CASHIERS VALUES (7, 'Ann');
INSERT INTO SERVICETYPES VALUES (1, 'Eat In');
INSERT INTO CASHUPS VALUES (1, 1, 3, 900, 7, 1, 2, '2024-03-05 10:00:00', '2024-03-05 22:00:00', 150, 1, 2, 'T');
INSERT INTO SKIMS VALUES (1, 1, 901, 7, 1, 2, '2024-03-05 15:00:00', 100);
INSERT INTO SALESHEADERS (NODE, SHIFTNUMBER, LOCATION, HEADERINDEX, HEADERTYPE, CASHIERCODE, TILLNUM, ""DATETIME"", TRANTOTAL, TRANTAX, SERVICETYPEID, NONTURNOVERSALE, COVERS, CASHTENDER, ORGTRANNUM, ORGTILLNUM)
  VALUES (1, 1, 1, 1, 1, 7, 2, '2024-03-05 12:00:00', 11.50, 1.50, 1, 'F', 2, 11.50, 41, 2);
INSERT INTO SALESHEADERS (NODE, SHIFTNUMBER, LOCATION, HEADERINDEX, HEADERTYPE, CASHIERCODE, TILLNUM, ""DATETIME"", TRANTOTAL, TRANTAX, SERVICETYPEID, NONTURNOVERSALE, COVERS, ORGTRANNUM, ORGTILLNUM)
  VALUES (1, 1, 1, 2, 8, 7, 2, '2024-03-05 12:10:00', 4.00, 0.50, 1, 'F', 1, 42, 2);
INSERT INTO SALESLINES VALUES (1, 1, 1, 1, -1, 1, 'F', '0100', 'Burger', 0, 1, 3, 10.00, 1.30, 8.70, 'VAT', 15, 20, 20, 20, 20, 'T', 0);
INSERT INTO SALESLINES VALUES (1, 1, 1, 2, 1, 1, 'T', '0200', 'No onion', 4, 1, 0, 1.50, 0.20, 1.30, 'VAT', 15, 20, 20, 20, 20, 'T', 0);
INSERT INTO SALESLINES VALUES (1, 2, 1, 1, -1, 1, 'F', '0300', 'Cola', 0, 1, 1, 4.00, 0.50, 3.50, 'VAT', 15, 20, 20, 20, 20, 'T', 0);
INSERT INTO SPEEDOFSERVICE (TRANNUM, SOSDATE, FIRSTORDEREDTIME, PAYMENTSTARTTIME) VALUES (41, '05-Mar-2024', '2024-03-05 11:58:00', '2024-03-05 11:59:30');");
        }

        public void Dispose()
        {
            File.Delete(_file);
        }

        /// <summary>
        /// Uses an absolute path to the SQLite ODBC driver; SQLite creates the database file the
        /// first time it is opened.
        /// </summary>
        private string ConnectionString => "Driver=/usr/lib/x86_64-linux-gnu/odbc/libsqlite3odbc.so;Database=" + _file;

        private void Execute(string sql)
        {
            using (var connection = new OdbcConnection(ConnectionString))
            {
                connection.Open();
                // The statements run one by one on the same connection; blank pieces, such as the
                // one after the final semicolon, are skipped.
                foreach (var statement in sql.Split(';'))
                    if (statement.Trim().Length > 0)
                        new OdbcCommand(statement, connection).ExecuteNonQuery();
            }
        }

        /// <summary>Runs the import for the day as ProcessGaap does (by default with the shipped service type mapping); returns the process date it reported, if any.</summary>
        private DateTime? Run(string serviceTypeMapping = null)
        {
            var configuration = new GaapConfiguration { ConnectionString = ConnectionString };
            // A null argument keeps the mapping the configuration starts with, and any other
            // string replaces it.
            configuration.ServiceTypeMapping = serviceTypeMapping ?? configuration.ServiceTypeMapping;
            DateTime? reported = null;
            // The handler keeps the last date reported, so null means no date was reported at all.
            configuration.ProcessDateUpdateEvent += (sender, args) => reported = args.ProcessDate;
            configuration.Import = new Gaap(_entityId, configuration.ConnectionString, configuration.ServiceTypeMapping);
            configuration.Import.Process(Day);
            return reported;
        }

        /// <summary>The rows written for the entity as RecordType|RecordSubType|PLUCode|PollAmount|Synced, in insert order.</summary>
        private List<string> Rows()
        {
            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // The first test compares the first three rows by position, so they must come back
                // in the order they were written.
                var command = new SqlCommand("SELECT RecordType, RecordSubType, PLUCode, PollAmount, Synced FROM tbSalesMain WHERE EntityID = @entity ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@entity", _entityId);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format("{0}|{1}|{2}|{3:0.00}|{4}", reader[0], reader[1], reader[2], reader[3], reader[4]));
            }
            return rows;
        }

        [Fact]
        public void FinalizedDay_WritesCashierSkimSalesVoidAndEndOfDay_ReleasesThemAndReportsTheDay()
        {
            // The day is finalized, so the import must process it fully and report the same moment
            // it was given.
            Assert.Equal(Day, Run());

            var rows = Rows();
            // The first three rows open the cashier's shift, and Synced is 0 on every row checked.
            Assert.Equal(new[] { "H|OperatorEvent||0.00|0", "C|OperatorShift||0.00|0", "C|CashierOpen||0.00|0" }, rows.GetRange(0, 3));
            Assert.Contains("F|DrawerSkim||100.00|0", rows);
            // the sale: header flagged with the mapped service type, its items, cash and tax, speed of service
            Assert.Contains("H|Sales||11.50|0", rows);
            Assert.Contains("F|ServiceType|Eat In|11.50|0", rows);
            Assert.Contains("I||100|8.70|0", rows);
            Assert.Contains("IM||200|1.30|0", rows);
            Assert.Contains("F|CashTender|Cash|11.50|0", rows);
            // OrderStart carries FIRSTORDEREDTIME from the speed-of-service row.
            Assert.Contains("S|OrderStart|2024-03-05 11:58:00|0.00|0", rows);
            // the void: a zero header and its line as a refund
            Assert.Contains("H|Sales||0.00|0", rows);
            // The void's single line of 4.00, item 0300, is written as a refund with PLU 300.
            Assert.Contains("F|RefundCR|300|4.00|0", rows);
            Assert.Contains("C|CashierClose||0.00|0", rows);
            Assert.Contains("C|DayClose||0.00|0", rows);
            // The validation total is 11.50, which counts the sale alone and not the void.
            Assert.Contains("VALIDATION|DayValidate|GrossSalesTotal|11.50|0", rows);
        }

        [Fact]
        public void DayAlreadyClosed_IsNotWrittenAgain()
        {
            Run();
            int count = Rows().Count;

            // A second run over the same day reports no date and adds no rows.
            Assert.Null(Run());
            Assert.Equal(count, Rows().Count);
        }

        [Fact]
        public void ServiceTypeMappingNamingNoServiceType_StopsTheRunBeforeAnyRow()
        {
            // The mapping Dinner=Eat In must make the run report no date and write no row at all.
            Assert.Null(Run("Dinner=Eat In"));
            Assert.Empty(Rows());
        }

        [Fact]
        public void SpeedOfServiceIsFound_UnderANonEnglishCulture()
        {
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            try
            {
                // Under ru-RU, month abbreviations and date order differ, so matching the SOSDATE
                // text to the day must not depend on the current culture; the culture is restored
                // before Rows formats amounts.
                System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("ru-RU");
                Run();
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
            }

            Assert.Contains("S|OrderStart|2024-03-05 11:58:00|0.00|0", Rows());
        }
    }
}
