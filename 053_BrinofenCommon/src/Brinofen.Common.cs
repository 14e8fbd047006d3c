/*
 * Provides a StreamReader that, when opened from a file path, decompresses gzip or zlib-wrapped
 * data according to the path's extension. Stream constructors pass their stream unchanged to
 * StreamReader. Every path constructor chains to the four-argument one, which opens the file
 * through OpenFilePathWithAutomaticDecompression and has the reader own the result.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Text;

namespace Brinofen.Common
{
    public class AutomaticDecompressionStreamReader : StreamReader
    {
        /// <summary>
        /// Buffer size in bytes for the underlying FileStream. It is separate from the reader's own
        /// buffer.
        /// </summary>
        const int DefaultFileStreamBufferSize = 4096;

        /// <summary>
        /// Character buffer size for path constructors given no explicit size. Stream constructors
        /// without a size use StreamReader's own default instead.
        /// </summary>
        internal static int DefaultBufferSize => 1024;

        /// <summary>
        /// Stream constructors wrap the given stream as is, so a compressed stream is read without
        /// decompression.
        /// </summary>
        public AutomaticDecompressionStreamReader(Stream stream)
            : base(stream)
        {

        }

        public AutomaticDecompressionStreamReader(Stream stream, bool detectEncodingFromByteOrderMarks)
            : base(stream, detectEncodingFromByteOrderMarks)
        {

        }

        public AutomaticDecompressionStreamReader(Stream stream, Encoding encoding)
            : base(stream, encoding)
        {

        }

        public AutomaticDecompressionStreamReader(Stream stream, Encoding encoding, bool detectEncodingFromByteOrderMarks)
            : base(stream, encoding, detectEncodingFromByteOrderMarks)
        {

        }

        public AutomaticDecompressionStreamReader(Stream stream, Encoding encoding, bool detectEncodingFromByteOrderMarks, int bufferSize)
            : base(stream, encoding, detectEncodingFromByteOrderMarks, bufferSize)
        {

        }

        public AutomaticDecompressionStreamReader(Stream stream, Encoding encoding, bool detectEncodingFromByteOrderMarks, int bufferSize, bool leaveOpen)
            : base(stream, encoding, detectEncodingFromByteOrderMarks, bufferSize, leaveOpen)
        {

        }

        /// <summary>
        /// Defaults to UTF-8 with byte order mark detection on.
        /// </summary>
        public AutomaticDecompressionStreamReader(string path)
            : this(path, true)
        {

        }

        public AutomaticDecompressionStreamReader(string path, bool detectEncodingFromByteOrderMarks)
            : this(path, Encoding.UTF8, detectEncodingFromByteOrderMarks, AutomaticDecompressionStreamReader.DefaultBufferSize)
        {

        }

        public AutomaticDecompressionStreamReader(string path, Encoding encoding)
            : this(path, encoding, true, AutomaticDecompressionStreamReader.DefaultBufferSize)
        {

        }

        public AutomaticDecompressionStreamReader(string path, Encoding encoding, bool detectEncodingFromByteOrderMarks)
            : this(path, encoding, detectEncodingFromByteOrderMarks, AutomaticDecompressionStreamReader.DefaultBufferSize)
        {

        }

        /// <summary>
        /// The file is opened before the base constructor runs. Passing leaveOpen false makes the
        /// reader close the returned stream.
        /// </summary>
        public AutomaticDecompressionStreamReader(string path, Encoding encoding, bool detectEncodingFromByteOrderMarks, int bufferSize)
            : this(AutomaticDecompressionStreamReader.OpenFilePathWithAutomaticDecompression(path), encoding, detectEncodingFromByteOrderMarks, bufferSize, false)
        {
        }

        private static Stream OpenFilePathWithAutomaticDecompression(string path)
        {
            if (path == null)
                throw new ArgumentNullException("path");

            if (path.Length == 0)
                throw new ArgumentException("path is empty.", "path");

            // FileShare.Read lets other readers open the file at the same time, and SequentialScan
            // hints front-to-back reading.
            Stream stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read, AutomaticDecompressionStreamReader.DefaultFileStreamBufferSize, FileOptions.SequentialScan);
            // GetExtension returns only the last extension with its dot, so "log.txt.gz" yields
            // ".gz". The match ignores case, so "A.GZ" also qualifies.
            var extension = Path.GetExtension(path);
            if (string.Equals(extension, ".gz", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // With leaveOpen false, disposing the GZipStream closes the FileStream too.
                    stream = new GZipStream(stream, CompressionMode.Decompress, false);
                }
                catch (Exception ex)
                {
                    throw new Exception("File is not a valid GZip compressed file.", ex);
                }
            }
            else if (string.Equals(extension, ".zz", StringComparison.InvariantCultureIgnoreCase))
            {
                try
                {
                    // A .zz file carries a two-byte zlib header ahead of the deflate data.
                    stream.ReadByte();
                    // Both bytes are discarded unchecked. On a file shorter than two bytes,
                    // ReadByte returns -1 rather than throwing.
                    stream.ReadByte();
                    stream = new DeflateStream(stream, CompressionMode.Decompress, false);
                }
                catch (Exception ex)
                {
                    throw new Exception("File is not a valid Deflate compressed file.", ex);
                }
            }

            // Any other extension, or none, yields the plain FileStream.
            return stream;
        }
    }
}
