using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// This is not [Flags]: DotNet is a single level, not a bit to combine.
	/// </summary>
	public enum UpdatePermissionType
	{
		None = 0,    	// Autoloader is not allowed to perfom autoupdates
		DotNet = 1,     // Autoloader can perform autoupdates of .NET based client applications
	}
}
