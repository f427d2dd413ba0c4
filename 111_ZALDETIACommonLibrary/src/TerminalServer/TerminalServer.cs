using System;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Reflection;
using System.IO;


namespace ZALDETIA.CommonLibrary.TerminalServer
{
	/// <summary>
	/// Field order and types mirror the native version structure, so reordering or resizing a field
	/// shifts every later field when marshalled.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	struct OSVERSIONINFOEX
	{
		public int dwOSVersionInfoSize;
		public int dwMajorVersion;
		public int dwMinorVersion;
		public int dwBuildNumber;
		public int dwPlatformId;
		/// <summary>
		/// The CSD string is marshalled inline as a fixed 128-character buffer, which is part of
		/// the structure size passed to the API.
		/// </summary>
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
		public string szCSDVersion;
		public short wServicePackMajor;
		public short wServicePackMinor;
		public short wSuiteMask;
		public byte wProductType;
		public byte wReserved;
	}

	public static class TerminalServer
	{
		private const int VER_NT_WORKSTATION = 1;
		private const int VER_NT_DOMAIN_CONTROLLER = 2;
		private const int VER_NT_SERVER = 3;
		private const int VER_SUITE_SMALLBUSINESS = 1;
		private const int VER_SUITE_ENTERPRISE = 2;
		private const int VER_SUITE_TERMINAL = 16;
		private const int VER_SUITE_DATACENTER = 128;
		private const int VER_SUITE_SINGLEUSERTS = 256;
		private const int VER_SUITE_PERSONAL = 512;
		private const int VER_SUITE_BLADE = 1024;
		private const int SM_REMOTESESSION = 0x1000;

		/// <summary>
		/// Returns a true directory path without file.
		/// </summary>
		public static string GetTrueBaseDirectory()
		{
			return Path.GetDirectoryName(
				System.Reflection.Assembly.GetAssembly(typeof(TerminalServer)).Location);
		}


		/// <summary>
		/// Null until the first real check; after that every call returns the cached answer without
		/// calling the native API again.
		/// </summary>
		internal static bool? CachedIsTerminalSessionResult; 
		/// <summary>
		/// Returns whether this client instance is running inside a terminal session.
		/// </summary>
		public static bool IsTerminalSession()
		{
			//Debug helper...for when we can't connect from a terminal session under a VM.
			if (TerminalServer.ForceTerminalSessionForTesting)
				return true;

			// The testing override is checked before the cache, so turning it off again returns
			// the cached or freshly computed value.
			if (TerminalServer.CachedIsTerminalSessionResult == null)
			{
				TerminalServer.CachedIsTerminalSessionResult = IsTerminalSession_Private();
			}

			return TerminalServer.CachedIsTerminalSessionResult.Value;
		}

		//Flag for locally forcing terminal server mode - usually when testing via VM.
		public static bool ForceTerminalSessionForTesting = false;

		[DllImport("kernel32.dll")]
		private static extern bool GetVersionEx(ref OSVERSIONINFOEX osVersionInfo);

		[DllImport("user32")]
		private static extern int GetSystemMetrics(int nIndex);

		/// <summary>
		/// Returns whether this client instance is running inside a terminal session.
		/// </summary>
		private static bool IsTerminalSession_Private()
		{
			// Only Windows has terminal server sessions (and the kernel32 and user32 calls below).
			if (Environment.OSVersion.Platform != PlatformID.Win32NT)
				return false;

			#region Extended C# deals with the unmanaged world in the following code

			OSVERSIONINFOEX osVersionInfo = new OSVERSIONINFOEX();
			// The size field must be set before the call so the API knows which structure layout
			// it is filling.
			osVersionInfo.dwOSVersionInfoSize = Marshal.SizeOf(typeof(OSVERSIONINFOEX));
			if (!GetVersionEx(ref osVersionInfo))
			{
				throw new Exception("GetVersionEx is not supported on this operating system");
			}
			// Workstation product types are never treated as terminal sessions, whatever the suite
			// mask says.
			if (osVersionInfo.wProductType == VER_NT_WORKSTATION)
			{
				return false;
			}
			// The terminal suite bit must be set, and a single-user terminal suite still counts as
			// not a session.
			if ((osVersionInfo.wSuiteMask & VER_SUITE_TERMINAL) != VER_SUITE_TERMINAL)
			{
				return false;
			}
			if ((osVersionInfo.wSuiteMask & VER_SUITE_SINGLEUSERTS) == VER_SUITE_SINGLEUSERTS)
			{
				return false;
			}
			#endregion

			//The FENMEROParadigmManager app itself is never treated as running in a terminal session.
			string cd = System.IO.Directory.GetCurrentDirectory();
			if (cd.ToUpper().Contains("WTSPARADIGMMANAGER"))
				return false;
			if (Assembly.GetEntryAssembly() != null && Assembly.GetEntryAssembly().Location.ToUpper().Contains("WTSPARADIGMMANAGER"))
				return false;
			// Reading process start info or the main module can throw without enough rights;
			// failure falls through to the remote-session metric.
			try
			{
				if (Process.GetCurrentProcess().StartInfo != null && Process.GetCurrentProcess().StartInfo.WorkingDirectory.ToUpper().Contains("WTSPARADIGMMANAGER"))
					return false;
				if (Process.GetCurrentProcess().MainModule.FileName.ToUpper().Contains("WTSPARADIGMMANAGER"))
					return false;
			}
			catch
			{
				//Possible exception for insufficient rights - we can just move on here.
			}

			// Any non-zero result from the remote-session metric means a remote session.
			return GetSystemMetrics(SM_REMOTESESSION) != 0;
		}
	}
}
