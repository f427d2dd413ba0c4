using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Class to transfer data between programming point and the application
	/// </summary>
	public class AlternateLoginProcessData
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="args">args that are passed to the application</param>
		public AlternateLoginProcessData(string[] args)
		{
			// "AutoloaderProcess" in slot 0 or slot 2 turns on autoloader mode. GetArgsAt returns
			// "" past the end, so short arrays do not throw, but a null args does.
			if (GetArgsAt(args, 0) == "AutoloaderProcess" || GetArgsAt(args,2) == "AutoloaderProcess")
			{
				AutoloaderProcess = true;
			}
			// With "AutoloaderProcess" in slot 0, slots 0 and 1 are not a user name and password,
			// and the skip flags in slots 3, 5 and 8 are not read.
			if (GetArgsAt(args, 0) != "AutoloaderProcess")
			{
				// Example: { "user", "pw", "", "SkipAutoloader" } sets UserName "user", Password
				// "pw" and SkipAutoloader.
				UserName = GetArgsAt(args, 0);
				Password = GetArgsAt(args, 1);
				if (GetArgsAt(args, 3) == "SkipAutoloader")
				{
					SkipAutoloader = true;
				}
				if (GetArgsAt(args, 5) == "SkipSync")
				{
					SkipSync = true;
				}
				if (GetArgsAt(args, 8) == "LocalMode")
				{
					LocalMode = true;
				}
			}
			// Slot 9 is read in every mode.
			if (GetArgsAt(args, 9) == "Sync")
			{
				Sync = true;
			}
			// Vendor and splash options apply only in autoloader mode. Slots 4 to 7 go through
			// GetArgsAt, so the length check alone does not guard them.
			if (args.Length >= 4 && AutoloaderProcess)
			{
				if (GetArgsAt(args, 4) == "VendorMode")
				{
					VendorMode = true;
				}
				if (GetArgsAt(args, 7) == "NoSplashUI")
				{
					NoSplashScreen = true;
				}
				// The port file path in slot 6 is taken only when slot 4 turned on vendor mode.
				if (VendorMode)
				{
					VendorModePortFile = GetArgsAt(args, 6);
				}
			}
			// Slot 2 can hold "AutoloaderProcess" or "SyncInternalUsers", so only one of the two
			// can be given there.
			if (GetArgsAt(args, 2) == "SyncInternalUsers")
			{
				SyncInternalUsers = true;
			}
			var s = string.Empty;
			// These switches may sit in any slot and ignore case; a null element would throw at
			// ToLower.
			for (int i = 0; i < args.Length; i++)
			{
				s = args[i].ToLower();
				if (s == "skipcheckforupdates")
				{
					SkipCheckForUpdates = true;
				}
				else if (s == "skipauthentication")
				{
					SkipAuthentication = true;
				}
				else if (s == "skipsyncuserandupdatelocal")
				{
					SkipSyncUserAndUpdateLocal = true;
				}
				else if (s == "skipsyncmachineid")
				{
					SkipSyncMachineID = true;
				}
				else if (s == "skiplocalusersync")
				{
					SkipLocalUserSync = true;
				}
				else if (s == "forcefullsplashscreen")
				{
					ForceFullSplashScreen = true;
				}
			}
		}
		/// <summary>
		/// prevents index out of bounds
		/// </summary>
		/// <param name="args"></param>
		/// <param name="index"></param>
		/// <returns></returns>
		public static string GetArgsAt(string[] args, int index)
		{
			// Returns "" both past the end and for an empty slot, so callers cannot tell a missing
			// argument from an empty one.
			if (args.Length <= index)
			{
				return string.Empty;
			}
			if (args[index].Length == 0)
			{
				return string.Empty;
			}
			return args[index];
		}
		/// <summary>
		/// application object relating to this instance of the application
		/// </summary>
		public clsApplicationObject AppObject { get; set; }
		/// <summary>
		/// arguments passed to the paradigm plus application
		/// </summary>
		public string[] OriginalArgs { get; set; }
		/// <summary>
		/// username paramater passed to the paradigm plus application
		/// </summary>
		public string UserName { get; set; }
		/// <summary>
		/// password paramater passed to the paradigm plus application
		/// </summary>
		public string Password { get; set; }
		/// <summary>
		/// flag to trigger custom path for authentication
		/// </summary>
		public bool UseCustomLogin { get; set; }
		/// <summary>
		/// flag to turn off the checking for updates
		/// </summary>
		public bool SkipCheckForUpdates { get; set; }
		/// <summary>
		/// flag to turn off the authentication
		/// </summary>
		public bool SkipAuthentication { get; set; }
		/// <summary>
		/// flag to turn off the syncing after authentication
		/// </summary>
		public bool SkipSyncUserAndUpdateLocal { get; set; }
		/// <summary>
		/// flag to turn off syncing machine ID
		/// </summary>
		public bool SkipSyncMachineID { get; set; }
		/// <summary>
		/// flag to turn off syncing local user info's
		/// </summary>
		public bool SkipLocalUserSync { get; set; }
		/// <summary>
		/// flag to turn off AutoLoader
		/// </summary>
		public bool SkipAutoloader { get; set; }
		/// <summary>
		/// flag to turn off syncing
		/// </summary>
		public bool SkipSync { get; set; }
		/// <summary>
		/// To enable local mode and disable authentication
		/// </summary>
		public bool LocalMode { get; set; }
		/// <summary>
		/// flag to enable the use of the auto loader
		/// </summary>
		public bool AutoloaderProcess { get; set; }
		/// <summary>
		/// To sync and exit app (Only for testing), should not use in any production code
		/// </summary>
		public bool Sync { get; set; }
		/// <summary>
		/// flag for file port info for Autoloader
		/// </summary>
		public bool VendorMode { get; set; }
		/// <summary>
		/// To Hide Splash Screen
		/// </summary>
		public bool NoSplashScreen { get; set; }
		/// <summary>
		/// To Sync Only Internal Users
		/// </summary>
		public bool SyncInternalUsers { get; set; }
		/// <summary>
		/// Path to the port file in the autoloader
		/// </summary>
		public string VendorModePortFile { get; set; }
		/// <summary>
		/// Skips Quick splash screen and show only full splash screen
		/// </summary>
		public bool ForceFullSplashScreen { get; set; }
	}
}
