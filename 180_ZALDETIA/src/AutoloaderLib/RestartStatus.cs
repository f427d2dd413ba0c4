/*
 * Tracks restart state: None (0, the default), then Waiting, then Restarted.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
	public enum RestartStatus
	{
		None = 0,
		Waiting = 1,
		Restarted = 2
	}
}
