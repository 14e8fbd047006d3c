/*
 * Feeds comma-separated export records, one per line and each ending in a semicolon, through the
 * import. It then checks the rows in tbSalesMain and whether the file lands in Archive or Errors.
 * Record builds a 60-field line from a fixed site, batch, date and type plus index-value pairs,
 * and Header, Item and Tender fill a ticket's fields. Run writes the file, imports it under a
 * fresh entity id taken from the static counter, and reads back that entity's rows. The counter
 * gives each run its own entity because the fixture's database is shared across tests.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using Brinofen.Configuration;
using Brinofen.POS.Retalix;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.RetalixImportJob
{
    /// <summary>
    /// 044: the Retalix import as the core runs it (RetalixImportConfiguration.Import = new RetalixPOS();
    /// ProcessData(entity)) on a *.dat export in its folder, into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class RetalixImportJobTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// Per-instance folder; xUnit makes one instance per test.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "retalix044_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Static, so the count keeps rising across test instances. Run and one test increment it,
        /// and another test reuses its current value.
        /// </summary>
        private static int _entity = 440;

        public RetalixImportJobTests()
        {
            Directory.CreateDirectory(_folder);
            RetalixConfiguration.RetalixFilePath = _folder;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>One record: site 1, batch 77 of 05/06/2024, the record type, then (index, value) pairs; other fields empty.</summary>
        private static string Record(int type, params object[] fields)
        {
            // Sixty slots stay null until set, so unset fields join as empty strings.
            var line = new string[60];
            line[0] = "1"; line[1] = "77"; line[2] = "05/06/2024"; line[3] = type.ToString();
            // Arguments come in pairs of an int index and its value, so Record(74, 4, 9) puts 9 in
            // field 4 and leaves every field after the fixed four empty. An odd count would index
            // past the end.
            for (int i = 0; i < fields.Length; i += 2)
                line[(int)fields[i]] = fields[i + 1].ToString();
            return string.Join(",", line.Select(f => f ?? ""));
        }

        /// <summary>
        /// Field 5 holds the till number, which comes back as the TransactionID. Field 11 is the
        /// status, field 21 the tax and field 22 the total.
        /// </summary>
        private static string Header(int till, int status, string total, string tax) =>
            Record(16, 4, 3, 5, till, 8, "05/06/2024", 10, "12:30", 11, status, 12, "Sale", 15, 7, 16, "Jane", 21, tax, 22, total);

        /// <summary>
        /// Field 14's barcode is read back as the PLU code and field 18 as the count. The stored
        /// amount is field 19 plus field 22, so 10.00 with 0.50 tax reads 10.50.
        /// </summary>
        private static string Item(int till, string barcode, int qty, string amount, string tax) =>
            Record(17, 4, 3, 5, till, 13, 55, 14, barcode, 16, "Coffee", 17, "2.00", 18, qty, 19, amount, 22, tax);

        /// <summary>
        /// The tender name in field 10 comes back as the PLU code, and field 14 as the amount.
        /// </summary>
        private static string Tender(int till, string amount) => Record(20, 4, 3, 5, till, 10, "Cash", 14, amount, 15, 1);

        /// <summary>Writes the file, runs the import, and gives the rows it wrote as RecordType|RecordSubType|PLUCode|PollCount|PollAmount|TransactionID.</summary>
        private string[] Run(params string[] records)
        {
            // Pre-increment gives this run an entity no earlier run used.
            int entity = ++_entity;
            // Records are joined with ";\r\n", and the last one ends the same way.
            File.WriteAllText(Path.Combine(_folder, "export.dat"), string.Join(";\r\n", records) + ";\r\n");
            var configuration = new RetalixImportConfiguration();
            configuration.Import = new RetalixPOS();
            // The import is given only the entity; it finds the file in the configured folder.
            configuration.Import.ProcessData(entity);

            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                var command = new SqlCommand("SELECT RecordType, RecordSubType, PLUCode, PollCount, PollAmount, TransactionID, PollDate FROM tbSalesMain WHERE EntityID = @e ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@e", entity);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format("{0}|{1}|{2}|{3}|{4:0.00}|{5}", reader[0], reader[1], reader[2], reader[3], reader.GetDecimal(4), reader[5]));
            }
            return rows.ToArray();
        }

        /// <summary>
        /// True only when the subfolder exists and holds exactly one export.dat anywhere beneath
        /// it.
        /// </summary>
        private bool Archived(string folder) => Directory.Exists(Path.Combine(_folder, folder))
            && Directory.GetFiles(Path.Combine(_folder, folder), "export.dat", SearchOption.AllDirectories).Length == 1;

        [Fact]
        public void DatFile_WritesEachTicketAndPumpReading_AndIsArchived()
        {
            // Two tickets, a type 19 record inside the first ticket, a type 74 record and a type
            // 12 pump reading; the 19 and 74 records add no rows.
            var rows = Run(
                Header(101, 1, "10.50", "0.50"), Item(101, "5012345", 2, "10.00", "0.50"),
                Record(19, 4, 3, 5, 101, 8, "10.50"), Tender(101, "10.50"),
                Header(102, 1, "4.20", "0.20"), Item(102, "5099999", 1, "4.00", "0.20"), Tender(102, "4.20"),
                Record(74, 4, 9),
                Record(12, 4, 3, 5, 7, 6, 2, 7, "1500.5", 15, "2000.75"));

            // Each ticket gives header, tax, item and payment. The pump reading's id is the record
            // type followed by fields 4, 5 and 6, each padded to two digits, so 12, 03, 07, 02
            // give 12030702. Field 7 becomes the count and field 15 the amount.
            Assert.Equal(new[]
            {
                "H||Sale|1|10.50|101", "F|Tax|Sale|1|0.50|101", "I||5012345|2|10.50|101", "F|Payment|Cash|1|10.50|101",
                "H||Sale|1|4.20|102", "F|Tax|Sale|1|0.20|102", "I||5099999|1|4.20|102", "F|Payment|Cash|1|4.20|102",
                "H|||0|0.00|12030702", "FUEL|MeterReading||1500.5|2000.75|12030702",
            }, rows);
            Assert.True(Archived("Archive"));
        }

        [Fact]
        public void PumpReadingOfAFiveDigitShift_IsWritten_AndTheFileArchived()
        {
            // With 12345 in field 4, the id becomes 12, 12345, 07, 02, that is 12123450702, so the
            // field keeps all its digits.
            var rows = Run(Record(12, 4, 12345, 5, 7, 6, 2, 7, "1500.5", 15, "2000.75"));

            Assert.Equal(new[] { "H|||0|0.00|12123450702", "FUEL|MeterReading||1500.5|2000.75|12123450702" }, rows);
            Assert.True(Archived("Archive"));
        }

        [Fact]
        public void TankDipOfASevenDigitShift_IsWritten()
        {
            // A type 13 tank dip has no field 6, so its id is 13, 1234567, 05, giving 13123456705;
            // field 27 supplies both count and amount.
            var rows = Run(Record(13, 4, 1234567, 5, 5, 27, "800.5"));

            Assert.Equal(new[] { "H|||0|0.00|13123456705", "FUEL|TankDip||800.5|800.50|13123456705" }, rows);
        }

        [Fact]
        public void RefundTicket_ReversesItemAndTenderQuantities()
        {
            // The same ticket shape with status 4 on the header.
            var rows = Run(Header(201, 4, "4.20", "0.20"), Item(201, "5099999", 1, "4.00", "0.20"), Tender(201, "4.20"));

            // The header carries zero and a Refund row takes the total; item and tender counts
            // turn negative while amounts stay positive.
            Assert.Equal(new[] { "H||Sale|0|0.00|201", "F|Refund|Sale|1|4.20|201", "I||5099999|-1|4.20|201", "F|Payment|Cash|-1|4.20|201" }, rows);
        }

        [Fact]
        public void SameTicketSentTwice_IsWrittenOnce()
        {
            Run(Header(301, 1, "4.20", "0.20"), Tender(301, "4.20"));
            // A second file with the same ticket, its records separated by a bare ";" with none at
            // the end, imported under the entity the first run used.
            File.WriteAllText(Path.Combine(_folder, "again.dat"), Header(301, 1, "4.20", "0.20") + ";" + Tender(301, "4.20"));
            new RetalixImportConfiguration { Import = new RetalixPOS() }.Import.ProcessData(_entity);

            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                var command = new SqlCommand("SELECT COUNT(*) FROM tbSalesMain WHERE EntityID = @e", connection);
                command.Parameters.AddWithValue("@e", _entity);
                // The three rows are the first run's header, tax and payment; the repeat adds
                // none.
                Assert.Equal(3, Convert.ToInt32(command.ExecuteScalar()));
            }
        }

        [Fact]
        public void FileEndingWithTheLineSeparator_IsArchived()
        {
            // Records separated by ";" with no line break and a trailing ";".
            File.WriteAllText(Path.Combine(_folder, "export.dat"), Header(501, 1, "4.20", "0.20") + ";" + Tender(501, "4.20") + ";");
            new RetalixImportConfiguration { Import = new RetalixPOS() }.Import.ProcessData(++_entity);

            Assert.True(Archived("Archive"));
        }

        [Fact]
        public void UnknownTicketStatus_SendsFileToErrors_AndSkipsTheLinesAfterIt()
        {
            // Ticket 401 is well formed, 402 has status 99, and 403 follows it.
            var rows = Run(Header(401, 1, "4.20", "0.20"), Tender(401, "4.20"), Header(402, 99, "1.00", "0.00"), Header(403, 1, "2.00", "0.00"));

            // Only ticket 401's rows are written, nothing from 402 or 403.
            Assert.Equal(new[] { "H||Sale|1|4.20|401", "F|Tax|Sale|1|0.20|401", "F|Payment|Cash|1|4.20|401" }, rows);
            // The whole file goes to Errors, not Archive.
            Assert.True(Archived("Errors"));
        }
    }
}
