/*
 * Builds NAXML journal and movement reports from small string helpers, writes them into one
 * temporary folder, runs the matching import, and reads back the rows stored for the store. The
 * constructor sets the journal and movement paths to that folder and sets the pump test tender
 * code. It then replaces everything in tbStoreInfo with one row whose StoreID is a fresh number
 * from a static counter. The rows are read under EntityID equal to that StoreID. The Event,
 * ItemLine, FuelLine and TenderLine helpers nest inside Journal to make a whole file. RunJournal
 * writes one file and runs the journal import over the folder. The movement test runs the movement
 * import directly.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using Brinofen.Configuration;
using Brinofen.POS.NAXML;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.NAXMLImportJob
{
    /// <summary>
    /// 008: the NAXML import as the core runs it (NAXMLImportConfiguration.Import = new NAXMLPOS(); Process(), and
    /// MovementImport = new NAXMLMovement(); Process()) on journal and movement files in its folders, into
    /// tbSalesMain through the SQL stand-in, for the store in tbStoreInfo.
    /// </summary>
    public class NAXMLImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// The folder is unique to each test instance, so files from one test are never seen by
        /// another.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "naxml008_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The counter is static across instances and is incremented in the constructor, so the
        /// first test's store is 81.
        /// </summary>
        private static int _entity = 80;
        /// <summary>
        /// The store number is used both as tbStoreInfo.StoreID and as the EntityID the rows are
        /// read back under.
        /// </summary>
        private readonly int _store;

        public NAXMLImportJobTests()
        {
            Directory.CreateDirectory(_folder);
            NAXMLConfiguration.NAXMLFilePath = _folder;
            // Journal and movement imports share one folder.
            NAXMLConfiguration.NAXMLMovementFilePath = _folder;
            // Tender rows come out with PLUCode as the code, a dash and the subcode: "cash" with
            // an empty subcode becomes "cash-". The configured value uses that form, so a
            // "pumptest" tender with an empty subcode matches it.
            NAXMLConfiguration.NAXMLPumpTestTenderCode = "pumptest-";
            _store = ++_entity;
            // Every existing store row is removed so tbStoreInfo holds exactly this test's store.
            Execute("DELETE FROM tbStoreInfo");
            Execute("INSERT INTO tbStoreInfo (StoreID, RegisterID) VALUES (" + _store + ", 1)");
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>
        /// Opens a connection for a single statement and closes it when done; callers build the SQL
        /// text themselves.
        /// </summary>
        private static void Execute(string sql)
        {
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                new SqlCommand(sql, connection).ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Builds one journal event whose element name is kind, such as SaleEvent or RefundEvent.
        /// The cashier, register, date and time are fixed. lines go in the detail group and gross
        /// and tax in the summary. training defaults to "no"; passing "yes" marks a training sale.
        /// </summary>
        private static string Event(string kind, long id, string lines, string gross, string tax, string training = "no") =>
            $@"<{kind}><TrainingModeFlag value=""{training}""/><CashierID>7</CashierID><RegisterID>2</RegisterID><TransactionID>{id}</TransactionID>
  <EventEndDate>2024-05-06</EventEndDate><EventEndTime>12:30:15</EventEndTime><BusinessDate>2024-05-06</BusinessDate>
  <TransactionDetailGroup>{lines}</TransactionDetailGroup>
  <TransactionSummary><TransactionTotalGrossAmount>{gross}</TransactionTotalGrossAmount><TransactionTotalTaxNetAmount>{tax}</TransactionTotalTaxNetAmount></TransactionSummary></{kind}>";

        /// <summary>
        /// Builds one merchandise line with a fixed description, merchandise code 10 and tax level
        /// 1; code, quantity, amount and tax come from the arguments.
        /// </summary>
        private static string ItemLine(string code, string qty, string amount, string tax) =>
            $@"<TransactionLine><ItemLine><ItemCode><POSCode>{code}</POSCode></ItemCode><Description>Soda</Description><MerchandiseCode>10</MerchandiseCode>
  <SalesQuantity>{qty}</SalesQuantity><SalesAmount>{amount}</SalesAmount><ItemTax><TaxLevelID>1</TaxLevelID><TaxCollectedAmount>{tax}</TaxCollectedAmount></ItemTax></ItemLine></TransactionLine>";

        /// <summary>
        /// Builds one fuel line for grade 1 at position 4; the expected PLUCode FUEL-1 carries that
        /// grade number.
        /// </summary>
        private static string FuelLine(string volume, string amount) =>
            $@"<TransactionLine><FuelLine><FuelGradeID>1</FuelGradeID><FuelPositionID>4</FuelPositionID><Description>Unleaded</Description>
  <SalesQuantity>{volume}</SalesQuantity><SalesAmount>{amount}</SalesAmount></FuelLine></TransactionLine>";

        /// <summary>
        /// Builds one tender line with an empty subcode and no change.
        /// </summary>
        private static string TenderLine(string code, string amount) =>
            $@"<TransactionLine><TenderInfo><Tender><TenderCode>{code}</TenderCode><TenderSubCode/></Tender><TenderAmount>{amount}</TenderAmount><ChangeFlag value=""no""/></TenderInfo></TransactionLine>";

        /// <summary>
        /// Concatenates the events inside one journal report root.
        /// </summary>
        private static string Journal(params string[] events) =>
            "<NAXML-POSJournal version=\"3.4\"><JournalReport>" + string.Concat(events) + "</JournalReport></NAXML-POSJournal>";

        /// <summary>The rows written for the store as RecordType|RecordSubType|PLUCode|PollCount|PollAmount|TransactionID.</summary>
        private string[] Rows()
        {
            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // SalesMainID ordering yields the rows in the order the import wrote them.
                var command = new SqlCommand("SELECT RecordType, RecordSubType, PLUCode, PollCount, PollAmount, TransactionID FROM tbSalesMain WHERE EntityID = @e ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@e", _store);
                // PollAmount is read as a decimal and printed with two decimals, while PollCount
                // is printed as stored, so a fuel volume shows as 10.5.
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format("{0}|{1}|{2}|{3}|{4:0.00}|{5}", reader[0], reader[1], reader[2], reader[3], reader.GetDecimal(4), reader[5]));
            }
            return rows.ToArray();
        }

        /// <summary>
        /// Process handles the folder rather than only this file, so any file already waiting
        /// there, such as a broken one, is handled in the same run.
        /// </summary>
        private void RunJournal(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            var configuration = new NAXMLImportConfiguration();
            configuration.Import = new NAXMLPOS();
            configuration.Import.Process();
        }

        /// <summary>
        /// Returns 0 when the subfolder was never created, and counts matching files at any depth.
        /// </summary>
        private int Files(string folder, string mask) =>
            Directory.Exists(Path.Combine(_folder, folder)) ? Directory.GetFiles(Path.Combine(_folder, folder), mask, SearchOption.AllDirectories).Length : 0;

        [Fact]
        public void JournalFile_WritesEachSale_AndABrokenFileGoesToError()
        {
            // The broken file is written before RunJournal, so the same Process call meets it next
            // to the good file.
            File.WriteAllText(Path.Combine(_folder, "NAXML_bad.xml"), "<NAXML-POSJournal><JournalReport>");
            RunJournal("NAXML_1.xml", Journal(
                Event("SaleEvent", 5001, ItemLine("049000", "2", "3.00", "0.24") + TenderLine("cash", "3.24"), "3.00", "0.24"),
                Event("SaleEvent", 5002, FuelLine("10.5", "36.75") + TenderLine("credit", "36.75"), "36.75", "0")));

            // Each sale writes a header with count 1 and the gross amount, then its item or fuel
            // row, then its tender row. The 0.24 tax does not appear as a row.
            Assert.Equal(new[]
            {
                "H|TransactionHeaderRecord||1|3.00|5001", "I|MerchandiseRecord|049000|2|3.00|5001", "F|Tender|cash-|1|3.24|5001",
                "H|TransactionHeaderRecord||1|36.75|5002", "I|FuelRecord|FUEL-1|10.5|36.75|5002", "F|Tender|credit-|1|36.75|5002",
            }, Rows());
            Assert.Equal(1, Files("Archive", "NAXML_1.xml"));
            // Good files end up under Archive and unreadable ones under Error.
            Assert.Equal(1, Files("Error", "NAXML_bad.xml"));
        }

        [Fact]
        public void RefundNegates_TrainingSaleCountsNothing_PumpTestTenderTurnsFuelIntoATest_AndAResentSaleIsSkipped()
        {
            // The three events cover a refund, a training sale, and a fuel sale paid with both the
            // pump test tender and cash.
            RunJournal("NAXML_2.xml", Journal(
                Event("RefundEvent", 6001, ItemLine("049000", "1", "1.50", "0.12"), "1.50", "0.12"),
                Event("SaleEvent", 6002, ItemLine("049000", "1", "1.50", "0.12"), "1.50", "0.12", "yes"),
                Event("SaleEvent", 6003, FuelLine("2", "7.00") + TenderLine("pumptest", "7.00") + TenderLine("cash", "7.00"), "7.00", "0")));
            // The second file sends refund 6001 again, and the expected rows hold only one set for
            // 6001.
            RunJournal("NAXML_3.xml", Journal(Event("RefundEvent", 6001, ItemLine("049000", "1", "1.50", "0.12"), "1.50", "0.12")));

            // The refund negates both count and amount (-1, -1.50) and adds a TransactionReturn
            // row. The training sale keeps its amount but has count 0 and a TransactionNoSale row.
            // The fuel sale becomes a test header and a FuelPumpTestRecord at 0.00, and neither of
            // its tenders is written.
            Assert.Equal(new[]
            {
                "H|TransactionHeaderRecord||1|-1.50|6001", "F|TransactionReturn||1|-1.50|6001", "I|MerchandiseRecord|049000|-1|-1.50|6001",
                "H|TransactionHeaderRecord||0|1.50|6002", "F|TransactionNoSale||0|1.50|6002",
                "H|TestTransactionHeaderRecord||0|0.00|6003", "FUEL|FuelPumpTestRecord|FUEL-1|2|0.00|6003",
            }, Rows());
        }

        [Fact]
        public void MovementFiles_WriteFuelProductTotalsAndTankDips()
        {
            // The sequence number slot in this template shows up as the TransactionID of the rows
            // each file writes, 71 and 72.
            const string header = "<MovementHeader><ReportSequenceNumber>{0}</ReportSequenceNumber><BusinessDate>2024-05-06</BusinessDate><EndDate>2024-05-06</EndDate><EndTime>23:59:00</EndTime></MovementHeader>";
            // Product 2 has totals at two positions, the second all zero; the expected rows hold
            // one FuelGradeMovement row for it, with 1200.5 and 4000.25.
            File.WriteAllText(Path.Combine(_folder, "FPM1.xml"), "<NAXML-MovementReport><FuelProductMovement>" + string.Format(header, 71) +
                "<FPMDetail><FuelProductID>2</FuelProductID>" +
                "<FPMNonResettableTotals><FuelPositionID>1</FuelPositionID><FuelProductNonResettableVolumeNumber>1200.5</FuelProductNonResettableVolumeNumber><FuelProductNonResettableAmountNumber>4000.25</FuelProductNonResettableAmountNumber></FPMNonResettableTotals>" +
                "<FPMNonResettableTotals><FuelPositionID>2</FuelPositionID><FuelProductNonResettableVolumeNumber>0</FuelProductNonResettableVolumeNumber><FuelProductNonResettableAmountNumber>0</FuelProductNonResettableAmountNumber></FPMNonResettableTotals>" +
                "</FPMDetail></FuelProductMovement></NAXML-MovementReport>");
            // One tank reading for tank 3 holding product 2, with volume 8000 and ullage 2000.
            File.WriteAllText(Path.Combine(_folder, "TPM1.xml"), "<NAXML-MovementReport><TankProductMovement>" + string.Format(header, 72) +
                "<TankProdMovementHeader><ReadingDate>2024-05-06</ReadingDate><ReadingTime>23:00:00</ReadingTime></TankProdMovementHeader>" +
                "<TPMDetail><TankID>3</TankID><FuelProductID>2</FuelProductID><ClosingTemperatureCorrectedVolume>8000</ClosingTemperatureCorrectedVolume><Ullage>2000</Ullage></TPMDetail>" +
                "</TankProductMovement></NAXML-MovementReport>");
            var configuration = new NAXMLImportConfiguration();
            configuration.MovementImport = new NAXMLMovement();
            // Only the movement import runs here, so no journal handling takes part.
            configuration.MovementImport.Process();

            // Each movement file writes a FuelEvent header. In the TankDip row, PollCount holds
            // the volume 8000 and PollAmount the ullage 2000.
            Assert.Equal(new[]
            {
                "H|FuelEvent||0|0.00|71", "FUEL|FuelGradeMovement|2|1200.5|4000.25|71",
                "H|FuelEvent||0|0.00|72", "FUEL|TankDip|2|8000|2000.00|72",
            }, Rows());
            // Both movement files are archived after processing.
            Assert.Equal(2, Files("Archive", "*.xml"));
        }
    }
}
