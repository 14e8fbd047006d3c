/*
 * Runs the Evralin import end to end in a temporary folder and reads back the rows it wrote to
 * tbSalesMain for one entity. The constructor makes a fresh folder and points EvralinConfiguration
 * at it. Each test then places an export file there and calls Run, which drives the import and
 * queries the rows in write order. Dispose deletes the folder along with any Archive or Errors
 * subfolder the import created. Each test takes its own entity number from a shared static
 * counter, so rows other tests leave in the shared database stay out of its query.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Runtime.CompilerServices;
using Brinofen.Configuration;
using Brinofen.POS.Evralin;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.Evralin
{
    /// <summary>
    /// 003: the Evralin import as the core runs it (EvralinImportConfiguration.Import = new EvralinPOS(); DataProcess(entity))
    /// on an Evralin XML export in its folder, into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class EvralinImportTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own folder; the path
        /// ends with a directory separator.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "evralin003_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        /// <summary>
        /// The counter is static so it carries across the per-test instances; each test increments
        /// it before use, so the first test run uses 31 and the next 32.
        /// </summary>
        private static int _entity = 30;

        public EvralinImportTests()
        {
            Directory.CreateDirectory(_folder);
            // The import reads its folder from this static setting, so it must be set before Run
            // is called.
            EvralinConfiguration.EvralinXmlFilePath = _folder;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>
        /// CallerFilePath fills in the path of this source file, so this returns the directory
        /// beside it where evralin.xml is kept.
        /// </summary>
        private static string SourceFolder([CallerFilePath] string path = null) => Path.GetDirectoryName(path);

        /// <summary>Runs the import and gives its rows as RecordType|RecordSubType|TransactionID|ClerkID|PLUCode|PollAmount.</summary>
        private static string[] Run(int entity)
        {
            var configuration = new EvralinImportConfiguration();
            configuration.Import = new EvralinPOS();
            // DataProcess completes before the query below, so every row the import writes is
            // already in the table.
            configuration.Import.DataProcess(entity);

            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // Ordering by SalesMainID returns rows in the order they were written, which the
                // exact-sequence assertion depends on.
                var command = new SqlCommand("SELECT RecordType, RecordSubType, TransactionID, ClerkID, PLUCode, PollAmount FROM tbSalesMain WHERE EntityID = @entity ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@entity", entity);
                // PollAmount is printed with two decimals, so 10.45 stays "10.45" and zero becomes
                // "0.00".
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format("{0}|{1}|{2}|{3}|{4}|{5:0.00}", reader[0], reader[1], reader[2], reader[3], reader[4], reader[5]));
            }
            return rows.ToArray();
        }

        [Fact]
        public void Export_WritesDayOpenOrdersClockAndDrawer_AndIsArchived()
        {
            int entity = ++_entity;
            // The sample is copied under the name day.xml so the Archive check below can match it
            // by the "day*" mask.
            File.Copy(Path.Combine(SourceFolder(), "evralin.xml"), Path.Combine(_folder, "day.xml"));

            var rows = Run(entity);

            // The order of an unknown state (502) writes nothing.
            Assert.Equal(new[] {
                "H||-20240315|0||0.00", "F|StartOfBusiness|-20240315|0|2024-03-15|0.00",
                "H||501|7||10.45", "I||501|7|Burger|7.50", "I||501|7|Cola|2.00", "F|Payment|501|7|Cash|11.45", "F|Tips|501|7||1.00",
                "S|starttime|501|7|2024-03-15 11:58:00|10.45", "S|closetime|501|7|2024-03-15 12:00:00|10.45",
                "F|SubTotal|501|7||9.50", "F|NetTotal|501|7||10.45", "F|Tax|501|7||0.95",
                "T|S|0|7|4|12.50", "T|E|0|7|4|12.50",
                "H|DrawerClose|9001|7||0.00", "F|CashierClose|9001|7||120.00" }, rows);
            // Searching all directories finds the archived file at any depth under Archive.
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Archive"), "day*", SearchOption.AllDirectories));
        }

        [Fact]
        public void FileThatIsNotXml_GoesToErrors_AndWritesNothing()
        {
            int entity = ++_entity;
            // The text stops after the opening tags, so the file is not well-formed XML.
            File.WriteAllText(Path.Combine(_folder, "broken.xml"), "<evralinexport><orders>");

            Assert.Empty(Run(entity));
            // The rejected file is looked for by name at any depth under Errors.
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Errors"), "broken*", SearchOption.AllDirectories));
        }
    }
}
