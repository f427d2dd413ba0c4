/*
 * Keeps process-wide versioning state: the local application and custom versions read from version
 * files, and the server versions and per-name mapping received from the server.
 * InitializeLocalVersioning reads the files, and InitializeServerVersioning stores a server
 * payload. Until a payload enables versioning, CheckForVersionOverride returns null and
 * ServerVersionsDiffer returns false. The compatibility checks compare a new server version
 * against the local one with rules that depend on Enabled and the user kind. Version text goes
 * through CreateVersionFromText, which packs five-part strings into a four-part Version, and
 * ordering goes through CompareVersions.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Versioning
{
	public static class ApplicationVersioning
	{
		/// <summary>
		/// Set by InitializeServerVersioning even for a null payload, and cleared by
		/// ResetServerVersioning.
		/// </summary>
		public static bool Initialized { get; private set; }

		/// <summary>
		/// False until a non-null server payload enables it; reset does not clear it.
		/// </summary>
		public static bool Enabled { get; private set; }
		/// <summary>
		/// Versioning name to version number, used by CheckForVersionOverride.
		/// </summary>
		public static Dictionary<string, int> ServerVersionMapping { get; private set; }

		public static Version ServerVersion { get; private set; }
		public static Version ServerCustomVersion { get; private set; }
		public static Version ApplicationVersion { get; private set; }
		public static Version ApplicationCustomVersion { get; private set; }

		private static string sRootDirectory;

		public const string VersionAttributeName = "version";
		public const string DefaultVersionNumber = "0.0.0.0";

		public static void InitializeLocalVersioning(string rootDirectory)
		{
			sRootDirectory = rootDirectory;
			// Get app level data from the FENMERO_App.ver file.
			string versionNumber = ApplicationVersioning.ReadVersionFile(sRootDirectory + "\\FENMERO_App.ver");
			ApplicationVersion = LoadVersion(versionNumber);
			// Get custom app level data from the FENMERO_CustomApp.ver file.
			versionNumber = ApplicationVersioning.ReadVersionFile(sRootDirectory + "\\FENMERO_CustomApp.ver");
			ApplicationCustomVersion = LoadVersion(versionNumber);
		}

		public const string APP_VERSION_FILE = "FENMERO_App.ver";
		public const string CUSTOM_APP_VERSION_FILE = "FENMERO_CustomApp.ver";

		/// <summary>
		/// A null payload marks the state as initialized but keeps any earlier server values.
		/// </summary>
		public static void InitializeServerVersioning(VersioningInitializationOutput serverOuput)
		{
			Initialized = true;

			if (serverOuput != null)
			{
				ServerVersion = LoadVersion(String.IsNullOrEmpty(serverOuput.ServerVersion) ? DefaultVersionNumber : serverOuput.ServerVersion);
				ServerCustomVersion = LoadVersion(String.IsNullOrEmpty(serverOuput.ServerCustomVersion) ? DefaultVersionNumber : serverOuput.ServerCustomVersion);
				ServerVersionMapping = serverOuput.ServerVersionMapping;

				Enabled = serverOuput.VersioningEnabled;
			}
		}

		/// <summary>
		/// Only the flag is cleared; Enabled, the versions and the mapping keep their values.
		/// </summary>
		public static void ResetServerVersioning()
		{
			Initialized = false;
		}

		/// <summary>
		/// An empty argument returns the default without touching the disk.
		/// </summary>
		public static string ReadVersionFile(string directory, string fileName)
		{
			string versionNumber = DefaultVersionNumber;
			if (!String.IsNullOrEmpty(directory) && !String.IsNullOrEmpty(fileName))
				versionNumber = ReadVersionFile(directory + "\\" + fileName);
			return versionNumber;
		}

		public static string ReadVersionFile(string pathAndFile)
		{
			string versionNumber = ApplicationVersioning.DefaultVersionNumber;
			if (File.Exists(pathAndFile))
			{
				using (StreamReader versionFile = new StreamReader(pathAndFile))
				{
					string line = versionFile.ReadLine();
					if (line != null)
						versionNumber = line.Trim();
				}
			}
			return versionNumber;
		}

		public static Version LoadVersion(string versionNumber)
		{
			// The default is built first so that empty or unparseable text, e.g. "abc", still
			// yields 0.0.0.0.
			Version ver = ApplicationVersioning.CreateVersionFromText(ApplicationVersioning.DefaultVersionNumber);
			if (!String.IsNullOrEmpty(versionNumber))
			{
				try
				{
					ver = ApplicationVersioning.CreateVersionFromText(versionNumber);
				}
				catch { } // ignore errors, just use the default value from above.
			}
			return ver;
		}

		/// <summary>
		/// Null means no override because versioning is off; when it is on, a name absent from the
		/// mapping gets version 1.
		/// </summary>
		public static int? CheckForVersionOverride(string versioningName)
		{
			if (Enabled)
			{
				int serverVersion;

				if (ServerVersionMapping != null && ServerVersionMapping.TryGetValue(versioningName, out serverVersion))
					return serverVersion;
				else // this version does not know about this versioning name, default to v.1
					return 1;
			}
			else
				return null;
		}

		/// <summary>
		/// A null node, a missing attribute or a non-integer value all give 1.
		/// </summary>
		public static int GetVersionFromSerializedXml(XmlNode rootNode)
		{
			int version = 1;

			if (rootNode != null)
			{
				XmlNode verNode = rootNode.Attributes != null ? rootNode.Attributes.GetNamedItem(VersionAttributeName) : null;
				if (verNode == null || !int.TryParse(verNode.Value, out version))
					version = 1;
			}

			return version;
		}

		public static bool AreAllVersionsSupportedForUser(bool internalUser)
		{
			// Both the main and custom pairs must pass.
			return
				IsVersionSupportedForUser(ApplicationVersioning.ServerVersion, ApplicationVersioning.ApplicationVersion, internalUser) &&
				IsVersionSupportedForUser(ApplicationVersioning.ServerCustomVersion, ApplicationVersioning.ApplicationCustomVersion, internalUser);
		}

		// The incoming and stored values can (?) be null, so don't assume non-null.
		public static bool IsNewServerVersionSupportedForUser(string versionFile, string newServerVersion, bool internalUser, ref bool resetVersioning)
		{
			// resetVersioning is set when the new version differs from the stored server version;
			// an unknown file name returns false and leaves it unchanged.
			bool supported = true;
			Version newVersion = LoadVersion(newServerVersion);

			switch (versionFile)
			{
				case ApplicationVersioning.APP_VERSION_FILE:
					supported = IsVersionSupportedForUser(newVersion, ApplicationVersioning.ApplicationVersion, internalUser);
					resetVersioning = (newVersion != ApplicationVersioning.ServerVersion);
					break;
				case ApplicationVersioning.CUSTOM_APP_VERSION_FILE:
					supported = IsVersionSupportedForUser(newVersion, ApplicationVersioning.ApplicationCustomVersion, internalUser);
					resetVersioning = (newVersion != ApplicationVersioning.ServerCustomVersion);
					break;
				default:
					supported = false; // should never happen
					break;
			}

			return supported;
		}

		private static bool IsVersionSupportedForUser(Version newVersion, Version oldVersion, bool internalUser)
		{
			bool supported = true;
			if (newVersion != oldVersion)
			{
				if (!Enabled) // oldest situation, no versioning
					supported = false;
				else if (internalUser) // ZALDETIA envronments use latest versions
					supported = false;
				else if (VersionGreaterThan(newVersion, oldVersion)) // non-ZALDETIA environments satisfied if forcing lower or same version
					supported = false;
			}
			return supported;
		}

		/// <summary>
		/// Always false while versioning is off, and for an unknown file name.
		/// </summary>
		public static bool ServerVersionsDiffer(string versionFile, string newServerVersion)
		{
			bool differs = false;

			if (Enabled)
			{
				Version newVersion = LoadVersion(newServerVersion);

				switch (versionFile)
				{
					case ApplicationVersioning.APP_VERSION_FILE:
						differs = (newVersion != ApplicationVersioning.ServerVersion);
						break;
					case ApplicationVersioning.CUSTOM_APP_VERSION_FILE:
						differs = (newVersion != ApplicationVersioning.ServerCustomVersion);
						break;
					default:
						differs = false;
						break;
				}
			}

			// If versioning is not in effect, we should not reset any initializations.

			return differs;
		}

		public static string GetAutoloaderLogMessage()
		{
			string myVer = ApplicationVersioning.ApplicationVersion == null ? string.Empty : ApplicationVersioning.ApplicationVersion.ToString();
			string myCVer = ApplicationVersioning.ApplicationCustomVersion == null ? string.Empty : ApplicationVersioning.ApplicationCustomVersion.ToString();
			string srvVer = ApplicationVersioning.ServerVersion == null ? string.Empty : ApplicationVersioning.ServerVersion.ToString();
			string srvCVer = ApplicationVersioning.ServerCustomVersion == null ? string.Empty : ApplicationVersioning.ServerCustomVersion.ToString();
			StringBuilder sb = new StringBuilder();
			sb.Append("Versioning information initialized:");
			sb.Append(" enabled=").Append(ApplicationVersioning.Enabled);
			sb.Append(" server(v:").Append(srvVer).Append(" cv:").Append(srvCVer).Append(')');
			sb.Append(" local(v:").Append(myVer).Append(" cv:").Append(myCVer).Append(')');
			if (ApplicationVersioning.ServerVersionMapping == null)
				sb.Append(" mapping(null)");
			else if (ApplicationVersioning.ServerVersionMapping.Count == 0)
				sb.Append(" mapping(empty)");
			else
			{
				sb.Append(" mapping(");
				foreach (KeyValuePair<string, int> pair in ZALDETIA.AutoloaderLib.Versioning.ApplicationVersioning.ServerVersionMapping)
					sb.Append(pair.Key).Append('=').Append(pair.Value).Append(", ");
				// Drops the trailing ", " from the last pair, giving e.g. " mapping(A=2, B=1)".
				sb.Remove(sb.Length - 2, 2);
				sb.Append(")");
			}
			return sb.ToString();
		}

		// One or both versions can be null!
		private static int CompareVersions(Version A, Version B)
		{
			int c;

			// A null version ranks below any non-null one, and two nulls are equal.
			if (A == null)
			{
				if (B == null)
					c = 0;
				else
					c = -1;
			}
			else
			{
				if (B == null)
					c = 1;
				else
				{
					// A major of 3 or less is compared by its Build and Revision alone, e.g.
					// 3.0.11.65536 becomes 11.65536 and ranks above 11.0.0.0.
					if (A.Major <= 3)
						A = new Version(A.Build, A.Revision);
					if (B.Major <= 3)
						B = new Version(B.Build, B.Revision);

					c = A.CompareTo(B);
				}
			}

			return c;
		}

		public static bool VersionGreaterThan(Version A, Version B)
		{
			return CompareVersions(A, B) > 0;
		}

		public static bool VersionGreaterThanOrEqualTo(Version A, Version B)
		{
			return CompareVersions(A, B) >= 0;
		}

		public static bool VersionLessThan(Version A, Version B)
		{
			return CompareVersions(A, B) < 0;
		}

		public static bool VersionLessThanOrEqualTo(Version A, Version B)
		{
			return CompareVersions(A, B) <= 0;
		}

		public static Version CreateVersionFromText(string VersionText)
		{
			Version V;

			if (string.IsNullOrEmpty(VersionText))
				V = new Version(ApplicationVersioning.DefaultVersionNumber);
			else
			{
				string[] vers = VersionText.Split('.');
				// One part: "12" gives 12.0.0.0.
				if (vers.Length == 1) // 12->12.0.0.0
					V = new Version(int.Parse(vers[0]), 0, 0, 0);
				else if (vers.Length == 5) // normally 11.0.0.1.1
				{
					// The fourth part goes into the high 16 bits of Revision and the fifth into
					// the low 16: "11.0.0.1.1" gives revision 65537, and "11.0.5.0.3" gives
					// 11.0.5.3.
					int spIndex = int.Parse(vers[3]);
					int osIndex = int.Parse(vers[4]);
					if (spIndex == 0 || osIndex > 0)
						V = new Version(int.Parse(vers[0]), int.Parse(vers[1]), int.Parse(vers[2]), (spIndex * 65536) + osIndex);
					else
						V = new Version(int.Parse(vers[0]), int.Parse(vers[1]), 0, spIndex * 65536);
				}
				else
					V = new Version(VersionText);

				// Replace negative (undefined) components with 0.
				if (V.Major < 0 || V.Minor < 0 || V.Build < 0 || V.MinorRevision < 0 || V.MajorRevision < 0)
				{
					// e.g. "12.1" has Build and Revision -1 and becomes 12.1.0.0.
					int majorRevision = V.MajorRevision;

					if (majorRevision < 0)
						majorRevision = 0;

					int revision = V.MajorRevision;

					if (revision < 0) revision = 0;
					V = new Version(V.Major < 0 ? 0 : V.Major,
									V.Minor < 0 ? 0 : V.Minor,
									V.Build < 0 ? 0 : V.Build,
									majorRevision * 65536 + revision);
				}
			}

			return V;
		}

		public static string FormatCustomerVersionString(string versionText)
		{
			// For the new FENMERO_CustomApp.ver file we want to show the Version as old style
			// but without the minor revision.
			if (!string.IsNullOrEmpty(versionText))
			{
				Version ver = CreateVersionFromText(versionText);
				// Only a non-zero high half of Revision is shown as five parts, e.g. 11.0.0.65537
				// gives "11.0.0.1.1"; other text is returned as given. Malformed text throws here.
				if (ver.MajorRevision > 0)
					versionText = string.Format("{0}.{1}.{2}.{3}.{4}", ver.Major, ver.Minor, ver.Build, ver.MajorRevision, ver.MinorRevision);
			}
			return versionText;
		}
	}
}
