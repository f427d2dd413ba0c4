/*
 * Records which version a machine reached for a brand, and serializes single records and
 * session-tagged lists of them as XML strings. AutoLoaderUpdateLogList.GetSerialization puts each
 * record's own XML output inside a Logs element. Its LoadSerialization walks that element and has
 * each new record parse one child node. A comparer treats records as duplicates when machine,
 * brand and version match. XmlSettingHelper supplies the writer settings that
 * AutoloaderServerSideUpdateRecord uses for its nested XML fragments.
 */
using System;
using System.Xml;
using System.Text;
using System.Collections.Generic;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class AutoLoaderUpdateLog
    {
        private const short m_iBinarySerializeVersion = 1;

        public Guid MachineID { get; set; }
        public Int32 BrandID { get; set; }

        public Int32 Version { get; set; }
        public VersionType LogType { get; set; }

        public DateTime LastUpdated { get; set; }

        public AutoLoaderUpdateLog()
        {

        }
        public AutoLoaderUpdateLog(Guid machineID, Int32 brandID, Int32 version, VersionType logType, DateTime lastUpdated)
        {
            this.MachineID = machineID;
            this.BrandID = brandID;
            this.Version = version;
            this.LogType = logType;
            this.LastUpdated = lastUpdated;


        }

        /// <summary>
        /// Builds an indented fragment with no XML declaration, so the list writer can paste it in
        /// with WriteRaw.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings oSettings = new XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            using (XmlWriter oXmlWriter = XmlWriter.Create(sb, oSettings))
            {
                IFormatProvider provider = CultureInfo.InvariantCulture;
                oXmlWriter.WriteStartElement("AutoLoaderUpdateLog");

                //BrandID
                oXmlWriter.WriteStartElement("BrandID");
                oXmlWriter.WriteString(this.BrandID.ToString());
                oXmlWriter.WriteEndElement();

                //MachineID
                oXmlWriter.WriteStartElement("MachineID");
                oXmlWriter.WriteString(this.MachineID.ToString());
                oXmlWriter.WriteEndElement();


                //Version
                oXmlWriter.WriteStartElement("Version");
                oXmlWriter.WriteString(this.Version.ToString());
                oXmlWriter.WriteEndElement();

                //Log Type
                oXmlWriter.WriteStartElement("LogType");
                // Writes LogType as its integer value rather than its name, so the reader's
                // int.TryParse can restore it.
                oXmlWriter.WriteString(((int)this.LogType).ToString());
                oXmlWriter.WriteEndElement();

                //LastUpdated
                oXmlWriter.WriteStartElement("LastUpdated");
                // The invariant culture writes the date in its general form, month/day/year then
                // 24-hour time down to whole seconds, so fractions of a second are lost on a round
                // trip.
                oXmlWriter.WriteString(this.LastUpdated.ToString(provider));
                oXmlWriter.WriteEndElement();

                oXmlWriter.WriteEndElement();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Null or empty input leaves the object unchanged, and malformed XML makes LoadXml throw.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            if (string.IsNullOrEmpty(serialization))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(serialization);
            LoadSerialization(x.DocumentElement);
        }

        /// <summary>
        /// Overwrites only fields whose element is present and parses, so others keep their current
        /// values, such as Guid.Empty and zero on a new object. Element names are matched
        /// case-sensitively.
        /// </summary>
        public void LoadSerialization(XmlNode root)
        {
            if (root == null)
                return;
            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
            foreach (XmlNode node in root.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string xmlElementName = node.Name;
                    switch (xmlElementName)
                    {
                        case "BrandID":
                            {
                                int result;
                                if (int.TryParse(node.InnerText, out result))
                                {
                                    BrandID = result;
                                }
                                break;
                            }
                        case "MachineID":
                            {
                                if (!string.IsNullOrEmpty(node.InnerText))
                                {
                                    // Non-empty text that is not a valid GUID makes the Guid
                                    // constructor throw, while the numeric fields silently skip
                                    // bad text.
                                    MachineID = new Guid(node.InnerText);
                                }
                                break;
                            }
                        case "Version":
                            {
                                int result;
                                if (int.TryParse(node.InnerText, out result))
                                {
                                    Version = result;
                                }
                                break;
                            }

                        case "LogType":
                            {
                                int result;
                                if (int.TryParse(node.InnerText, out result))
                                {
                                    // Accepts any integer and casts it to the enum without
                                    // checking that it names a defined member.
                                    LogType = (ZALDETIA.AutoloaderLib.Shared.VersionType)result;
                                }
                                break;
                            }
                        case "LastUpdated":
                            {
                                DateTime result;
                                // Parses with the same invariant culture used for writing, so the
                                // month-first layout reads back correctly whatever the machine's
                                // regional settings.
                                if (DateTime.TryParse(node.InnerText, provider, DateTimeStyles.None, out result))
                                {
                                    LastUpdated = result;
                                }
                                break;
                            }
                    }
                }
            }
        }
    }

    /// <summary>
    /// A list of update logs tagged with an optional session ID, with its own XML wrapper around
    /// the records.
    /// </summary>
    public class AutoLoaderUpdateLogList : List<AutoLoaderUpdateLog>
    {
        public const string SerializationName = "AutoLoaderUpdateLogList"; 
        public const Int32 SerializationVersion = 1;
        public string SessionID { get; set; }


        public AutoLoaderUpdateLogList() { }

        public AutoLoaderUpdateLogList(string sessionID)
        {
            this.SessionID = sessionID;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings oSettings = new XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            using (XmlWriter oXmlWriter = XmlWriter.Create(sb, oSettings))
            {
                IFormatProvider provider = CultureInfo.InvariantCulture;
                oXmlWriter.WriteStartElement(AutoLoaderUpdateLogList.SerializationName);
                // LoadSerialization does not read this Version attribute back.
                oXmlWriter.WriteAttributeString("Version", AutoLoaderUpdateLogList.SerializationVersion.ToString());
                if (!string.IsNullOrEmpty(this.SessionID))
                {
                    oXmlWriter.WriteStartElement("SessionID");
                    oXmlWriter.WriteString(this.SessionID.ToString());
                    oXmlWriter.WriteEndElement();
                }

                oXmlWriter.WriteStartElement("Logs");

                foreach (AutoLoaderUpdateLog log in this)
                {
                    // Each record's XML is pasted unchecked, and the result is well formed because
                    // the record writer produces one complete element with no declaration.
                    oXmlWriter.WriteRaw(log.GetSerialization());
                }

                oXmlWriter.WriteEndElement();
                oXmlWriter.WriteEndElement();
            }
            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;
            XmlDocument x = new XmlDocument();
            x.LoadXml(xml);
            LoadSerialization(x.DocumentElement);
        }

        /// <summary>
        /// Adds to whatever the list already holds instead of replacing it, and sets SessionID only
        /// when that element exists. Elements other than SessionID and Logs are ignored.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }


            foreach (XmlNode oXmlNode in rootNode.ChildNodes)
            {
                if (oXmlNode.NodeType == XmlNodeType.Element)
                {
                    switch (oXmlNode.Name)
                    {
                        case "SessionID":
                            this.SessionID = oXmlNode.InnerText;
                            break;
                        case "Logs":
                            if (oXmlNode.HasChildNodes)
                            {
                                // Each child of Logs becomes one record whatever its element name,
                                // and fields missing from that child keep their defaults.
                                foreach (XmlNode itemNode in oXmlNode.ChildNodes)
                                {
                                    AutoLoaderUpdateLog record = new AutoLoaderUpdateLog();
                                    record.LoadSerialization(itemNode);
                                    this.Add(record);
                                }
                            }
                            break;
                    }
                }
            }

        }
    }

    /// <summary>
    /// Two logs are equal when machine, brand and version match, and LogType and LastUpdated are
    /// ignored. So two logs that differ only in timestamp count as one in Distinct or a HashSet.
    /// </summary>
    public class AutoLoaderUpdateLogComparer : IEqualityComparer<AutoLoaderUpdateLog>
    {
        public bool Equals(AutoLoaderUpdateLog x, AutoLoaderUpdateLog y)
        {
            if (x.MachineID == y.MachineID && x.BrandID == y.BrandID && x.Version == y.Version)
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        public int GetHashCode(AutoLoaderUpdateLog obj)
        {
            // Joins the same three fields that Equals compares, so equal logs always give equal
            // strings and hashes. With no separator, brand 12 with version 3 and brand 1 with
            // version 23 both end in "123"; this only causes a shared hash, never a wrong
            // equality.
            string hash = obj.MachineID.ToString() + obj.BrandID.ToString() + obj.Version.ToString();
            return hash.GetHashCode();
        }
    }

    public static class XmlSettingHelper
    {
        /// <summary>
        /// Returns a new settings object on each call, so a caller can change it without affecting
        /// others. Auto conformance lets the writer accept either a full document or a fragment.
        /// </summary>
        public static XmlWriterSettings GetSettings()
        {
            return new XmlWriterSettings()
            {
                Indent = true,
                OmitXmlDeclaration = true,
                ConformanceLevel = ConformanceLevel.Auto,

            };
        }
    }
}
