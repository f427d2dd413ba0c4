/*
 * Checks an XML specification for a given database version. The root must hold a Database element
 * whose Versions children are each tagged with a set number and list version nodes.
 * FindDatabaseVersion loads the XML, FindVersionsElement picks the Versions element for the set,
 * and VerifyDBVersion scans it for the version and hands back that version's Tables node by ref.
 * VerifyFile is separate: it confirms a file exists and, unless it will only be read, lacks the
 * ReadOnly attribute.
 */
using System;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Provides static helper methods for checking database versions
    ///   against a specification defined in XML.
    /// </summary>
    public static class DBSchemaUpdaterStatic
    {
        /// <summary>
        /// Loads the XML from the given path or URI and defers to the XmlDocument overload;
        /// XmlDocument.Load throws on a missing file or malformed XML, and that exception reaches
        /// the caller.
        /// </summary>
        public static bool FindDatabaseVersion(string xmlLocation, int version, int SetNumber)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(xmlLocation);
            return FindDatabaseVersion(xmlDoc, version, SetNumber);
        }

        /// <summary>
        /// Returns false when no Versions element matches the set; the Tables node that
        /// VerifyDBVersion finds is discarded, so only the found flag comes back.
        /// </summary>
        public static bool FindDatabaseVersion(XmlDocument xmlDocument, int version, int SetNumber)
        {
            XmlElement versionsElem = FindVersionsElement(xmlDocument, SetNumber);
            bool found = false;
            if (versionsElem != null)
            {
                XmlNode tablesNode = null;
                found = VerifyDBVersion(version, versionsElem, ref tablesNode);
            }
            return found;
        }

        /// <summary>
        /// Stops at the first matching child, so if a version is listed twice only the first
        /// entry's Tables node is returned.
        /// </summary>
        public static bool VerifyDBVersion(int targetVersion, XmlNode versionsNode, ref XmlNode tablesNode)
        {
            bool found = false;

            foreach (XmlNode versionNode in versionsNode.ChildNodes)
            {
                // Every child must be an element with at least one attribute. The first attribute,
                // whatever its name, is compared as text with the version in decimal form, so
                // version 3 matches "3" but not "03".
                if (versionNode.Attributes.Item(0).Value == targetVersion.ToString())
                {
                    found = true;
                    // tablesNode is assigned only on a match; when nothing matches, the caller's
                    // value is left as it was.
                    tablesNode = versionNode.SelectSingleNode("Tables");
                    break;
                }
            }

            return found;
        }

        public static XmlElement FindVersionsElement(XmlDocument xmlDocument, int SetNumber)
        {
            XmlElement versionsElem = null;

            /*  Searches the "Versions" elements under the Database element for
             *  the one whose "set" attribute matches the requested set number.
             *  A "Versions" element without a "set" attribute is treated as set
             *  zero. If no match is found, null is returned.
            */
            XmlNode dbNode = xmlDocument.DocumentElement.SelectSingleNode("Database");
            versionsElem = null;
            // SelectNodes with a plain name looks only at direct children of Database, and the
            // loop breaks at the first match, so a later Versions element with the same set is
            // ignored.
            foreach (XmlNode xn in dbNode.SelectNodes("Versions"))
            {
                var xe = xn as XmlElement;
                if (xe != null)
                {
                    bool isMatch = false;
                    XmlAttribute setAttr = xe.Attributes.GetNamedItem("set") as XmlAttribute;
                    if (setAttr == null)
                    {
                        isMatch = (SetNumber == 0);
                    }
                    else
                    {
                        int num;
                        // A set value that isn't an integer, such as "a", never matches any set
                        // number, not even zero.
                        isMatch = (int.TryParse(setAttr.Value, out num) && num == SetNumber);
                    }
                    if (isMatch)
                    {
                        versionsElem = xe;
                        break;
                    }
                }
            }
            return versionsElem;
        }

        /// <summary>
        /// Returns true when the file exists and either bReadOnly is true or the ReadOnly attribute
        /// is clear. Every other path throws, so false is never actually returned.
        /// </summary>
        public static bool VerifyFile(string sFile, bool bReadOnly)
        {
            bool bRet = false;

            if (System.IO.File.Exists(sFile))
            {
                if (bReadOnly)
                {
                    bRet = true;
                }
                else
                {
                    // Masks the ReadOnly bit out of the attribute flags; zero means the attribute
                    // is clear.
                    if ((System.IO.File.GetAttributes(sFile) & System.IO.FileAttributes.ReadOnly) == 0)
                    {
                        bRet = true;
                    }
                    else
                    {
                        bRet = false;
                        string msg = "Cannot update file [" + sFile +
                            "] as it is read-only.";
                        string location = String.Format("DBSchemaUpdater.VerifyFile");
                        // The method name goes on a second line of the message as a location hint.
                        Exception e = new Exception(msg +
                            Environment.NewLine + location);
                        throw e;
                    }
                }
            }
            else
            {
                bRet = false;
                string msg = "File [" + sFile +
                    "] doesn't exist.";
                string location = String.Format("DBSchemaUpdater.VerifyFile");
                Exception e = new Exception(msg +
                    Environment.NewLine + location);
                throw e;

            }

            return bRet;
        }
    }
}
