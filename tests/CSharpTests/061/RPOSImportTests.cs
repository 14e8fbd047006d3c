/*
 * Runs the sales-export import on transaction, summary, speed-of-service and end-of-day XML files.
 * Each test writes files into a temp folder owned by the test instance, runs ProcessData once
 * through Poll, and reads tbSalesMain rows back as space-joined strings. Batch, Sale, Detail, Item
 * and Tender build a transaction batch from nested pieces: each detail wraps one item, tax or
 * tender group under a sequence number. The constructor turns off subfolders, history, compression
 * and every delay, and leaves tbStoreInfo holding only store 7. The database is shared by the
 * class, so each test keeps apart through its own transaction or cashier IDs.
 */
using System;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Brinofen.Configuration;
using Brinofen.LiveLink.Interface;
using Brinofen.POS.RPOS;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.RPOS
{
    /// <summary>
    /// 061: the Radiant RPOS import as the core's poll runs it (RPOSImportConfiguration.Import =
    /// new RadiantRPOS(); ProcessData()) on export files in its folder, into tbSalesMain through
    /// the SQL Server stand-in.
    /// </summary>
    public class RPOSImportTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// The same date as BusinessDate in every export. It is passed to GetTransactionRecords to
        /// find stored rows.
        /// </summary>
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "rpos061_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        /// <summary>
        /// The EndDateTime minute is the last digit of the ID, so 8001 ends at 12:01:00 and 8002 at
        /// 12:02:00. Workstation 3, cashier 51, shift 2 and the totals of 5.00 debit and 0.40 tax
        /// are fixed whatever the details hold.
        /// </summary>
        private static string Sale(long id, string type, string detail) => $@"
  <ActiveStore_SalesTransaction_1.70.rad.06><TransactionID>{id}</TransactionID><WorkstationID>3</WorkstationID><BusinessDate>2024-03-05</BusinessDate>
    <TransactionType>{type}</TransactionType><StartDateTime>2024-03-05T12:00:00</StartDateTime><EndDateTime>2024-03-05T12:0{id % 10}:00</EndDateTime>
    <CashierID>51</CashierID><CancelFlag>0</CancelFlag><TrainingModeFlag>0</TrainingModeFlag><DestinationID>0</DestinationID><ShiftNumber>2</ShiftNumber>
    <Total><TotalType>Debit</TotalType><TotalAmount>5.00</TotalAmount></Total><Total><TotalType>Tax</TotalType><TotalAmount>0.40</TotalAmount></Total>{detail}
  </ActiveStore_SalesTransaction_1.70.rad.06>";

        private static string Detail(int sequence, string group) => $@"
    <TransactionDetail><SequenceNumber>{sequence}</SequenceNumber><DetailCancelFlag>0</DetailCancelFlag><TransactionDetailGroup>{group}</TransactionDetailGroup></TransactionDetail>";

        /// <summary>
        /// Interpolating a decimal uses the current culture. That is why the de-DE test builds its
        /// export before switching culture, since otherwise the file itself would hold comma
        /// decimals. A decimal keeps its scale, so 5.00m is written as "5.00".
        /// </summary>
        private static string Item(string id, decimal amount) => $"<Item><EventId>10109</EventId><ItemID>{id}</ItemID><ModifiedItemID>{id}</ModifiedItemID><ExtendedAmount>{amount}</ExtendedAmount><ExtendedQuantity>1</ExtendedQuantity><ItemType>1</ItemType></Item>";

        private static string Tender(decimal amount) => $"<Tender><EventId>10904</EventId><TenderID>1</TenderID><Amount>{amount}</Amount></Tender>";

        /// <summary>
        /// Every sale in the batch shares the single CreationTimestamp on the root element.
        /// </summary>
        private static string Batch(params string[] sales) => "<LHTranBatch CreationTimestamp=\"2024-03-05T14:00:00\">" + string.Concat(sales) + "</LHTranBatch>";

        public RPOSImportTests()
        {
            Directory.CreateDirectory(_folder);
            RPOSConfiguration.RPOSFilePath = _folder;
            RPOSConfiguration.RPOSProcessFilesInSubfolder = false;
            RPOSConfiguration.RPOSHistoricalDaysToProcess = 0;
            RPOSConfiguration.RPOSCompressArchiveFile = false;
            RPOSConfiguration.RPOSFileProcessDelay = 0;
            RPOSConfiguration.RPOSTransactionProcessDelay = 0;
            RPOSConfiguration.RPOSDBProcessDelay = 0;
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // Run before each test so that exactly one store row, with ID 7, exists.
                new SqlCommand("DELETE FROM tbStoreInfo; INSERT INTO tbStoreInfo (StoreID) VALUES (7)", connection).ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>
        /// The single ProcessData run also picks up files that a test wrote earlier without
        /// polling, as the split-summary and end-of-day tests rely on.
        /// </summary>
        private void Poll(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            var configuration = new RPOSImportConfiguration();
            // Checks that a fresh configuration reports the RPOS import type before the import
            // object is set.
            Assert.Equal(LiveLinkImportType.RPOS, configuration.ImportType);
            configuration.Import = new RadiantRPOS();
            configuration.Import.ProcessData();
        }

        /// <summary>
        /// The where clause is pasted straight into the query. Rows read "RecordType RecordSubType
        /// ClerkName PLUCode Amount", so an empty PLU leaves two spaces, as in "H RegularSales New
        /// Cashier 51  5.00".
        /// </summary>
        private static string[] Rows(string where)
        {
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                var reader = new SqlCommand("SELECT RecordType, RecordSubType, ClerkName, PLUCode, PollAmount FROM tbSalesMain WHERE " + where + " ORDER BY SalesMainID", connection).ExecuteReader();
                var rows = new System.Collections.Generic.List<string>();
                while (reader.Read())
                    rows.Add($"{reader[0]} {reader[1]} {reader[2]} {reader[3]} {reader.GetDecimal(4):0.00}");
                return rows.ToArray();
            }
        }

        [Fact]
        public void TranToEI_WritesEachSaleWithItsItemsTaxAndTender_OnceOnly_AndArchivesTheFile()
        {
            string export = Batch(
                Sale(8001, "10190", Detail(1, Item("2001", 5.00m)) + Detail(2, "<Tax><EventId>10901</EventId><TaxID>1000419</TaxID><TaxAmount>0.40</TaxAmount></Tax>") + Detail(3, Tender(5.40m))),
                Sale(8002, "10190", Detail(1, Item("2002", 3.00m)) + Detail(2, Item("2003", 2.00m)) + Detail(3, Tender(5.40m))));
            // The same export is polled twice under different names.
            Poll("TranToEI_1.xml", export);
            Poll("TranToEI_2.xml", export);

            // Both copies are archived.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "TranToEI_*.xml", SearchOption.AllDirectories).Length);
            // The full-list match shows that transaction 8001 was written only once. Cashier 51
            // appears as "New Cashier 51" because no summary named them. The tender is stored
            // negative (-5.40), and the C row's 2.00 equals ShiftNumber 2.
            Assert.Equal(new[] { "H RegularSales New Cashier 51  5.00", "C CashierShiftNumber New Cashier 51  2.00", "I SimpleItem New Cashier 51 2001 5.00",
                "I StoreLevelSaleTax New Cashier 51 Sales Tax 0.40", "I CashTender New Cashier 51 1>><<Cash -5.40" }, Rows("TransactionID = 8001"));
            // The third argument, 3, matches the WorkstationID in the export. Both items of the
            // second sale are expected in detail order.
            Assert.Equal(new[] { "2002", "2003" }, SalesMainService.GetTransactionRecords(7, Day, 3, 8002, 0).Where(s => s.RecordSubType == "SimpleItem").Select(s => s.PLUCode));
        }

        [Fact]
        public void UnreadableTranToEI_GoesToError_AndWritesNothing()
        {
            // Removing the closing root tag makes the batch unparseable.
            Poll("TranToEI_3.xml", Batch(Sale(8301, "10190", Detail(1, Item("2001", 5.00m)))).Replace("</LHTranBatch>", ""));

            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "TranToEI_3.xml", SearchOption.AllDirectories));
            Assert.Empty(Rows("TransactionID = 8301"));
        }

        [Fact]
        public void SumToThirdParty_OpensTheShift_AndNamesTheCashierAndTenderOfLaterSales()
        {
            // The summary names operator 52, maps payment method 9 to the description "Drawer
            // Cash" and opens shift 2 for that operator.
            Poll("SumToThirdParty_1.xml", @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:00"">
  <ActiveOperator><OperatorId>52</OperatorId><OperatorLastName>Lee</OperatorLastName><OperatorFirstName>Ann</OperatorFirstName></ActiveOperator>
  <MoniesByMopEmployeeShift><BusinessDate>2024-03-05</BusinessDate><OperatorId>52</OperatorId><ShiftId>2</ShiftId><MopId>9</MopId><MopType>Cash</MopType><MopDescription>Drawer Cash</MopDescription></MoniesByMopEmployeeShift>
  <OperStatsByEmployeeShift><BusinessDate>2024-03-05</BusinessDate><OperatorId>52</OperatorId><OperatorLastName>Lee</OperatorLastName><OperatorFirstName>Ann</OperatorFirstName><ShiftId>2</ShiftId>
    <ShiftOpenTime>2024-03-05T08:00:00</ShiftOpenTime><ShiftStatus>Open</ShiftStatus></OperStatsByEmployeeShift></RadiantDocument>");
            // Cashier 52 pays with tender 9, which only the summary describes.
            Poll("TranToEI_4.xml", Batch(Sale(8401, "10190", Detail(1, Item("2001", 5.00m)) + Detail(2, "<Tender><EventId>10904</EventId><TenderID>9</TenderID><Amount>5.00</Amount></Tender>")).Replace("<CashierID>51</CashierID>", "<CashierID>52</CashierID>")));

            // The shift rows are written with negative TransactionIDs, which the filter selects.
            // The clerk name is the first name followed by the last name from the summary.
            Assert.Equal(new[] { "H Header Ann Lee CashierOpened 0.00", "NonAdd ShiftStarted Ann Lee ShiftStarted 2.00", "NonAdd CashierOpened Ann Lee OPShift_CashierOpened 0.00" }, Rows("ClerkID = 52 AND TransactionID < 0"));
            // The last row of the sale is its tender, named with the summary's MopDescription
            // instead of "Cash".
            Assert.Equal("I CashTender Ann Lee 9>><<Drawer Cash -5.00", Rows("TransactionID = 8401").Last());
        }

        [Fact]
        public void TranToEI_OnACommaDecimalMachine_ReadsTheDotDecimalsOfTheExport()
        {
            // Built before the culture switch so that the file holds dot decimals.
            string export = Batch(Sale(8701, "10190", Detail(1, Item("2001", 5.00m)) + Detail(2, "<Tax><EventId>10901</EventId><TaxID>1000419</TaxID><TaxAmount>0.40</TaxAmount></Tax>") + Detail(3, Tender(5.40m))));
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                Poll("TranToEI_7.xml", export);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
            }

            // The expected rows are the same as in the first test, so the comma culture changed
            // nothing that was read.
            Assert.Equal(new[] { "H RegularSales New Cashier 51  5.00", "C CashierShiftNumber New Cashier 51  2.00", "I SimpleItem New Cashier 51 2001 5.00",
                "I StoreLevelSaleTax New Cashier 51 Sales Tax 0.40", "I CashTender New Cashier 51 1>><<Cash -5.40" }, Rows("TransactionID = 8701"));
        }

        [Fact]
        public void SumToThirdParty_SplitIntoNumberedParts_IsMergedAndProcessed()
        {
            // Part 2 of 2 is placed without polling. Part 1, written by Poll, arrives second.
            File.WriteAllText(Path.Combine(_folder, "SumToThirdParty_1_7_20240305_0002of0002.xml"), @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:00"">
  <ActiveOperator><OperatorId>55</OperatorId><OperatorLastName>Kim</OperatorLastName><OperatorFirstName>Bo</OperatorFirstName></ActiveOperator></RadiantDocument>");
            Poll("SumToThirdParty_1_7_20240305_0001of0002.xml", @"<RadiantDocument CreationTimestamp=""2024-03-05T14:00:00"">
  <OperStatsByEmployeeShift><BusinessDate>2024-03-05</BusinessDate><OperatorId>55</OperatorId><OperatorLastName>Kim</OperatorLastName><OperatorFirstName>Bo</OperatorFirstName><ShiftId>2</ShiftId>
    <ShiftOpenTime>2024-03-05T08:00:00</ShiftOpenTime><ShiftStatus>Open</ShiftStatus></OperStatsByEmployeeShift></RadiantDocument>");

            // Only the top folder is searched: no part is left behind there after the merge.
            Assert.Empty(Directory.GetFiles(_folder, "SumToThirdParty_*"));
            // The merged parts give the same three shift rows that a single summary file gives.
            Assert.Equal(new[] { "H Header Bo Kim CashierOpened 0.00", "NonAdd ShiftStarted Bo Kim ShiftStarted 2.00", "NonAdd CashierOpened Bo Kim OPShift_CashierOpened 0.00" }, Rows("ClerkID = 55 AND TransactionID < 0"));
        }

        [Fact]
        public void SOSAndEODExports_WriteTheOrderTimes_AndOpenAndCloseTheDay()
        {
            // Written without polling, so the speed-of-service poll picks it up as well. It holds
            // one start-of-day and one end-of-day status for the business day.
            File.WriteAllText(Path.Combine(_folder, "EODToEI_1.xml"), @"<RadiantDocument><BUStatus><BusinessDate>2024-03-05</BusinessDate><StatusCode>SOD</StatusCode><Timestamp>2024-03-05T06:00:00</Timestamp></BUStatus>
  <BUStatus><BusinessDate>2024-03-05</BusinessDate><StatusCode>EOD</StatusCode><Timestamp>2024-03-05T23:00:00</Timestamp></BUStatus></RadiantDocument>");
            Poll("SOSToThirdParty_1.xml", @"<RadiantDocument><SpeedOfService><BusinessDate>2024-03-05</BusinessDate><TranSequenceNumber>8501</TranSequenceNumber><OperatorId>53</OperatorId>
  <TranStartTime>2024-03-05T12:00:00</TranStartTime><TranPayTime>2024-03-05T12:01:30</TranPayTime></SpeedOfService></RadiantDocument>");

            // FirstItem and AmountTender carry the start and pay timestamps in PLUCode, each with
            // a 0.00 amount.
            Assert.Equal(new[] { "H SpeedOfService New Cashier 53 AllNotUsed 0.00", "I FirstItem New Cashier 53 2024-03-05 12:00:00 0.00", "I AmountTender New Cashier 53 2024-03-05 12:01:30 0.00" }, Rows("TransactionID = 8501"));
            // Each day status is expected twice: as a C row under its code and as an H row named
            // StartOfDay or DayEnd.
            Assert.Equal(new[] { "C SOD   0.00", "C EOD   0.00" }, Rows("RecordType = 'C' AND RecordSubType IN ('SOD', 'EOD')"));
            Assert.Equal(new[] { "H StartOfDay   0.00", "H DayEnd   0.00" }, Rows("RecordType = 'H' AND SubTypeDescription IN ('SOD', 'EOD')"));
        }

        [Fact]
        public void DrawerEvents_BookAPickUpAsPaidOut_AndALoanAsPaidIn()
        {
            // The pick-up tender is -20.00 and the loan tender is 50.00, both in one batch.
            Poll("TranToEI_6.xml", Batch(Sale(8601, "10197", Detail(1, Tender(-20.00m))), Sale(8602, "10200", Detail(1, Tender(50.00m)))));

            // The pick-up is stored as PaidOut with its sign flipped to 20.00, while the loan
            // keeps its 50.00 as PaidIn.
            Assert.Equal(new[] { "I PaidOut New Cashier 51 1>><<Cash 20.00" }, Rows("TransactionID = 8601 AND RecordType = 'I'"));
            Assert.Equal(new[] { "I PaidIn New Cashier 51 1>><<Cash 50.00" }, Rows("TransactionID = 8602 AND RecordType = 'I'"));
        }

        [Fact]
        public void FinalPickup_WithTheCashierCloseNotTakenFromTheSummary_ClosesTheCashier()
        {
            // The setting is saved so it can be restored afterwards, because it is static and
            // shared with the other tests.
            bool fromSummary = RPOSConfiguration.RPOSCashierCloseFromSumToThirdParty;
            RPOSConfiguration.RPOSCashierCloseFromSumToThirdParty = false;
            try
            {
                Poll("TranToEI_8.xml", Batch(Sale(8801, "10337", Detail(1, Tender(-20.00m)))));
            }
            finally
            {
                RPOSConfiguration.RPOSCashierCloseFromSumToThirdParty = fromSummary;
            }

            // With the close not taken from the summary, this transaction also writes a
            // CashierClose row after the shift-number row.
            Assert.Equal(new[] { "C CashierShiftNumber New Cashier 51  2.00", "C CashierClose New Cashier 51  0.00" }, Rows("TransactionID = 8801 AND RecordType = 'C'"));
        }
    }
}
