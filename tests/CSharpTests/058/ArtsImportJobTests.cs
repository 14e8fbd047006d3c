/*
 * Drives the ARTS POSLog import the way the service does: each Drop creates an import
 * configuration and processes the XML files in the folder for entity 5, and the tests then read
 * back the sales records that were written. The constructor points the static ARTS settings at a
 * fresh temp folder, with delays set to zero and archive compression turned off. Sale builds one
 * tendered transaction with a single item and a cash tender of the same amount, and PosLog wraps
 * transactions in the namespaced root.
 */
using System;
using System.IO;
using System.Linq;
using Brinofen.POS.ARTS;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.ArtsImportJob
{
    /// <summary>
    /// 058: the ARTS import as the core runs it (ArtsImportConfiguration.Import = new ArtsPosImport();
    /// ProcessExportXmlFiles(entity)) on POSLog files in its folder, into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class ArtsImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// The trailing separator stays part of the folder path that is handed to
        /// ARTSConfiguration.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "arts058_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;

        private static string Sale(long number, decimal amount) => $@"<Transaction><RetailStoreID>42</RetailStoreID><WorkstationID>3</WorkstationID><SequenceNumber>{number}</SequenceNumber>
  <BusinessDayDate>2024-05-06</BusinessDayDate><POSLogDateTime>2024-05-06T12:30:15</POSLogDateTime>
  <OperatorID OperatorName=""Jane"" WorkerID=""7"">7</OperatorID><ReceiptNumber>{number}</ReceiptNumber>
  <RetailTransaction TransactionStatus=""Tendered""><TransactionCount>1</TransactionCount>
    <LineItem><SequenceNumber>1</SequenceNumber><Sale><POSIdentity><POSItemID>1234</POSItemID></POSIdentity><Description>Burger</Description>
      <ExtendedAmount>{amount}</ExtendedAmount><Quantity>1</Quantity></Sale></LineItem>
    <LineItem><SequenceNumber>2</SequenceNumber><Tender TenderType=""Cash""><Amount>{amount}</Amount><ReasonCode>CASH</ReasonCode></Tender></LineItem>
    <Total TotalType=""TransactionGrandAmount"">{amount}</Total><Foodservice DestinationType=""EatIn"" />
    <Brinofen:POSServiceType>CARRY OUT</Brinofen:POSServiceType>
  </RetailTransaction></Transaction>";

        public ArtsImportJobTests()
        {
            Directory.CreateDirectory(_folder);
            // These settings are static, so each test instance points them at its own folder
            // before any import runs.
            ARTSConfiguration.ARTSXMLFilePath = _folder;
            ARTSConfiguration.ARTSFileProcessDelay = 0;
            ARTSConfiguration.ARTSTransactionProcessDelay = 0;
            ARTSConfiguration.ARTSDBProcessDelay = 0;
            ARTSConfiguration.ARTSCompressArchiveTLD = false;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private void Drop(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            var configuration = new ArtsImportConfiguration();
            configuration.Import = new ArtsPosImport();
            // Each Drop writes one file and then runs a full pass over the folder, so the second
            // Drop also sees anything the first one left behind.
            configuration.Import.ProcessExportXmlFiles(5);
        }

        private static string PosLog(params string[] transactions) =>
            "<POSLog xmlns=\"http://www.nrf-arts.org/IXRetail/namespace/\" xmlns:Brinofen=\"MxExtensions\">" + string.Concat(transactions) + "</POSLog>";

        [Fact]
        public void PosLogFile_WritesEachTransactionOnce_WithTheConfiguredServiceTypeMapping_AndIsArchived()
        {
            Drop("ARTS_O1.xml", PosLog(Sale(1001, 4.90m), Sale(1002, 7.25m)));
            // The second file repeats sequence 1001; the test expects both files archived but 1001
            // written only once.
            Drop("ARTS_O2.xml", PosLog(Sale(1001, 4.90m)));

            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*.xml", SearchOption.AllDirectories).Length);
            var day = new DateTime(2024, 5, 6);
            // The lookup uses entity 5, the business day, workstation 3 and the sequence number.
            var first = SalesMainService.GetTransactionRecords(5, day, 3, 1001, 0);
            // Exactly three records, in this order, so the second file added nothing for 1001.
            Assert.Equal(new[] { "H", "I", "F" }, first.Select(r => r.RecordType));
            Assert.Equal(4.90m, first[0].PollAmount);
            // CARRY OUT maps to TakeOut (0) through ARTSServiceTypeMappings' default; unmapped it would stay EatIn (3).
            Assert.Equal(0, first[0].Flag);
            Assert.Equal(7.25m, SalesMainService.GetTransactionRecords(5, day, 3, 1002, 0)[0].PollAmount);
        }

        [Fact]
        public void MalformedFile_GoesToError_AndWritesNothing()
        {
            // A truncated document must be moved under Error, and no Archive folder may be
            // created.
            Drop("ARTS_Obad.xml", "<POSLog><Transaction>");

            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "ARTS_Obad.xml", SearchOption.AllDirectories));
            Assert.False(Directory.Exists(Path.Combine(_folder, "Archive")));
        }
    }
}
