/*
 * Drives the traffic file processor against CSV files in a temporary folder. One test runs the
 * full processing pass and checks only where the file ends up. The others call the private
 * packaging step through reflection, to check the entries built from each row and that one bad row
 * fails the whole file.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Brinofen.BusinessObjects;
using Brinofen.POS.Common;
using Brinofen.TrafficData.AlertSystems;
using Xunit;

namespace LiveLink.Tests.AlertSystems
{
    /// <summary>
    /// 018: the traffic data upload as the core runs it (new AlertSystemsFileProcessor(id, key, entity, service).ProcessTrafficDataFiles()).
    /// The upload compresses through Xceed, whose licence check refuses the placeholder key, so every file ends in Errors;
    /// the entry list built before that step is checked through the processor's own PackageTrafficData.
    /// </summary>
    public class AlertSystemsFileProcessorTests : IDisposable
    {
        /// <summary>
        /// The path ends in a directory separator, the form in which it is handed to the
        /// configuration in the constructor.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "alert018_" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        private readonly AlertSystemsFileProcessor _processor;

        public AlertSystemsFileProcessorTests()
        {
            Directory.CreateDirectory(_folder);
            AlertSystemsConfiguration.AlertSystemsTrafficDataFilePath = _folder;
            _processor = new AlertSystemsFileProcessor("unique", "session", 7, new LiveLinkWebService { Url = "http://127.0.0.1:9/eRetailer.asmx" });
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        private string Write(string name, params string[] lines)
        {
            string path = Path.Combine(_folder, name);
            File.WriteAllText(path, string.Join("\r\n", lines));
            return path;
        }

        private TrafficDataEntryList Package(string path)
        {
            // PackageTrafficData is private, so it is looked up by name among the non-public
            // instance methods and invoked with a FileInfo for the path.
            var method = typeof(AlertSystemsFileProcessor).GetMethod("PackageTrafficData", BindingFlags.Instance | BindingFlags.NonPublic);
            try
            {
                return (TrafficDataEntryList)method.Invoke(_processor, new object[] { new FileInfo(path) });
            }
            catch (TargetInvocationException e)
            {
                // Invoke wraps anything the method throws in TargetInvocationException. Rethrowing
                // the inner exception lets Assert.Throws see the real type, such as
                // FormatException.
                throw e.InnerException;
            }
        }

        [Fact]
        public void TrafficFile_StoppedByTheCompressionLicence_GoesToErrors()
        {
            Write("counts.csv", "Hour,Day,Month,Year,Site,Count,Out,Entity", "9,3,5,2024,A,12,0,101", "10,3,5,2024,A,0,0,101");

            _processor.ProcessTrafficDataFiles();

            // GetFiles with no search option looks only at the top folder, so this checks that the
            // file was moved out of it.
            Assert.Empty(Directory.GetFiles(_folder));
            Assert.Single(Directory.GetFiles(Path.Combine(_folder, "Errors"), "counts*", SearchOption.AllDirectories));
        }

        [Fact]
        public void Rows_BecomeHourlyEntriesOfTheirEntity_AndZeroCountsAreLeftOut()
        {
            var entries = Package(Write("counts.csv", "Hour,Day,Month,Year,Site,Count,Out,Entity",
                "9,3,5,2024,A,12,0,101", "10,3,5,2024,A,0,0,101", "14,3,5,2024,extra,B,25,3,102"));

            // The third row has an extra field, yet it still gives entity 102 and count 25, so
            // Count and Entity are read counting from the end of the line. Hour 14 gives 14 × 60 =
            // 840 minutes, and day 3 with month 5 gives 3 May. The zero-count row at hour 10
            // yields no entry.
            Assert.Equal(new[] { "101|2024-05-03 09:00|540|12", "102|2024-05-03 14:00|840|25" },
                entries.Select(e => string.Format("{0}|{1:yyyy-MM-dd HH:mm}|{2}|{3}", e.EntityID, e.BusinessDay, e.ReadingMinutes, e.TrafficCount)));
        }

        [Fact]
        public void MalformedLine_FailsTheWholeFile()
        {
            string path = Write("bad.csv", "Hour,Day,Month,Year,Site,Count,Out,Entity", "9,3,5,2024,A,12,0,101", "9,3,5,2024,A,twelve,0,101");

            // The good first row does not save the file: the non-numeric count on the next row
            // throws, and no list is returned.
            Assert.Throws<FormatException>(() => Package(path));
        }
    }
}
