// Stand-in for SevenZipSharp's SevenZipCompressor: only the static LZMA stream compression that
// 057's SqlVersion (RefreshMeta export) calls. The LZMA encoding itself is done by SharpCompress.
using System;
using System.IO;
using SharpCompress.Compressors.LZMA;

namespace SevenZip
{
    public class SevenZipCompressor
    {
        /// <summary>
        /// Writes inStream to outStream as an LZMA stream: the 5 coder property bytes, the input
        /// size as 8 little-endian bytes (-1 when unknown), then the compressed data.
        /// </summary>
        public static void CompressStream(Stream inStream, Stream outStream, int? inSize, EventHandler<EventArgs> codeProgressEvent)
        {
            long size = inSize ?? (inStream.CanSeek ? inStream.Length - inStream.Position : -1);
            var body = new MemoryStream();
            byte[] properties;
            using (var lzma = new LzmaStream(new LzmaEncoderProperties(), false, body))
            {
                properties = lzma.Properties;
                inStream.CopyTo(lzma);
            }
            outStream.Write(properties, 0, properties.Length);
            outStream.Write(BitConverter.GetBytes(size), 0, 8);
            byte[] data = body.ToArray();
            outStream.Write(data, 0, data.Length);
        }
    }
}
