/*
 * Declares enums for unzip modes, decompress modes and input sources; in both mode enums zero is
 * Invalid, so an unset field of those types reads as Invalid.
 */
using System.Windows.Forms;
using Ionic.Zlib;
using Ionic.Zip;

namespace ZALDETIA.FileCompressor
{
    public enum UnZipType { Invalid = 0, UnZip = 1, UnZipUnBase64 = 2, UnZipUnBase64Chunk = 3, UnZipChunk = 4 };
    public enum DecompressType { Invalid = 0, Decompress = 1, DecompressUnBase64 = 2, DecompressUnBase64Chunk = 3, DecompressChunk = 4 };

    public enum Source { ServerManifest = 0 , Folder = 1, Files = 2, Support = 3 };
}
