/*
 * Reads a version string from a text file of up to three lines. The first line is the version and
 * the second is read and ignored. The third, if present and requested, is a friendly version that
 * replaces the first.
 */
using System.IO;
using WeltaRia.VersionInfo.resources;

namespace WeltaRia.VersionInfo
{
    public static class VersionInfoLogic
    {
        public static string GetVersionInfoFromFile(string fileToRead, bool useFriendlyName)
        {
            string appVersion = Strings.InfoIsMissing;
            if (File.Exists(fileToRead))
            {
                using (StreamReader reader = new StreamReader(fileToRead))
                {
                    // Retrieve version 
                    appVersion = reader.ReadLine();
                    if (reader.Peek() >= 0)
                    {
                        // Retrieve 'Regular' or 'Thin Client' version
                        reader.ReadLine();
                        if (useFriendlyName && reader.Peek() >= 0)
                        {
                            // Retrieve 'Friendly' version number
                            appVersion = reader.ReadLine();
                        }
                    }
                }
            }
            return appVersion;
        }
    }
}
