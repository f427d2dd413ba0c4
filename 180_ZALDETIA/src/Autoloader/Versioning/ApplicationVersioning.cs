/*
 * Holds process-wide versioning state and decides whether local application versions match what a
 * server reports. InitializeLocalVersioning reads the standard and custom application versions
 * from the first line of two version files in a root directory. InitializeServerVersioning takes
 * the server's standard and custom versions, a name-to-number mapping and the enabled flag from a
 * VersioningInitializationOutput. The support checks, difference checks and per-name version
 * overrides all read that shared static state, so both initializers should run before them.
 * Version text becomes a System.Version through CreateVersionFromText, and ordering goes through
 * CompareVersions, which compares versions with major 3 or less by their build and revision.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using ZALDETIA.Autoloader.Versioning;

namespace ZALDETIA.Autoloader.Versioning
{
    public static class ApplicationVersioning
    {
        #region const variables
        public const string VersionAttributeName = "version";
        public const string DefaultVersionNumber = "0.0.0.0";
        public const string APP_VERSION_FILE = "FENMERO_App.ver";
        public const string CUSTOM_APP_VERSION_FILE = "FENMERO_CustomApp.ver";
        #endregion

        #region global variables

        private static string sRootDirectory;

        public static bool Initialized { get; private set; }
        public static bool Enabled { get; private set; }


        public static Dictionary<string, int> ServerVersionMapping { get; private set; }

        public static Version ServerVersion { get; private set; }
        public static Version ServerCustomVersion { get; private set; }


        public static Version ApplicationVersion { get; private set; }

        public static Version ApplicationCustomVersion { get; private set; }

        #endregion

        public static void InitializeLocalVersioning(string rootDirectory)
        {
            sRootDirectory = rootDirectory;

            ApplicationVersion = LoadVersion(ReadVersionFile(sRootDirectory + @"\" + APP_VERSION_FILE));
            ApplicationCustomVersion = LoadVersion(ReadVersionFile(sRootDirectory + @"\" + CUSTOM_APP_VERSION_FILE));
        }

        public static void InitializeServerVersioning(VersioningInitializationOutput serverOuput)
        {
            // Initialized becomes true even when serverOuput is null. In that case the server
            // versions, mapping and Enabled keep their previous values.
            Initialized = true;

            if (serverOuput != null)
            {
                ServerVersion = LoadVersion(!string.IsNullOrEmpty(serverOuput.ServerVersion) ? serverOuput.ServerVersion : DefaultVersionNumber);
                ServerCustomVersion = LoadVersion(!string.IsNullOrEmpty(serverOuput.ServerCustomVersion) ? serverOuput.ServerCustomVersion : DefaultVersionNumber);
                // The dictionary reference is shared with serverOuput rather than copied, so later
                // changes made through serverOuput are seen by CheckForVersionOverride.
                ServerVersionMapping = serverOuput.ServerVersionMapping;
                Enabled = serverOuput.VersioningEnabled;
            }
        }

        /// <summary>
        /// Only clears Initialized; Enabled, the server versions and the mapping stay as they were.
        /// </summary>
        public static void ResetServerVersioning()
        {
            Initialized = false;
        }

        public static string ReadVersionFile(string directory, string fileName)
        {
            string retVersion = DefaultVersionNumber;
            if (!string.IsNullOrEmpty(directory) && !string.IsNullOrEmpty(fileName))
            {
                retVersion = ReadVersionFile(directory + @"\" + fileName);
            }

            return retVersion;
        }
        public static string ReadVersionFile(string pathAndFile)
        {
            string retVersion = DefaultVersionNumber;
            if (File.Exists(pathAndFile))
            {
                using (StreamReader sr = new StreamReader(pathAndFile))
                {
                    string line = sr.ReadLine();
                    if (line != null)
                        retVersion = line.Trim();
                }
            }

            return retVersion;
        }

        public static Version LoadVersion(string versionNumber)
        {
            Version retVer = CreateVersionFromText(DefaultVersionNumber);

            if (!string.IsNullOrEmpty(versionNumber))
            {
                try
                {
                    retVer = CreateVersionFromText(versionNumber);
                }
                catch { }
            }

            return retVer;
        }

        /// <summary>
        /// Gives the serialization version to write for a named type. It returns null when
        /// versioning is disabled, the mapped number when the name is in ServerVersionMapping, and
        /// 1 otherwise.
        /// </summary>
        public static int? CheckForVersionOverride(string versioningName)
        {
            if (!Enabled)
                return null;

            int tempInt;
            if (ServerVersionMapping != null && ServerVersionMapping.TryGetValue(versioningName, out tempInt))
                return tempInt;

            return 1;
        }

        /// <summary>
        /// Reads the version attribute from a serialized root element, defaulting to 1. The reset
        /// to 1 is needed because a failed TryParse sets retVal to 0, so version="x" gives 1 while
        /// version="3" gives 3.
        /// </summary>
        public static int GetVersionFromSerializedXml(XmlNode rootNode)
        {
            int retVal = 1;

            if (rootNode != null && rootNode.Attributes != null)
            {
                XmlNode vNode = rootNode.Attributes.GetNamedItem(ApplicationVersioning.VersionAttributeName);
                if (vNode == null || !int.TryParse(vNode.Value, out retVal))
                {
                    retVal = 1;
                }
            }
            return retVal;
        }

        /// <summary>
        /// True only when both the standard and the custom server versions pass
        /// IsVersionSupportedForUser against the local ones.
        /// </summary>
        public static bool AreAllVersionsSupportedForUser(bool internalUser)
        {
            return (IsVersionSupportedForUser(ServerVersion, ApplicationVersion, internalUser)
                && IsVersionSupportedForUser(ServerCustomVersion, ApplicationCustomVersion, internalUser));
        }

        /// <summary>
        /// resetVersioning reports whether the new server version differs from the one stored at
        /// initialization. For an unrecognized file name the result is false and resetVersioning is
        /// left unchanged.
        /// </summary>
        public static bool IsNewServerVersionSupportedForUser(string versionFile, string newServerVersion, bool internalUser, ref bool resetVersioning)
        {
            bool serverSupports = true;
            Version newVersion = LoadVersion(newServerVersion);
            switch (versionFile)
            {
                case APP_VERSION_FILE:
                    serverSupports = IsVersionSupportedForUser(newVersion, ApplicationVersion, internalUser);
                    resetVersioning = newVersion != ServerVersion;
                    break;
                case CUSTOM_APP_VERSION_FILE:
                    serverSupports = IsVersionSupportedForUser(newVersion, ApplicationCustomVersion, internalUser);
                    resetVersioning = newVersion != ServerCustomVersion;
                    break;
                default:
                    serverSupports = false;
                    break;
            }

            return serverSupports;

        }

        private static bool IsVersionSupportedForUser(Version newVersion, Version oldVersion, bool internalUser)
        {
            bool returnVal = true;

            //We want to watch for the difference in version here since we could have had versioning enabled, then disabled it
            if (newVersion != oldVersion)
            {
                if (!Enabled)
                {
                    returnVal = false;
                }
                else if (internalUser)
                {
                    returnVal = false;
                }
                else if (VersionGreaterThan(newVersion, oldVersion))
                {
                    returnVal = false;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// False whenever versioning is disabled or the file name is not one of the two version
        /// files. Otherwise it compares the new text, parsed by LoadVersion, with the stored server
        /// version.
        /// </summary>
        public static bool ServerVersionsDiffer(string versionFile, string newServerVersion)
        {
            bool returnVal = false;
            if (Enabled)
            {
                Version newVersion = LoadVersion(newServerVersion);
                switch (versionFile)
                {
                    case APP_VERSION_FILE:
                        returnVal = newVersion != ServerVersion;
                        break;
                    case CUSTOM_APP_VERSION_FILE:
                        returnVal = newVersion != ServerCustomVersion;
                        break;
                    default:
                        returnVal = false;
                        break;
                }
            }

            return returnVal;
        }


        /// <summary>
        /// Null versions print as empty text here, unlike the Build*Message methods, which print
        /// 0.0.0.0.
        /// </summary>
        public static string GetAutoloaderLogMessage()
        {
            string appVersion = (ApplicationVersion == null) ? string.Empty : ApplicationVersion.ToString();
            string appCustomVersion = (ApplicationCustomVersion == null) ? string.Empty : ApplicationCustomVersion.ToString();
            string srvVersion = (ServerVersion == null) ? string.Empty : ServerVersion.ToString();
            string srvCustomVersion = (ServerCustomVersion == null) ? string.Empty : ServerCustomVersion.ToString();

            StringBuilder returnVal = new StringBuilder();
            returnVal.Append("Versioning information initialized:");
            returnVal.Append(" enabled=").Append(ApplicationVersioning.Enabled);
            returnVal.Append(" server(v:").Append(srvVersion).Append(" cv:").Append(srvCustomVersion).Append(')');
            returnVal.Append(" local(v:").Append(appVersion).Append(" cv:").Append(appCustomVersion).Append(')');

            if (ServerVersionMapping == null)
            {
                returnVal.Append(" mapping(null)");
            }
            else if (ServerVersionMapping.Count == 0)
            {
                returnVal.Append(" mapping(empty)");
            }
            else
            {
                returnVal.Append(" mapping(");
                // Entries follow the dictionary's enumeration order, each followed by ", ", and
                // the trailing separator is then removed. For example, {A=2, B=3} gives "
                // mapping(A=2, B=3)". The Remove relies on this branch having at least one entry.
                foreach (KeyValuePair<string, int> versionValue in ServerVersionMapping)
                {
                    returnVal.Append(versionValue.Key).Append('=').Append(versionValue.Value).Append(", ");
                }
                returnVal.Remove(returnVal.Length - 2, 2);
                returnVal.Append(")");
            }

            return returnVal.ToString();
        }

        public static string BuildLocalVersioningMessage()
        {
            string localVersion = (ApplicationVersion == null) ? DefaultVersionNumber : ApplicationVersion.ToString();
            string localCustomVersion = (ApplicationCustomVersion == null) ? DefaultVersionNumber : ApplicationCustomVersion.ToString();
            return "Local: standard = " + localVersion + "; custom  = " + localCustomVersion;
        }

        public static string BuildServerVersioningMessage()
        {
            string serverVersion = (ServerVersion == null) ? DefaultVersionNumber : ServerVersion.ToString();
            string serverCustomVersion = (ServerCustomVersion == null) ? DefaultVersionNumber : ServerCustomVersion.ToString();
            return "Server: standard = " + serverVersion + "; custom  = " + serverCustomVersion;
        }

        /// <summary>
        /// Orders two versions with null lowest: two nulls are equal, and null is less than any
        /// version.
        /// </summary>
        private static int CompareVersions(Version A, Version B)
        {
            //A case: null
            if (A == null)
            {
                //B case: null
                if (B == null)
                {
                    return 0;
                }
                //B case: not null
                else
                {
                    return -1;
                }
            }
            else
            {
                //A case: not null, B case: null
                if (B == null)
                {
                    return 1;
                }
                //A & B case: not null
                else
                {
                    //XPE supports version 1.0, but CE is stuck at 3.0
                    //A & B are created form texts, so only business objects will always have major & minor set: valid 
                    //or no specific versioning: 0.0.x.y
                    if (A.Major <= 3)
                        A = new Version(A.Build, A.Revision);
                    if (B.Major <= 3)
                        B = new Version(B.Build, B.Revision);

                    return A.CompareTo(B);
                }
            }
        }

        /// <summary>
        /// These four wrappers turn the sign from CompareVersions into a bool, so they share its
        /// null ordering and its handling of majors up to 3.
        /// </summary>
        public static bool VersionGreaterThan(Version A, Version B)
        {
            return (CompareVersions(A, B) > 0);
        }

        public static bool VersionGreaterThanOrEqualTo(Version A, Version B)
        {
            return (CompareVersions(A, B) >= 0);
        }

        public static bool VersionLessThan(Version A, Version B)
        {
            return (CompareVersions(A, B) < 0);
        }

        public static bool VersionLessThanOrEqualTo(Version A, Version B)
        {
            return (CompareVersions(A, B) <= 0);
        }

        public static Version CreateVersionFromText(string VersionText)
        {
            Version ret;

            if (string.IsNullOrEmpty(VersionText))
                ret = new Version(DefaultVersionNumber);
            else
            {
                string[] versionParts = VersionText.Split('.');
                if (versionParts.Length == 1)
                {
                    //This appears to come from rounded off CMDC or BizObject versions...these should be major.minor.0.0
                    ret = new Version(int.Parse(versionParts[0]), 0, 0, 0);
                }
                else if (versionParts.Length == 5)
                {
                    //This appears to come from a PK getting/setting the major.minor.PKversion.0 throws too large error
                    int minRevMinor = int.Parse(versionParts[3]);
                    // The revision packs part four into its high 16 bits and part five into the
                    // low 16 bits, i.e. part four times 65536 plus part five. Example: "1.2.3.4.5"
                    // gives 1.2.3.262149, while "1.2.3.4.0" takes the else branch and gives
                    // 1.2.0.262144 with the build dropped.
                    int minRevMax = int.Parse(versionParts[4]);
                    //If the minor minor rev does not have a majorRev (0) but the major rev does (> 0)
                    //Then we want to make the versions both minors OR both majors
                    //XPE cannot handle one without the other
                    if (minRevMinor == 0 || minRevMax > 0)
                        ret = new Version(int.Parse(versionParts[0]), int.Parse(versionParts[1]), int.Parse(versionParts[2]), (minRevMinor * 65536) + minRevMax);
                    else
                        ret = new Version(int.Parse(versionParts[0]), int.Parse(versionParts[1]), 0, (minRevMinor * 65536));
                }
                else
                {
                    ret = new Version(VersionText);
                }

                //Can't have negative here, so set it to zero
                if (ret.Major < 0
                    || ret.Minor < 0
                    || ret.Build < 0
                    || ret.MinorRevision < 0
                    || ret.MajorRevision < 0)
                {
                    int majorRev = ret.MajorRevision;
                    if (majorRev < 0)
                        majorRev = 0;
                    int minorRev = ret.MinorRevision;
                    if (minorRev < 0)
                        minorRev = 0;
                    ret = new Version(
                        ret.Major < 0 ? 0 : ret.Major,
                        ret.Minor < 0 ? 0 : ret.Minor,
                        ret.Build < 0 ? 0 : ret.Build,
                        (majorRev * 65536) + minorRev);
                }
            }

            return ret;
        }
    }
}
