// FENMEROApplicationVersions, used by 072's ApplicationVersions: the application versions the quote service reports,
// read from its XML.
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class FENMEROApplicationVersions
    {
        /// <summary>
        /// Each application's name and the version the server holds for it.
        /// </summary>
        public List<NameValuePair> Versions { get; set; } = new List<NameValuePair>();

        public void LoadSerialization(string xml)
        {
            XmlPropertySerialization.LoadInto(xml, this);
        }

        public int Count
        {
            get { return Versions.Count; }
        }

        /// <summary>The i-th application and its version (a copy: change it through Add).</summary>
        public FENMEROApplicationVersion this[int index]
        {
            get { return new FENMEROApplicationVersion { Name = Versions[index].Name, Version = Versions[index].Value }; }
        }

        public void Add(FENMEROApplicationVersion version)
        {
            Versions.Add(new NameValuePair { Name = version.Name, Value = version.Version });
        }

        /// <summary>The applications of this list whose version differs from (or is missing in) the other list.</summary>
        public FENMEROApplicationVersionDifferences GetDifferences(FENMEROApplicationVersions other)
        {
            FENMEROApplicationVersionDifferences differences = new FENMEROApplicationVersionDifferences();
            foreach (NameValuePair version in Versions)
            {
                NameValuePair held = other?.Versions.Find(v => v.Name == version.Name);
                if (held == null || held.Value != version.Value)
                    differences.Add(new FENMEROApplicationVersion { Name = version.Name, Version = version.Value });
            }
            return differences;
        }

        /// <summary>
        /// Compares the versions the server holds with the ones of this machine, by application. foundNewVersion: the
        /// server holds a newer version of one. invalidSettings: one can't be compared (missing here, or not a version
        /// number) or is newer here than on the server. newApplicationVersion is set (and stays set once set) when this
        /// machine must move to the server's versions: a manufacturer's (internal) user on any difference, other users
        /// on a newer one.
        /// </summary>
        public static void CheckApplicationVersion(FENMEROApplicationVersions serverVersions, FENMEROApplicationVersions localVersions, bool manufacturer,
            ref bool foundNewVersion, ref bool invalidSettings, ref bool newApplicationVersion)
        {
            foreach (NameValuePair server in serverVersions.Versions)
            {
                NameValuePair local = localVersions.Versions.Find(v => v.Name == server.Name);
                System.Version serverVersion, localVersion;
                if (local == null || !System.Version.TryParse(server.Value, out serverVersion) || !System.Version.TryParse(local.Value, out localVersion))
                {
                    invalidSettings = true;
                    continue;
                }
                int compare = serverVersion.CompareTo(localVersion);
                if (compare > 0)
                    foundNewVersion = true;
                else if (compare < 0)
                    invalidSettings = true;
                if (compare > 0 || (manufacturer && compare != 0))
                    newApplicationVersion = true;
            }
        }

        public class NameValuePair
        {
            public string Name { get; set; }
            public string Value { get; set; }
        }
    }
}
