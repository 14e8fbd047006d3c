/*
 * Exercises archiving and reading of data files inside a temporary root for each instance.
 * ArchiveFile moves a file into a folder named after today's date under the archive path, either
 * renamed with a 14-digit timestamp or zipped. DeleteArchivedFiles prunes old dated folders.
 * AutomaticDecompressionStreamReader reads gzip, zlib and plain files through the same
 * constructor.
 */
using System;
using System.IO;
using System.IO.Compression;
using Brinofen.Common;
using Xunit;

namespace LiveLink.Tests.BrinofenCommon
{
    public class FileUtilityTests : IDisposable
    {
        private readonly string _root = Path.Combine(Path.GetTempPath(), "t053_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Today's archive folder is archive/yyyyMMdd, computed from local time.
        /// </summary>
        private string Today { get { return Path.Combine(_root, "archive", DateTime.Now.ToString("yyyyMMdd")); } }

        public FileUtilityTests()
        {
            Directory.CreateDirectory(_root);
        }

        public void Dispose()
        {
            Directory.Delete(_root, true);
        }

        private FileInfo NewFile(string name, string text)
        {
            var path = Path.Combine(_root, name);
            File.WriteAllText(path, text);
            return new FileInfo(path);
        }

        [Fact]
        public void ArchiveFile_MovesTheFileIntoTodaysFolderUnderATimestampedName()
        {
            var file = NewFile("sales.txt", "x");
            // ArchiveFile returns true on success, and afterwards the original no longer exists.
            Assert.True(FileUtility.ArchiveFile(file, Path.Combine(_root, "archive")));

            Assert.False(File.Exists(file.FullName));
            var archived = Assert.Single(Directory.GetFiles(Today));
            // The stem and extension are kept with a 14-digit timestamp between them, so sales.txt
            // becomes sales_ followed by digits and .txt.
            Assert.Matches(@"^sales_\d{14}\.txt$", Path.GetFileName(archived));
        }

        [Fact]
        public void ArchiveFile_Compressed_ZipsTheFileAndDeletesTheOriginal()
        {
            var file = NewFile("sales.txt", "payload");
            // Passing true zips the file instead of renaming it. The zip is named after the stem
            // with a ".Zip" extension and holds the file under its original name.
            Assert.True(FileUtility.ArchiveFile(file, Path.Combine(_root, "archive"), true));

            Assert.False(File.Exists(file.FullName));
            using (var zip = Ionic.Zip.ZipFile.Read(Path.Combine(Today, "sales.Zip")))
            using (var reader = new StreamReader(zip["sales.txt"].OpenReader()))
            {
                Assert.Equal("payload", reader.ReadToEnd());
            }
        }

        [Fact]
        public void ArchiveFile_Compressed_NamesTheZipAfterAFileWithoutExtension()
        {
            // With no extension the stem is the whole name, so "sales" still gives sales.Zip.
            var file = NewFile("sales", "payload");
            Assert.True(FileUtility.ArchiveFile(file, Path.Combine(_root, "archive"), true));

            Assert.False(File.Exists(file.FullName));
            Assert.True(File.Exists(Path.Combine(Today, "sales.Zip")));
        }

        [Fact]
        public void DeleteArchivedFiles_RemovesOnlyDateFoldersOlderThanTheLimit()
        {
            var archive = Path.Combine(_root, "archive");
            // Sets up a folder ten days old, one a day old, a folder inside the archive whose name
            // is not a date, and an old date folder outside the archive.
            var old = Directory.CreateDirectory(Path.Combine(archive, DateTime.Now.AddDays(-10).ToString("yyyyMMdd")));
            var recent = Directory.CreateDirectory(Path.Combine(archive, DateTime.Now.AddDays(-1).ToString("yyyyMMdd")));
            var other = Directory.CreateDirectory(Path.Combine(archive, "keep"));
            var sibling = Directory.CreateDirectory(Path.Combine(_root, "20000101"));

            // With a limit of 5 days only the ten-day folder is removed. Folders with non-date
            // names and anything outside the archive path survive.
            Assert.True(FileUtility.DeleteArchivedFiles(archive, 5));

            Assert.False(Directory.Exists(old.FullName));
            Assert.True(Directory.Exists(recent.FullName));
            Assert.True(Directory.Exists(other.FullName));
            Assert.True(Directory.Exists(sibling.FullName));
        }

        [Fact]
        public void AutomaticDecompressionStreamReader_ReadsGzipFilesAndPlainFiles()
        {
            // Gzip data stored under a name ending in an upper-case .GZ.
            var gz = Path.Combine(_root, "data.txt.GZ");
            // Disposing the writer flushes and closes the gzip stream, which completes the file
            // before it is read.
            using (var stream = new GZipStream(File.Create(gz), CompressionMode.Compress))
            using (var writer = new StreamWriter(stream))
            {
                writer.Write("line one");
            }
            // An uncompressed file read through the same class.
            var plain = NewFile("data.txt", "plain");

            using (var reader = new AutomaticDecompressionStreamReader(gz))
                Assert.Equal("line one", reader.ReadToEnd());
            using (var reader = new AutomaticDecompressionStreamReader(plain.FullName))
                Assert.Equal("plain", reader.ReadToEnd());
        }

        [Fact]
        public void AutomaticDecompressionStreamReader_ReadsZlibFiles()
        {
            // A zlib file with a .zz name, also read through AutomaticDecompressionStreamReader.
            var zz = Path.Combine(_root, "data.txt.zz");
            // "line one" as zlib writes it: header, deflate data, Adler-32 checksum.
            File.WriteAllBytes(zz, new byte[] { 0x78, 0x9C, 0xCB, 0xC9, 0xCC, 0x4B, 0x55, 0xC8, 0xCF, 0x4B, 0x05, 0x00, 0x0D, 0xE2, 0x03, 0x0B });

            using (var reader = new AutomaticDecompressionStreamReader(zz))
                Assert.Equal("line one", reader.ReadToEnd());
        }
    }
}
