/*
 * Runs the POSixml import end to end and checks the results. Each test writes an export XML file
 * into its own temporary folder, runs one import pass over that folder, then checks where the file
 * was moved and what the shared LiveLink database fixture holds. The configuration is static, so
 * the constructor sets it for every test before any pass runs.
 */
using System;
using System.IO;
using System.Linq;
using Brinofen.POS.Common;
using Brinofen.POS.POSixml;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.POSixmlJob
{
    /// <summary>
    /// 016: the POSixml import as the core runs it (POSixmlImportConfiguration.Import =
    /// new POSixmlImport(); ProcessExportXmlFiles()) on export files in its folder, into
    /// tbSalesMain through the SQL Server stand-in.
    /// </summary>
    public class POSixmlImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        /// <summary>
        /// xUnit builds this class again for each test, so every test gets a new folder. Dispose
        /// deletes that folder together with everything moved beneath it.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "posixml016_" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Builds one check whose item costs price and whose tax is 1, so AMOUNT, CheckSum and the
        /// payment are all price + 1. With price 10, the stored header amount is 11.
        /// </summary>
        private static string Export(string check, decimal price) => $@"<?xml version=""1.0""?>
<Sales><StoreData><STORE>101</STORE><Date><Proc_Date>2024-03-05</Proc_Date>
  <Control CheckSum=""{price + 1}"" CheckCount=""1"" EOD=""false"" AllDayCheckCount=""1"" />
  <Transact><TRANS_NO>12</TRANS_NO><Check><CHECK_NO>{check}</CHECK_NO><START_TIME>1435</START_TIME><COSTCENTER>1</COSTCENTER><SERVER_NO>5</SERVER_NO>
    <AMOUNT>{price + 1}</AMOUNT><TAX_TOTAL>1</TAX_TOTAL>
    <Mainitem><SEQ_MAIN>1</SEQ_MAIN><INV_NUMBER>1001</INV_NUMBER><MULTIPLIER>1</MULTIPLIER><REALPRICE>{price}</REALPRICE></Mainitem>
    <Taxes><TAX_NO>0</TAX_NO><TOTAL_TAX>1</TOTAL_TAX></Taxes>
    <Payment><CASHIER>5</CASHIER><Payitem><PAY_TYPE>1</PAY_TYPE><AMOUNT>{price + 1}</AMOUNT></Payitem></Payment>
  </Check></Transact></Date></StoreData></Sales>";

        public POSixmlImportJobTests()
        {
            Directory.CreateDirectory(_folder);
            LiveLinkConfiguration.POSType = "POSixml";
            LiveLinkConfiguration.Use_ODBC_DB_Connect = true;
            LiveLinkConfiguration.StoreID = 7;
            POSixmlConfiguration.POSixmlFilePath = _folder;
            POSixmlConfiguration.POSixmlFileProcessDelay = 0;
            POSixmlConfiguration.POSixmlDBProcessDelay = 0;
            POSixmlConfiguration.POSixmlCompressArchiveTLD = false;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>
        /// Each call is a complete pass with new import objects. In the first test, b.xml therefore
        /// exists only for the second pass, after a.xml's pass has finished.
        /// </summary>
        private void Drop(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            var configuration = new POSixmlImportConfiguration();
            configuration.Import = new POSixmlImport();
            configuration.Import.ProcessExportXmlFiles();
        }

        [Fact]
        public void ExportFile_IsStoredAsVersion0_AndArchived_ThenAResentCheckIsReversedBeforeItsNextVersion()
        {
            Drop("a.xml", Export("345", 10m));
            Drop("b.xml", Export("345", 12m));

            // Both passes archive their file, each under Archive or a folder below it.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*.xml", SearchOption.AllDirectories).Length);
            var first = SalesMainService.GetTransactionRecords(7, Day, 5, 1200345, 0);
            Assert.Equal("H", first[0].RecordType);
            Assert.Equal(11m, first[0].PollAmount);
            // Resending check 345 with price 12 first writes version 1, which holds the reversal
            // of version 0's header (-11). Version 2 then carries the new amount, 12 + 1 = 13.
            Assert.Equal(new[] { -11m }, SalesMainService.GetTransactionRecords(7, Day, 5, 1200345, 1).Where(s => s.RecordType == "H").Select(s => s.PollAmount));
            Assert.Equal(13m, SalesMainService.GetTransactionRecords(7, Day, 5, 1200345, 2)[0].PollAmount);
        }

        [Fact]
        public void MalformedFile_GoesToError_AndWritesNothing()
        {
            Drop("bad.xml", "<Sales><StoreData>");

            // A file cut off after its opening tags cannot be parsed. It is moved under Error, and
            // no Archive folder is ever created.
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "bad.xml", SearchOption.AllDirectories));
            Assert.False(Directory.Exists(Path.Combine(_folder, "Archive")));
        }
    }
}
