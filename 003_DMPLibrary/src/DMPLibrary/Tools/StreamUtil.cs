using System.IO;
using System.Text;

namespace DMPLibrary.Tools
{
    /// <summary>
    /// Reading streams whole and writing byte arrays to files.
    /// </summary>
    public static class StreamUtil
    {
        /// <summary>Writes data to filePath, replacing any existing file.</summary>
        public static void ExporterDataDansFichier(byte[] data, string filePath)
        {
            using (FileStream strm = new FileStream(filePath, FileMode.Create))
            {
                strm.Write(data, 0, data.Length);
            }
        }

        /// <summary>Writes UTF-8 text bytes to filePath after a UTF-8 byte order mark.</summary>
        public static void ExporterDataUTF8DansFichier(byte[] data, string filePath)
        {
            using (FileStream strm = new FileStream(filePath, FileMode.Create))
            {
                byte[] bom = Encoding.UTF8.GetPreamble();
                strm.Write(bom, 0, bom.Length);
                strm.Write(data, 0, data.Length);
            }
        }

        /// <summary>Reads the stream from its current position to its end.</summary>
        public static byte[] GetBytesFromStream(Stream ms)
        {
            byte[] b = new byte[ms.Length - ms.Position];
            int incr = 0;
            while (incr < b.Length)
            {
                int lu = ms.Read(b, incr, b.Length - incr);
                if (lu == 0)
                    break;
                incr += lu;
            }
            return b;
        }

        /// <summary>The stream's text, read as UTF-8 when utf8 is set, else as ISO-8859-1.</summary>
        public static string GetStandardStringFromStream(Stream ms, bool utf8)
        {
            return (utf8 ? Encoding.UTF8 : Encoding.GetEncoding("iso-8859-1")).GetString(GetBytesFromStream(ms));
        }

        public static void CopyTo(Stream input, Stream output)
        {
            byte[] buffer = new byte[16384];
            int bytes = input.Read(buffer, 0, buffer.Length);
            while (bytes > 0)
            {
                output.Write(buffer, 0, bytes);
                bytes = input.Read(buffer, 0, buffer.Length);
            }
        }

        /// <summary>The data compressed with Deflate; null if the compression fails.</summary>
        public static byte[] CompressDeflate(byte[] data)
        {
            try
            {
                using (var compresse = new MemoryStream())
                {
                    // Disposing the DeflateStream writes the final block before the array is read.
                    using (var deflate = new System.IO.Compression.DeflateStream(compresse, System.IO.Compression.CompressionMode.Compress))
                        deflate.Write(data, 0, data.Length);
                    return compresse.ToArray();
                }
            }
            catch (System.Exception)
            {
                return null;
            }
        }

        /// <summary>The data decompressed from Deflate; null if it is not Deflate data.</summary>
        public static byte[] DeCompressDeflate(byte[] data)
        {
            try
            {
                using (var retour = new MemoryStream())
                using (var dataStream = new MemoryStream(data))
                {
                    using (var deflate = new System.IO.Compression.DeflateStream(dataStream, System.IO.Compression.CompressionMode.Decompress))
                        deflate.CopyTo(retour);
                    return retour.ToArray();
                }
            }
            catch (System.Exception)
            {
                return null;
            }
        }
    }
}
