/*
 * Calls the static XMLFilesService helpers on a temp folder given without a trailing separator,
 * with its Archive subfolder created up front. Listing is expected to keep only files that match
 * the pattern. Archiving should move each file into an Archive subfolder named for today as
 * yyyyMMdd, even when the compressed archive is refused. Purging should remove only dated folders
 * older than the day limit inside the archive.
 */
using System;
using System.IO;
using Brinofen.Services.LiveLink;
using Xunit;

namespace LiveLink.Tests.ServicesLiveLink
{
    /// <summary>
    /// The file handling of the XML imports on a folder set without a trailing separator, as a
    /// setting on this machine names it.
    /// </summary>
    public sealed class XMLFilesServiceTests : IDisposable
    {
        /// <summary>
        /// Has no trailing separator, unlike the folders the import tests set.
        /// </summary>
        private readonly string _folder = Path.Combine(Path.GetTempPath(), "xmlfiles062_" + Guid.NewGuid().ToString("N"));
        private readonly string _archive;

        public XMLFilesServiceTests()
        {
            _archive = Path.Combine(_folder, "Archive");
            Directory.CreateDirectory(_archive);
        }

        public void Dispose()
        {
            Directory.Delete(_folder, true);
        }

        [Fact]
        public void ImportedFiles_AreListedFromTheSetFolder_AndArchivedUnderTodaysFolder()
        {
            File.WriteAllText(Path.Combine(_folder, "sale1.xml"), "<Sale/>");
            File.WriteAllText(Path.Combine(_folder, "notes.txt"), "x");

            // The .txt file must be left out by the "*.xml" pattern.
            FileInfo[] files = XMLFilesService.GetXmlFileList(_folder, "*.xml");

            Assert.Equal(new[] { "sale1.xml" }, Array.ConvertAll(files, f => f.Name));
            Assert.True(XMLFilesService.ArchiveXmlFile(files, _archive));
            Assert.True(File.Exists(Path.Combine(_archive, DateTime.Now.ToString("yyyyMMdd"), "sale1.xml")));
            Assert.False(File.Exists(Path.Combine(_folder, "sale1.xml")));
        }

        [Fact]
        public void CompressedArchive_RefusedByTheCompressionLicence_StillKeepsEachFileUnderTodaysFolder()
        {
            foreach (string name in new[] { "sale1.xml", "part1.xml", "part2.xml" })
                File.WriteAllText(Path.Combine(_folder, name), "<" + name + "/>");

            // The single-file and multi-file overloads are both called with compression on. The
            // second also names a zip file.
            XMLFilesService.ArchiveXmlFile(new FileInfo(Path.Combine(_folder, "sale1.xml")), _archive, true);
            XMLFilesService.ArchiveXmlFile(new[] { new FileInfo(Path.Combine(_folder, "part1.xml")), new FileInfo(Path.Combine(_folder, "part2.xml")) }, _archive, true, "parts.zip");

            string today = Path.Combine(_archive, DateTime.Now.ToString("yyyyMMdd"));
            // Each file must keep its own content. A missing file maps to null, so the list
            // comparison fails.
            Assert.Equal(new[] { "<sale1.xml/>", "<part1.xml/>", "<part2.xml/>" },
                Array.ConvertAll(new[] { "sale1.xml", "part1.xml", "part2.xml" }, name => File.Exists(Path.Combine(today, name)) ? File.ReadAllText(Path.Combine(today, name)) : null));
            // Only files are listed, so the Archive subfolder does not count.
            Assert.Empty(Directory.GetFiles(_folder));
        }

        [Fact]
        public void DeleteArchivedXmlFiles_PurgesOnlyDatedFoldersOlderThanTheLimit_InsideTheArchive()
        {
            // The folder ten days old inside the archive should go, while the one two days old
            // stays.
            string old = Directory.CreateDirectory(Path.Combine(_archive, DateTime.Now.AddDays(-10).ToString("yyyyMMdd"))).FullName;
            string recent = Directory.CreateDirectory(Path.Combine(_archive, DateTime.Now.AddDays(-2).ToString("yyyyMMdd"))).FullName;
            // This folder is just as old but sits beside the archive, not in it.
            string beside = Directory.CreateDirectory(Path.Combine(_folder, DateTime.Now.AddDays(-10).ToString("yyyyMMdd"))).FullName;
            string named = Directory.CreateDirectory(Path.Combine(_archive, "Keep")).FullName;

            // With a limit of 7 days, 10 is over the limit and 2 is not.
            Assert.True(XMLFilesService.DeleteArchivedXmlFiles(_archive, 7));

            Assert.False(Directory.Exists(old));
            Assert.True(Directory.Exists(recent));
            Assert.True(Directory.Exists(beside));
            Assert.True(Directory.Exists(named));
        }
    }
}
