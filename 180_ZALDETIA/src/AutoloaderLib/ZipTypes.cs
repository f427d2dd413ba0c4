/*
 * Names compression formats. Zip is 0, so an unset value reads as Zip.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	public enum ZipTypes
	{
		Zip = 0,
		Compression=1,
		GZip=2,
	}
}
