/*
 * Writes summary response files into a temporary folder, runs the summary import for entity 7 and
 * reads the stored rows for each transaction id and version. Hourly builds an hourly-sales
 * response for one register; its first segment is fixed at 10 and the test chooses the second.
 * Cash is a cash report for one operator session. The constructor sets the import's static folder,
 * compression, delay and earliest-day settings before each test.
 */
using System;
using System.IO;
using System.Linq;
using Brinofen.POS.NewPOSSummary;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.NewPOSSummaryImport
{
    /// <summary>
    /// 045: NewPOS summary responses in the import's folder, run as CompositePOS runs the import
    /// (ProcessData), into summary rows per register.
    /// </summary>
    public class NewPOSSummaryTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "summary045_" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Each segment has one product line whose net amount equals the segment's, with a tax of
        /// 1.
        /// </summary>
        private static string Segment(string id, decimal net) => $@"
      <Sales id=""{id}"" netAmount=""{net}"" productTaxAmount=""1"">
        <Product id=""1001""><OperationType operationType=""SALE""><PMix qtyEatIn=""1"" qtyTakeOut=""1"" netAmount=""{net}"" taxAmount=""1"" netBeforeDiscount=""{net}"" taxBeforeDiscount=""1"" /></OperationType></Product>
      </Sales>";

        /// <summary>
        /// Only the second segment changes between runs, so versioning can be checked segment by
        /// segment.
        /// </summary>
        private static string Hourly(string date, decimal secondSegment) => $@"<Response requestDataType=""HOURLYSALES"" requestDate=""{date}"">
  <POS id=""POS0001"" businessDay=""{date}"" openedDate=""{date} 08:00:00"" status=""CLOSED""><StoreTotal>{Segment("1", 10m)}{Segment("2", secondSegment)}</StoreTotal></POS>
</Response>";

        /// <summary>
        /// Tender 0 has a float of 50 and 300 in the drawer; tender 9 is missing from the tender
        /// table.
        /// </summary>
        private const string Cash = @"<Response requestDataType=""CASH"" requestDate=""20240305"">
  <TenderTable><Tender id=""0"" name=""Cash"" /></TenderTable>
  <POS id=""POS0001"">
    <OperatorSession id=""12"" name=""Ann"" logout=""20240305 17:42:09"" initialGT=""100"" finalGT=""350"">
      <CashDetails><Tenders><Tender id=""0"" initialFloat=""50"" drawerAmount=""300"" /><Tender id=""9"" initialFloat=""0"" drawerAmount=""5"" /></Tenders></CashDetails>
    </OperatorSession>
  </POS>
</Response>";

        public NewPOSSummaryTests()
        {
            Directory.CreateDirectory(_folder);
            NewPOSSummaryConfiguration.NewPOSSummaryXMLFilePath = _folder;
            NewPOSSummaryConfiguration.NewPOSSummaryCompressArchive = false;
            NewPOSSummaryConfiguration.NewPOSSummaryTransactionProcessDelay = 0;
            // Reports for days before this one go to Error.
            NewPOSSummaryConfiguration.NewPOSSummaryDoNotProcessBefore = "2024-01-01";
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private void Run(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            // No file name is passed; the import reads its folder.
            new NewPOSSummary().ProcessData(7);
        }

        private static string[] Rows(long transactionId, int version)
        {
            // "0.##" drops trailing zeros, so 10.00 prints as 10 and -20.00 as -20.
            return SalesMainService.GetTransactionRecords(7, Day, 1, transactionId, version).Select(r => r.RecordType + "/" + r.PollAmount.ToString("0.##")).ToArray();
        }

        [Fact]
        public void HourlySales_WritesEachSegment_AndVersionsOnlyTheSegmentThatChanged()
        {
            Run("h1.xml", Hourly("20240305", 20m));
            // The same day sent again, with segment 2 changed from 20 to 25.
            Run("h2.xml", Hourly("20240305", 25m));

            // Segment 1's rows, under the id ending 11, keep version 0 and get no version 1, since
            // its amounts did not change.
            Assert.Equal(new[] { "H/10", "I/10", "F/1" }, Rows(2024030511, 0));
            Assert.Empty(Rows(2024030511, 1));
            // Segment 2 gets a version 1 that reverses the earlier 20 and its tax of 1, then a
            // version 2 holding the new 25.
            Assert.Equal(new[] { "H/-20", "I/-20", "F/-1" }, Rows(2024030521, 1));
            Assert.Equal(new[] { "H/25", "I/25", "F/1" }, Rows(2024030521, 2));
        }

        [Fact]
        public void CashReport_WritesTheDrawerTendersAndTheCashierClose()
        {
            Run("c.xml", Cash);

            // The drawer row is 300 minus the 50 float, 250; tender 9 adds no row.
            Assert.Equal(new[] { "H/250", "F/250" }, Rows(202403051742121, 0));
            // The cashier close is a separate transaction with zero amounts.
            Assert.Equal(new[] { "H/0", "C/0" }, Rows(20240305174209121, 0));
        }

        [Fact]
        public void ReportBeforeTheFirstDayToProcess_GoesToError()
        {
            // A day before the cutoff set in the constructor.
            Run("old.xml", Hourly("20231231", 20m));

            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "old.xml", SearchOption.AllDirectories));
        }
    }
}
