/*
 * Runs the time punch import end to end on tab-separated files in a temporary folder and reads
 * back the punch rows it wrote to tbSalesMain for one entity. The constructor makes the folder and
 * sets the import's static folder and a per-poll file limit of 5. Each test writes punch files and
 * calls Run, which drives the import and queries the rows in write order. Each line carries a
 * sequence number, a day-month-year date, a time and a clerk number. Each test draws a new entity
 * from a static counter, and Dispose deletes the folder with its Archive and Errors subfolders.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using Brinofen.Configuration;
using Brinofen.POS.TimePunchImport;
using LiveLink.Tests.ServicesLiveLink;
using Xunit;

namespace LiveLink.Tests.TimePunchImport
{
    /// <summary>
    /// 004: the time punch import as the core runs it (TimePunchImportConfiguration.Import = new TimePunchImportPOS();
    /// DataProcess(entity)) on tab-separated punch files in its folder, into tbSalesMain through the SQL stand-in.
    /// </summary>
    public class TimePunchImportTests : IClassFixture<LiveLinkDatabase>, IDisposable
    {
        /// <summary>
        /// A new folder for each test instance keeps files from different tests apart.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "punch004_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        /// <summary>
        /// The counter is static so it survives the per-test instances; it starts at 40, so the
        /// first test uses 41.
        /// </summary>
        private static int _entity = 40;

        public TimePunchImportTests()
        {
            Directory.CreateDirectory(_folder);
            TimePunchConfiguration.TimePunchImportFilePath = _folder;
            // The limit is reset to 5 here because one test lowers it, and the setting is static.
            TimePunchConfiguration.TimePunchImportNumberOfFilesToProcess = 5;
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        /// <summary>Runs the import and gives its rows as RecordType|RecordSubType|ClerkID|PollDate.</summary>
        private string[] Run(int entity)
        {
            var configuration = new TimePunchImportConfiguration();
            configuration.Import = new TimePunchImportPOS();
            // DataProcess finishes before the query, so every row it writes is visible to the
            // reader.
            configuration.Import.DataProcess(entity);

            var rows = new List<string>();
            using (var connection = new SqlConnection(MxAppSettings.ConnectionString))
            {
                connection.Open();
                // SalesMainID ordering gives the write order that the exact-sequence assertion
                // compares.
                var command = new SqlCommand("SELECT RecordType, RecordSubType, ClerkID, PollDate FROM tbSalesMain WHERE EntityID = @entity ORDER BY SalesMainID", connection);
                command.Parameters.AddWithValue("@entity", entity);
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        rows.Add(string.Format("{0}|{1}|{2}|{3}", reader[0], reader[1], reader[2], reader[3]));
            }
            return rows.ToArray();
        }

        /// <summary>
        /// Returns 0 rather than throwing when the import never created the folder, and counts
        /// files at any depth.
        /// </summary>
        private static int Files(string folder) =>
            Directory.Exists(folder) ? Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Length : 0;

        [Fact]
        public void PunchFile_WritesOnePunchRowPerLine_AndIsArchived()
        {
            int entity = ++_entity;
            // The expected rows show clerk 000451234 stored as 1234 and 77 kept as 77, and the
            // first fields 1 to 4 giving subtypes S, B, K and E.
            File.WriteAllText(Path.Combine(_folder, "punches.txt"), string.Join("\r\n",
                "1\t15-03-2024\t08:00:00\t000451234",
                "2\t15-03-2024\t12:30:00\t000451234",
                "3\t15-03-2024\t13:00:00\t77",
                "4\t15-03-2024\t17:05:30\t77"));

            var rows = Run(entity);

            Assert.Equal(new[] {
                "T|S|1234|2024-03-15 08:00:00", "T|B|1234|2024-03-15 12:30:00",
                "T|K|77|2024-03-15 13:00:00", "T|E|77|2024-03-15 17:05:30" }, rows);
            Assert.Equal(1, Files(Path.Combine(_folder, "Archive")));
            // GetFiles without AllDirectories looks only at the top level, so an empty result
            // means the file left the folder rather than staying beside the archive.
            Assert.Empty(Directory.GetFiles(_folder));
        }

        [Fact]
        public void FileWithAnUnreadableDate_GoesToErrors_AndWritesNothing()
        {
            int entity = ++_entity;
            // Only the second line has a date in another form, yet no rows are expected at all, so
            // one unreadable line rejects the whole file.
            File.WriteAllText(Path.Combine(_folder, "bad.txt"), "1\t15-03-2024\t08:00:00\t1234\r\n2\t2024/03/15\t12:00:00\t1234");

            Assert.Empty(Run(entity));
            Assert.Equal(1, Files(Path.Combine(_folder, "Errors")));
        }

        [Fact]
        public void OnlyTheConfiguredNumberOfFiles_IsTakenInOnePoll()
        {
            int entity = ++_entity;
            // This lowers the static limit to one file for this poll only, since the next
            // instance's constructor sets it back to 5.
            TimePunchConfiguration.TimePunchImportNumberOfFilesToProcess = 1;
            File.WriteAllText(Path.Combine(_folder, "a.txt"), "1\t16-03-2024\t08:00:00\t11");
            File.WriteAllText(Path.Combine(_folder, "b.txt"), "1\t16-03-2024\t09:00:00\t22");

            // Only one file is read, so exactly one punch row is written.
            Assert.Single(Run(entity));
            // The other file is left at the top of the folder for a later poll; which of the two
            // is taken is not checked.
            Assert.Single(Directory.GetFiles(_folder));
        }
    }
}
