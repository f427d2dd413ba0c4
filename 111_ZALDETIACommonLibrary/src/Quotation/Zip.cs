// Compresses the stored XML and data blobs: each is one entry of a zip archive (DotNetZip). Text goes in as UTF-8 with
// its byte order mark; text without the mark is read in the default encoding.
using System.IO;
using CompressionMode = System.IO.Compression.CompressionMode;
using GZipStream = System.IO.Compression.GZipStream;
using System.Linq;
using System.Text;
using Ionic.Zip;

namespace ZALDETIA.CommonLibrary
{
    public static class Zip
    {
        private const string EntryName = "data";

        /// <summary>
        /// Extracts the archive's entries whose names fit one of the patterns (wildcards, e.g. "*.pk") into the
        /// folder, overwriting files of the same name.
        /// </summary>
        public static void UnZipFile(string zipFileName, string targetFolder, string password, string[] patterns)
        {
            using (ZipFile archive = ZipFile.Read(zipFileName))
            {
                foreach (ZipEntry entry in archive)
                {
                    if (entry.IsDirectory || !patterns.Any(pattern => Microsoft.VisualBasic.CompilerServices.LikeOperator.LikeString(
                        Path.GetFileName(entry.FileName), pattern, Microsoft.VisualBasic.CompareMethod.Text)))
                        continue;
                    if (string.IsNullOrEmpty(password))
                        entry.Extract(targetFolder, ExtractExistingFileAction.OverwriteSilently);
                    else
                        entry.ExtractWithPassword(targetFolder, ExtractExistingFileAction.OverwriteSilently, password);
                }
            }
        }

        public static byte[] ZipData(string text)
        {
            return ZipData(ConvertStringToUTF8WithBOMEncodedBinaryData(text));
        }

        /// <summary>
        /// The text zipped with the password (read back by UnZipData(data, password)).
        /// </summary>
        public static byte[] ZipData(string text, string password)
        {
            return ZipData(ConvertStringToUTF8WithBOMEncodedBinaryData(text), password);
        }

        /// <summary>
        /// The text zipped in the default encoding, as servers before the UTF-8 version read it.
        /// </summary>
        public static byte[] ZipDataWithDefaultEncoding(string text, string password)
        {
            return ZipData(Encoding.Default.GetBytes(text), password);
        }

        /// <summary>
        /// The text as UTF-8 bytes after the byte order mark (read back by GetStringForDefaultOrUTF8WithBOMEncodedBinaryData).
        /// </summary>
        public static byte[] ConvertStringToUTF8WithBOMEncodedBinaryData(string text)
        {
            return Encoding.UTF8.GetPreamble().Concat(Encoding.UTF8.GetBytes(text)).ToArray();
        }

        public static byte[] ZipData(byte[] data)
        {
            return ZipData(data, null);
        }

        private static byte[] ZipData(byte[] data, string password)
        {
            using (ZipFile zip = new ZipFile())
            using (MemoryStream ms = new MemoryStream())
            {
                zip.Password = password;
                zip.AddEntry(EntryName, data);
                zip.Save(ms);
                return ms.ToArray();
            }
        }

        public static byte[] UnZipDataByte(byte[] data)
        {
            return UnZipDataByte(data, null);
        }

        public static string UnZipData(byte[] data)
        {
            return UnZipData(data, null);
        }

        /// <summary>
        /// A null or empty array gives an empty string.
        /// </summary>
        public static string UnZipData(byte[] data, string password)
        {
            if (data == null || data.Length == 0)
                return string.Empty;
            return GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(UnZipDataByte(data, password));
        }

        /// <summary>
        /// Text that starts with the UTF-8 byte order mark is read as UTF-8, other text in the default encoding.
        /// </summary>
        public static string GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(byte[] data)
        {
            using (StreamReader reader = new StreamReader(new MemoryStream(data), Encoding.Default, true))
                return reader.ReadToEnd();
        }

        /// <summary>
        /// Rewrites zipped UTF-8 text in the default encoding.
        /// </summary>
        public static byte[] GetDowngradedDefaultEncodingBinaryData(byte[] data)
        {
            return ZipData(Encoding.Default.GetBytes(UnZipData(data)));
        }

        /// <summary>GZip of a text as UTF-8 (a stored script).</summary>
        public static byte[] GZipData(string text)
        {
            using (Stream packed = CompressStream(new MemoryStream(Encoding.UTF8.GetBytes(text ?? string.Empty)), true, true))
                return ((MemoryStream)packed).ToArray();
        }

        /// <summary>The text of GZipData's bytes; null gives null.</summary>
        public static string GUnZipData(byte[] data)
        {
            if (data == null)
                return null;
            using (Stream text = DeCompressStream(new MemoryStream(data), true, true))
                return Encoding.UTF8.GetString(((MemoryStream)text).ToArray());
        }

        /// <summary>
        /// GZip of the whole stream (from its start when rewind is set) into a new stream at position 0.
        /// </summary>
        public static Stream CompressStream(Stream input, bool rewind, bool closeInput)
        {
            return GZip(input, rewind, closeInput, CompressionMode.Compress);
        }

        public static Stream DeCompressStream(Stream input, bool rewind, bool closeInput)
        {
            return GZip(input, rewind, closeInput, CompressionMode.Decompress);
        }

        private static Stream GZip(Stream input, bool rewind, bool closeInput, CompressionMode mode)
        {
            if (rewind && input.CanSeek)
                input.Position = 0;
            MemoryStream output = new MemoryStream();
            if (mode == CompressionMode.Compress)
                using (GZipStream gzip = new GZipStream(output, mode, true))
                    input.CopyTo(gzip);
            else
                using (GZipStream gzip = new GZipStream(input, mode, true))
                    gzip.CopyTo(output);
            if (closeInput)
                input.Close();
            output.Position = 0;
            return output;
        }

        private static byte[] UnZipDataByte(byte[] data, string password)
        {
            if (data == null || data.Length == 0)
                return new byte[0];
            using (ZipFile zip = ZipFile.Read(new MemoryStream(data)))
            using (MemoryStream ms = new MemoryStream())
            {
                ZipEntry entry = zip.Entries.First();
                if (password == null)
                    entry.Extract(ms);
                else
                    entry.ExtractWithPassword(ms, password);
                return ms.ToArray();
            }
        }
    }
}
