/*
 * Names unzip modes, with optional Base64 decoding and chunking. Invalid is 0, so an unset value
 * reads as Invalid.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	public enum UnZipType
	{
		Invalid = 0,
		UnZip = 1,
		UnZipUnBase64 = 2,
		UnZipUnBase64Chunk = 3,
		UnZipChunk = 4
	}
}
