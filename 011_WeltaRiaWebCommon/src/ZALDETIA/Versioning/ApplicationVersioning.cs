/*
 * Holds the client's local application versions, read from version files under a root directory,
 * and the server's versions and its per-name serialization version mapping. It compares the two
 * sides to decide whether this client may keep working with that server. InitializeLocalVersioning
 * and InitializeServerVersioning fill the shared static state that every later check reads, so
 * both must run before the support, difference and override checks give meaningful answers. Text
 * is parsed by CreateVersionFromText, which also accepts five-part strings, and ordering goes
 * through CompareVersions.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;


namespace ZALDETIA.Versioning
{
    public static class ApplicationVersioning
    {
        /// <summary>
        /// Set by InitializeLocalVersioning; both version file paths are built from it with a
        /// backslash separator.
        /// </summary>
        private static string sRootDirectory;

        public const string VersionAttributeName = "version";
        public const string DefaultVersionNumber = "0.0.0.0";
        /// <summary>
        /// These two names are also the switch keys that IsNewServerVersionSupportedForUser and
        /// ServerVersionsDiffer use to pick a stored server/local pair; any other file name falls
        /// to their default branch.
        /// </summary>
        public const string APP_VERSION_FILE = "FENMERO_App.ver";
        public const string CUSTOM_APP_VERSION_FILE = "FENMERO_CustomApp.ver";

        /// <summary>
        /// Set true by InitializeServerVersioning, even when its argument is null, and cleared by
        /// ResetServerVersioning.
        /// </summary>
        public static bool Initialized { get; private set; }
        /// <summary>
        /// Comes from the server output. While false, CheckForVersionOverride returns null,
        /// ServerVersionsDiffer returns false and any local/server mismatch is unsupported.
        /// </summary>
        public static bool Enabled { get; private set; }
        public static Dictionary<string, int> ServerVersionMapping { get; private set; }
        public static Version ServerVersion { get; private set; }
        public static Version ServerCustomVersion { get; private set; }
        public static Version ApplicationVersion { get; private set; }
        public static Version ApplicationCustomVersion { get; private set; }

        public static void InitializeLocalVersioning(string rootDirectory)
        {
            sRootDirectory = rootDirectory;
            ApplicationVersion = LoadVersion(ReadVersionFile(sRootDirectory + "\\" + APP_VERSION_FILE));
            ApplicationCustomVersion = LoadVersion(ReadVersionFile(sRootDirectory + "\\" + CUSTOM_APP_VERSION_FILE));
        }

        public static void InitializeServerVersioning(VersioningInitializationOutput serverOuput)
        {
            Initialized = true;

            if (serverOuput != null)
            {
                ServerVersion = LoadVersion(string.IsNullOrEmpty(serverOuput.ServerVersion) ? DefaultVersionNumber : serverOuput.ServerVersion);
                ServerCustomVersion = LoadVersion(string.IsNullOrEmpty(serverOuput.ServerCustomVersion) ? DefaultVersionNumber : serverOuput.ServerCustomVersion);
                ServerVersionMapping = serverOuput.ServerVersionMapping;
                Enabled = serverOuput.VersioningEnabled;
            }
        }

        public static void ResetServerVersioning()
        {
            Initialized = false;
        }

        /// <summary>
        /// Returns the default without touching the disk when either part is null or empty.
        /// </summary>
        public static string ReadVersionFile(string directory, string fileName)
        {
            string version = DefaultVersionNumber;

            if (!string.IsNullOrEmpty(directory) && !string.IsNullOrEmpty(fileName))
            {
                version = ReadVersionFile(directory + "\\" + fileName);
            }

            return version;
        }

        public static string ReadVersionFile(string pathAndFile)
        {
            string version = DefaultVersionNumber;

            if (File.Exists(pathAndFile))
            {
                using (StreamReader reader = new StreamReader(pathAndFile))
                {
                    string line = reader.ReadLine();
                    if (line != null)
                    {
                        version = line.Trim();
                    }
                }
            }

            return version;
        }

        public static Version LoadVersion(string versionNumber)
        {
            Version version = CreateVersionFromText(DefaultVersionNumber);

            if (!string.IsNullOrEmpty(versionNumber))
            {
                try
                {
                    version = CreateVersionFromText(versionNumber);
                }
                catch
                {
                }
            }

            return version;
        }

        /// <summary>
        /// Returns null when versioning is off, meaning no override. Otherwise it returns the
        /// mapped number for the name, or 1 when the name or the whole mapping is absent.
        /// </summary>
        public static int? CheckForVersionOverride(string versioningName)
        {
            if (!Enabled)
            {
                return null;
            }

            int mappedVersion;
            if (ServerVersionMapping != null && ServerVersionMapping.TryGetValue(versioningName, out mappedVersion))
            {
                return mappedVersion;
            }

            return 1;
        }

        public static int GetVersionFromSerializedXml(XmlNode rootNode)
        {
            int version = 1;

            if (rootNode != null && rootNode.Attributes != null)
            {
                XmlNode versionAttribute = rootNode.Attributes.GetNamedItem(VersionAttributeName);
                // A failed TryParse leaves version at 0, so it is reset to 1 here. A null root or
                // a node without attributes also yields 1.
                if (versionAttribute == null || !int.TryParse(versionAttribute.Value, out version))
                {
                    version = 1;
                }
            }

            return version;
        }

        /// <summary>
        /// Both the main pair and the custom pair must pass.
        /// </summary>
        public static bool AreAllVersionsSupportedForUser(bool internalUser)
        {
            return IsVersionSupportedForUser(ServerVersion, ApplicationVersion, internalUser)
                && IsVersionSupportedForUser(ServerCustomVersion, ApplicationCustomVersion, internalUser);
        }

        /// <summary>
        /// resetVersioning is written only for the two known file names and reports whether the new
        /// server version differs from the stored one; an unknown file returns false and leaves it
        /// unchanged.
        /// </summary>
        public static bool IsNewServerVersionSupportedForUser(string versionFile, string newServerVersion, bool internalUser, ref bool resetVersioning)
        {
            bool supported = true;
            Version newVersion = LoadVersion(newServerVersion);

            switch (versionFile)
            {
                case APP_VERSION_FILE:
                    supported = IsVersionSupportedForUser(newVersion, ApplicationVersion, internalUser);
                    resetVersioning = newVersion != ServerVersion;
                    break;
                case CUSTOM_APP_VERSION_FILE:
                    supported = IsVersionSupportedForUser(newVersion, ApplicationCustomVersion, internalUser);
                    resetVersioning = newVersion != ServerCustomVersion;
                    break;
                default:
                    supported = false;
                    break;
            }

            return supported;
        }

        private static bool IsVersionSupportedForUser(Version newVersion, Version oldVersion, bool internalUser)
        {
            bool supported = true;

            if (newVersion != oldVersion)
            {
                if (!Enabled)
                {
                    supported = false;
                }
                else if (internalUser)
                {
                    supported = false;
                }
                else if (VersionGreaterThan(newVersion, oldVersion))
                {
                    supported = false;
                }
            }

            return supported;
        }

        public static bool ServerVersionsDiffer(string versionFile, string newServerVersion)
        {
            bool differ = false;

            if (Enabled)
            {
                Version newVersion = LoadVersion(newServerVersion);

                switch (versionFile)
                {
                    case APP_VERSION_FILE:
                        differ = newVersion != ServerVersion;
                        break;
                    case CUSTOM_APP_VERSION_FILE:
                        differ = newVersion != ServerCustomVersion;
                        break;
                    default:
                        differ = false;
                        break;
                }
            }

            return differ;
        }

        public static string GetAutoloaderLogMessage()
        {
            string localVersion = ApplicationVersion == null ? string.Empty : ApplicationVersion.ToString();
            string localCustomVersion = ApplicationCustomVersion == null ? string.Empty : ApplicationCustomVersion.ToString();
            string serverVersion = ServerVersion == null ? string.Empty : ServerVersion.ToString();
            string serverCustomVersion = ServerCustomVersion == null ? string.Empty : ServerCustomVersion.ToString();

            StringBuilder message = new StringBuilder();
            message.Append("Versioning information initialized:");
            message.Append(" enabled=").Append(Enabled);
            message.Append(" server(v:").Append(serverVersion).Append(" cv:").Append(serverCustomVersion).Append(')');
            message.Append(" local(v:").Append(localVersion).Append(" cv:").Append(localCustomVersion).Append(')');

            if (ServerVersionMapping == null)
            {
                message.Append(" mapping(null)");
            }
            else if (ServerVersionMapping.Count == 0)
            {
                message.Append(" mapping(empty)");
            }
            else
            {
                message.Append(" mapping(");
                foreach (KeyValuePair<string, int> kvp in ServerVersionMapping)
                {
                    message.Append(kvp.Key).Append('=').Append(kvp.Value).Append(", ");
                }
                // Drops the trailing ", ", so {A=2, B=3} prints as " mapping(A=2, B=3)".
                message.Remove(message.Length - 2, 2);
                message.Append(")");
            }

            return message.ToString();
        }

        private static int CompareVersions(Version A, Version B)
        {
            int result;

            if (A == null)
            {
                result = B == null ? 0 : -1;
            }
            else if (B == null)
            {
                result = 1;
            }
            else
            {
                if (A.Major <= 3)
                {
                    A = new Version(A.Build, A.Revision);
                }

                if (B.Major <= 3)
                {
                    B = new Version(B.Build, B.Revision);
                }

                result = A.CompareTo(B);
            }

            return result;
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
            Version version;

            if (string.IsNullOrEmpty(VersionText))
            {
                version = new Version(DefaultVersionNumber);
            }
            else
            {
                string[] parts = VersionText.Split(new char[] { '.' });

                // A single number such as "7" becomes 7.0.0.0.
                if (parts.Length == 1)
                {
                    version = new Version(int.Parse(parts[0]), 0, 0, 0);
                }
                else if (parts.Length == 5)
                {
                    int majorRevision = int.Parse(parts[3]);
                    int minorRevision = int.Parse(parts[4]);

                    if (majorRevision == 0 || minorRevision > 0)
                    {
                        version = new Version(int.Parse(parts[0]), int.Parse(parts[1]), int.Parse(parts[2]), majorRevision * 65536 + minorRevision);
                    }
                    else
                    {
                        version = new Version(int.Parse(parts[0]), int.Parse(parts[1]), 0, majorRevision * 65536);
                    }
                }
                else
                {
                    // Other part counts go to Version's own parser; this, and int.Parse above,
                    // throw on non-numeric text.
                    version = new Version(VersionText);
                }

                // Parts missing from two- or three-part text read as -1. For example, "1.2" has
                // Build and Revision -1 and is rebuilt below as 1.2.0.0.
                if (version.Major < 0 || version.Minor < 0 || version.Build < 0 || version.MinorRevision < 0 || version.MajorRevision < 0)
                {
                    int majorRevision = version.MajorRevision;
                    if (majorRevision < 0)
                    {
                        majorRevision = 0;
                    }

                    // Keeps the low 16 bits of the revision; an undefined (-1) revision gives 0
                    // instead.
                    int minorRevision = version.Revision & 0xFFFF;
                    if (version.Revision < 0)
                    {
                        minorRevision = 0;
                    }

                    version = new Version(
                        version.Major < 0 ? 0 : version.Major,
                        version.Minor < 0 ? 0 : version.Minor,
                        version.Build < 0 ? 0 : version.Build,
                        majorRevision * 65536 + minorRevision);
                }
            }

            return version;
        }

        /// <summary>
        /// Reverses the five-part packing for display, so "1.2.3.262149" shows as "1.2.3.4.5". Text
        /// whose MajorRevision is 0 comes back unchanged, and unparsable text throws from
        /// CreateVersionFromText.
        /// </summary>
        public static string FormatCustomerVersionString(string versionText)
        {
            if (!string.IsNullOrEmpty(versionText))
            {
                Version version = CreateVersionFromText(versionText);
                if (version.MajorRevision > 0)
                {
                    versionText = string.Format("{0}.{1}.{2}.{3}.{4}", version.Major, version.Minor, version.Build, version.MajorRevision, version.MinorRevision);
                }
            }

            return versionText;
        }
    }//class
}//namespace
