/*
 * Feeds a Detailed SOS file to the NewPOSSOS import for entity 7, after seeding tbSalesMain with a
 * held sale. It then checks the timing rows added under version -1 and where each file was moved.
 * Every run reads a fresh temporary folder, whose static settings the constructor sets before each
 * test.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Brinofen.BusinessObjects.LiveLink;
using Brinofen.POS.NewPOSSOS;
using Brinofen.Services.LiveLink;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.NewPOSSOSImport
{
    /// <summary>
    /// 025: a Detailed SOS file in the import's folder, run as CompositePOS runs the import
    /// (ProcessData), adds the timing rows (version -1) to a sale already held.
    /// </summary>
    public class NewPOSSOSTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        private static readonly DateTime Day = new DateTime(2024, 3, 5);
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "sos025_" + Guid.NewGuid().ToString("N"));

        /// <summary>
        /// Three order blocks: 501 matches the seeded sale, 777 has no sale, and the third key has
        /// no number after POS0002. Only 501 is expected to get rows.
        /// </summary>
        private const string Sos = @"<DetailedSOS>
  <StoreTotals productionNodeId=""FC"" productionBusinessDate=""20240305"" checkPoint=""1"">
    <ServiceTime orderKey=""POS0002:501"" itemsCount=""3"" untilStore=""20"" untilTotal=""45"" untilPay=""60"" />
  </StoreTotals>
  <StoreTotals productionNodeId=""FC"" productionBusinessDate=""20240305"" checkPoint=""1"">
    <ServiceTime orderKey=""POS0002:777"" itemsCount=""1"" untilPay=""10"" />
  </StoreTotals>
  <StoreTotals productionNodeId=""FC"" productionBusinessDate=""20240305"" checkPoint=""1"">
    <ServiceTime orderKey=""POS0002"" itemsCount=""1"" untilPay=""10"" />
  </StoreTotals>
</DetailedSOS>";

        public NewPOSSOSTests()
        {
            Directory.CreateDirectory(_folder);
            NewPOSSOSConfiguration.NewPOSSOSXMLFilePath = _folder;
            NewPOSSOSConfiguration.NewPOSSOSUseDatedFolder = false;
            NewPOSSOSConfiguration.NewPOSSOSCompressArchive = false;
            NewPOSSOSConfiguration.NewPOSSOSTransactionProcessDelay = 0;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private static Sales Record(string recordType, string subType, string pluCode, int sequenceNo)
        {
            // Both seeded rows share transaction 501, entity 7 and business day Day. subType is
            // passed in two positions.
            return new Sales(0, recordType, 501, subType, 7, 2, "2024-03-05 12:00:00", 1, 9.5m, 3, "Ann", string.Empty, 0, 0, pluCode, sequenceNo, 0, 0, 0m, string.Empty, DateTime.Now, subType, 501, 0, null, 0, Day);
        }

        private void Run(string name, string text)
        {
            File.WriteAllText(Path.Combine(_folder, name), text);
            new NewPOSSOS().ProcessData(7);
        }

        [Fact]
        public void SosFile_AddsTimingRowsToTheHeldSale_Once()
        {
            // The held sale is a header plus an OrderStart row whose PLUCode holds the start time,
            // 12:00:00.
            SalesMainService.Insert(new List<Sales> { Record("H", "Sales", "", 0), Record("S", "OrderStart", "2024-03-05 12:00:00", 1) });

            Run("sos1.xml", Sos);
            // The same content runs twice, yet the row list below shows each timing row only once.
            Run("sos2.xml", Sos);

            var rows = SalesMainService.GetTransactionRecords(7, Day, 0, 501, -1);
            Assert.Equal(new[] { "H/SOS", "S/OrderStart", "Data/SOSInfo", "S/OrderStore", "S/OrderTotal", "S/Tendered" }, rows.Select(r => r.RecordType + "/" + r.RecordSubType));
            // SOSInfo's count of 3 is the itemsCount. Tendered is OrderStart plus untilPay:
            // 12:00:00 + 60 seconds = 12:01:00, and its amount is the 60 itself.
            Assert.Equal(3, rows[2].PollCount);
            Assert.Equal("2024-03-05 12:01:00", rows[5].PLUCode);
            Assert.Equal(60m, rows[5].PollAmount);
            Assert.Equal(-1, SalesMainService.GetLastTransactionVersion(7, Day, 0, 777, null));
            // Both files are archived, the second one even though it added no rows.
            Assert.Equal(2, Directory.GetFiles(Path.Combine(_folder, "Archive"), "*.xml", SearchOption.AllDirectories).Length);
        }

        [Fact]
        public void UnreadableFile_GoesToError()
        {
            // The file breaks off inside StoreTotals, so it cannot be read and is moved under
            // Error.
            Run("broken.xml", "<DetailedSOS><StoreTotals>");

            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Error"), "broken.xml", SearchOption.AllDirectories));
        }
    }
}
