using System.IO;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.TerminalServer;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Saves and loads autocomplete entries as an XML list of strings. A single static lock
    /// serializes every save and load in the process, whatever the file name.
    /// </summary>
    public static class AutoCompleteHelper
    {
        private static object m_oLockObject = new object();

        /// <summary>
        /// The filename where the user records are stored.
        /// </summary>
        public const string USERNAME_FILE = "UserEntries.xml";

        /// <summary>
        /// Stores the strings of a autocompletestringcollection to an xml file.
        /// </summary>
        /// <param name="sAutoCompleteFile">The filename to store the data in.</param>
        /// <param name="oACSC">The autocompletestringcollection to store.</param>
        public static void SaveData(string sAutoCompleteFile, AutoCompleteStringCollection oACSC)
        {
            lock (m_oLockObject)
            {
                string oAutoCompletePath = GetAutoCompletePath(sAutoCompleteFile);
                // A null or empty file name gives an empty path, and nothing is written.
                if (!string.IsNullOrEmpty(oAutoCompletePath))
                {
                    // Any failure, such as a read-only folder, is swallowed. The entries are then
                    // not saved and the caller is not told.
                    try
                    {
                        // create xml writer
                        XmlWriterSettings oSettings = new XmlWriterSettings();
                        oSettings.Indent = true;

                        // XmlWriter.Create replaces an existing file, so the saved list holds only
                        // the entries passed in this call.
                        using (XmlWriter oWriter = XmlWriter.Create(oAutoCompletePath, oSettings))
                        {
                            // write structure
                            oWriter.WriteStartDocument();
                            // ArrayOfString with string children is the layout XmlSerializer uses
                            // for a list of strings.
                            oWriter.WriteStartElement("ArrayOfString");

                            // write attributes. Needed to be compatible with former .net serialization
                            oWriter.WriteAttributeString("xmlns", "xsi", null, "http://www.w3.org/2001/XMLSchema-instance");
                            oWriter.WriteAttributeString("xmlns", "xsd", null, "http://www.w3.org/2001/XMLSchema");

                            // iterate list
                            foreach (string sEntry in oACSC)
                            {
                                oWriter.WriteElementString("string", sEntry);
                            }

                            oWriter.WriteEndElement();
                            oWriter.WriteEndDocument();
                        }
                    }
                    catch
                    {
                        // ignore
                    }
                }
            }
        }

        /// <summary>
        /// Loads data from an xml file to be imported into an autocompletestringcollection.
        /// </summary>
        /// <param name="sAutoCompleteFile">The name of the xml file to import the strings from.</param>
        /// <returns>AutoCompleteStringCollection, empty if file doesn't exist.</returns>
        public static AutoCompleteStringCollection LoadData(string sAutoCompleteFile)
        {
            lock (m_oLockObject)
            {
                AutoCompleteStringCollection oRetValue = new AutoCompleteStringCollection();

                string sPath = GetAutoCompletePath(sAutoCompleteFile);

                // A missing, unreadable or malformed file yields an empty collection.
                try
                {
                    if (!string.IsNullOrEmpty(sPath) && File.Exists(sPath))
                    {
                        XmlDocument oDoc = new XmlDocument();
                        // With no resolver, loading does not fetch external DTDs or entities.
                        oDoc.XmlResolver = null;
                        oDoc.Load(sPath);
                        // because of a bug with AutoCompleteStringCollection: when saving the collection
                        // the current position isn't saved, resulting in the collection still being "empty"
                        // this bug is there since .net 2.
                        foreach (XmlNode oSubNode in oDoc.DocumentElement.SelectNodes("string"))
                        {
                            if (oSubNode.NodeType == XmlNodeType.Element)
                                oRetValue.Add(oSubNode.InnerText);
                        }
                    }
                }
                catch
                {
                    // ignore
                }

                return oRetValue;
            }
        }

        /// <summary>
        /// Copies the entries into a new list, so callers get plain strings instead of the
        /// collection.
        /// </summary>
        public static IEnumerable<string> LoadDataAsStrings(string autoCompleteFile)
        {
            var collection = LoadData(autoCompleteFile);
            var result = new List<string>();

            foreach (var item in collection)
            {
                result.Add(item.ToString());
            }

            return result;
        }

        private static string GetAutoCompletePath(string sAutoCompleteFile)
        {
            string oRetValue = string.Empty;
            if (!string.IsNullOrEmpty(sAutoCompleteFile))
            {
                // Outside a terminal session the file sits beside the executable. In a session it
                // goes one folder above UserAppDataPath, so each user has a separate file that is
                // shared across application versions.
                if (!TerminalServer.TerminalServer.IsTerminalSession())
                {
                    oRetValue = Path.Combine(Application.StartupPath + @"\", sAutoCompleteFile);
                }
                else
                {
                    oRetValue = Path.Combine(Application.UserAppDataPath + "\\..", sAutoCompleteFile);
                }
            }

            return oRetValue;
        }
    }
}
