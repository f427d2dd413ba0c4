/*
 * Names where a PK cache is found, with None as 0, the default of an unset value.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	public enum PKCacheLocationType
	{
		None = 0,
		Local = 1,
		FullPKCache = 2,
		FullPKZipCache = 3,
		PatchCache = 4
	}
}
