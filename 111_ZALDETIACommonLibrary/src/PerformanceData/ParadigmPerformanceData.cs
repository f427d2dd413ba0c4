/*
 * Gathers timed entries, operation totals, operation averages and custom-code entries with a
 * last-write time, and stores them as encrypted XML on disk. WriteFile serializes with
 * GetSerialization, encrypts and writes the bytes. LoadFromFile reverses those steps and hands the
 * text to LoadSerialization, so both depend on the same element names. This class writes a wrapper
 * element for each non-empty list and leaves each list's content to that list's own serializer. A
 * LastWrite of DateTime.MinValue means unset and is never written.
 */
using System;
using System.Text;
using System.IO;
using System.Globalization;
using System.Xml;

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    public class ParadigmPerformanceData
    {
        /// <summary>
        /// HasData and both serializers read Count on these lists directly, so each must be
        /// non-null; the constructor starts each one empty.
        /// </summary>
        TimedInfoList m_oTimedInfo;
        public TimedInfoList TimedInfo
        {
            get { return m_oTimedInfo; }
            set { m_oTimedInfo = value; }
        }
        OperationTotalsInfoList m_oOperationTotalsInfo;
        public OperationTotalsInfoList OperationTotalsInfo
        {
            get { return m_oOperationTotalsInfo; }
            set { m_oOperationTotalsInfo = value; }
        }
        OperationAverageInfoList m_oOperationAverages;
        public OperationAverageInfoList OperationAverages
        {
            get { return m_oOperationAverages; }
            set { m_oOperationAverages = value; }
        }
        CustomCodeInfoList m_oCustomCodeInfo;
        public CustomCodeInfoList CustomCodeInfo
        {
            get { return m_oCustomCodeInfo; }
            set { m_oCustomCodeInfo = value; }
        }
        DateTime m_dtLastWrite;
        public DateTime LastWrite
        {
            get { return m_dtLastWrite; }
            set { m_dtLastWrite = value; }
        }
        /// <summary>
        /// True when any of the four lists has an entry; a set LastWrite alone does not count.
        /// </summary>
        public bool HasData
        {
            get
            {
                return (this.TimedInfo.Count > 0
                    || this.OperationTotalsInfo.Count > 0
                    || this.CustomCodeInfo.Count > 0
                    || this.OperationAverages.Count > 0);
            }
        }

        public ParadigmPerformanceData()
        {
            this.TimedInfo = new TimedInfoList();
            this.OperationTotalsInfo = new OperationTotalsInfoList();
            this.CustomCodeInfo = new CustomCodeInfoList();
            this.OperationAverages = new OperationAverageInfoList();
            this.LastWrite = DateTime.MinValue;
        }
        /// <summary>
        /// Each list is copied through its own Clone. CustomCodeInfoList.Clone shares its item
        /// objects, so editing a CustomCodeInfo in the copy also changes it in this object.
        /// </summary>
        public ParadigmPerformanceData Clone()
        {
            ParadigmPerformanceData oData = new ParadigmPerformanceData();
            oData.TimedInfo = this.TimedInfo.Clone();
            oData.OperationTotalsInfo = this.OperationTotalsInfo.Clone();
            oData.CustomCodeInfo = this.CustomCodeInfo.Clone();
            oData.OperationAverages = this.OperationAverages.Clone();
            oData.LastWrite = this.LastWrite;
            return oData;
        }

        public void WriteFile(string Path)
        {
            string sSerialization = this.GetSerialization();
            BaseCampEncryption oEncr = new BaseCampEncryption();
            byte[] bytes = oEncr.Encrypt(sSerialization);
            // FileMode.Create truncates any existing file, so a shorter new payload leaves no old
            // bytes behind.
            System.IO.BinaryWriter oWriter = new System.IO.BinaryWriter(File.Open(Path, FileMode.Create));
            oWriter.Write(bytes);
            oWriter.Close();
            // Access rules are applied only after the writer is closed and the file is complete.
            BaseCampSharedFunctions.SetFileSecurity(Path);
        }
        /// <summary>
        /// A missing file is not an error and leaves the object unchanged. An existing file is read
        /// whole, decrypted, decoded as UTF-8 and loaded, and any failure propagates to the caller.
        /// </summary>
        public void LoadFromFile(string Path)
        {
            //File may not be there
            if (File.Exists(Path))
            {
                System.IO.BinaryReader oReader = new System.IO.BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                byte[] bytes = oReader.ReadBytes((int)oReader.BaseStream.Length);
                oReader.Close();
                BaseCampEncryption oEncr = new BaseCampEncryption();
                byte[] decryptedBytes = oEncr.Decrypt(bytes);
                Encoding oEncoding = new UTF8Encoding();
                string sSerialization = oEncoding.GetString(decryptedBytes);
                this.LoadSerialization(sSerialization);
            }
        }

        /// <summary>
        /// Produces indented XML with no declaration, with sections in this order: timed info,
        /// totals, custom code, averages, last write. An empty list gets no wrapper at all.
        /// </summary>
        public string GetSerialization()
        {
            XmlWriterSettings oSettings = new XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            oSettings.ConformanceLevel = ConformanceLevel.Auto;
            StringBuilder sbSerialization = new StringBuilder();
            XmlWriter oWriter = XmlWriter.Create(sbSerialization, oSettings);

            //Begin Element: ParadigmPerformanceData
            oWriter.WriteStartElement(@"ParadigmPerformanceData");

            if (this.TimedInfo.Count > 0)
            {
                //Begin Element: TimedInfoList
                oWriter.WriteStartElement(@"TimedInfoList");
                this.TimedInfo.GetSerialization(oWriter);
                //End Element: TimedInfoList
                oWriter.WriteEndElement();
            }

            if (this.OperationTotalsInfo.Count > 0)
            {
                //Begin Element: OperationTotalsInfo
                oWriter.WriteStartElement(@"OperationTotalsInfo");
                this.OperationTotalsInfo.GetSerialization(oWriter);
                //End Element: OperationTotalsInfo
                oWriter.WriteEndElement();
            }

            if (this.CustomCodeInfo.Count > 0)
            {
                //Begin Element: CustomCodeInfoList
                oWriter.WriteStartElement(@"CustomCodeInfoList");
                // The list writes its own CustomCodeInfoList element inside this wrapper, giving
                // two nested elements with the same name; LoadSerialization unwraps the outer one
                // through InnerXml.
                this.CustomCodeInfo.GetSerialization(oWriter);
                //End Element: CustomCodeInfoList
                oWriter.WriteEndElement();
            }

            if (this.OperationAverages.Count > 0)
            {
                //Begin Element: OperationAverages
                oWriter.WriteStartElement(@"OperationAverages");
                this.OperationAverages.GetSerialization(oWriter);
                //End Element: OperationAverages
                oWriter.WriteEndElement();
            }

            if (this.LastWrite != DateTime.MinValue)
            {
                //Begin Element: LastWrite
                oWriter.WriteStartElement(@"LastWrite");
                // The invariant general format is culture-independent but keeps whole seconds
                // only, so any fraction of a second is lost when LastWrite is reloaded.
                oWriter.WriteString(this.LastWrite.ToString(CultureInfo.InvariantCulture));
                //End Element: LastWrite
                oWriter.WriteEndElement();
            }

            //End Element: ParadigmPerformanceData
            oWriter.WriteEndElement();

            oWriter.Flush();
            oWriter.Close();
            return sbSerialization.ToString();
        }

        /// <summary>
        /// Writes the same layout into a writer owned by the caller, for embedding this object in a
        /// larger document. Flushing and closing are left to the caller.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            //Begin Element: ParadigmPerformanceData
            oWriter.WriteStartElement(@"ParadigmPerformanceData");

            if (this.TimedInfo.Count > 0)
            {
                //Begin Element: TimedInfoList
                oWriter.WriteStartElement(@"TimedInfoList");
                this.TimedInfo.GetSerialization(oWriter);
                //End Element: TimedInfoList
                oWriter.WriteEndElement();
            }

            if (this.OperationTotalsInfo.Count > 0)
            {
                //Begin Element: OperationTotalsInfo
                oWriter.WriteStartElement(@"OperationTotalsInfo");
                this.OperationTotalsInfo.GetSerialization(oWriter);
                //End Element: OperationTotalsInfo
                oWriter.WriteEndElement();
            }

            if (this.CustomCodeInfo.Count > 0)
            {
                //Begin Element: CustomCodeInfoList
                oWriter.WriteStartElement(@"CustomCodeInfoList");
                this.CustomCodeInfo.GetSerialization(oWriter);
                //End Element: CustomCodeInfoList
                oWriter.WriteEndElement();
            }

            if (this.OperationAverages.Count > 0)
            {
                //Begin Element: OperationAverages
                oWriter.WriteStartElement(@"OperationAverages");
                this.OperationAverages.GetSerialization(oWriter);
                //End Element: OperationAverages
                oWriter.WriteEndElement();
            }

            if (this.LastWrite != DateTime.MinValue)
            {
                //Begin Element: LastWrite
                oWriter.WriteStartElement(@"LastWrite");
                oWriter.WriteString(this.LastWrite.ToString(CultureInfo.InvariantCulture));
                //End Element: LastWrite
                oWriter.WriteEndElement();
            }

            //End Element: ParadigmPerformanceData
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the text as a document and loads from its root, whatever its name; malformed XML
        /// raises XmlException before any member changes.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
            oDoc.LoadXml(serialization);
            this.LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Finds each section among the direct children of node only. A missing section leaves that
        /// member untouched, and present sections load into the list instances already held.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            System.Xml.XmlNode oNode;

            oNode = node.SelectSingleNode("TimedInfoList");
            if (oNode != null)
            {
                this.TimedInfo.LoadSerialization(oNode.InnerXml);
            }
            oNode = node.SelectSingleNode("OperationTotalsInfo");
            if (oNode != null)
            {
                this.OperationTotalsInfo.LoadSerialization(oNode.InnerXml);
            }
            // For the layout GetSerialization writes, this matches the outer wrapper. Its InnerXml
            // is the inner CustomCodeInfoList element, which becomes the root the list reads its
            // CustomCodeInfo children from.
            oNode = node.SelectSingleNode("CustomCodeInfoList");
            if (oNode != null)
            {
                // CustomCodeInfoList.LoadSerialization appends, so loading the same data twice
                // into one object doubles the custom-code entries.
                this.CustomCodeInfo.LoadSerialization(oNode.InnerXml);
            }
            oNode = node.SelectSingleNode("OperationAverages");
            if (oNode != null)
            {
                this.OperationAverages.LoadSerialization(oNode.InnerXml);
            }
            oNode = node.SelectSingleNode("LastWrite");
            if (oNode != null)
            {
                // Text that is not a date in a form the invariant culture accepts makes
                // Convert.ToDateTime throw FormatException after the lists above have already been
                // loaded.
                this.LastWrite = System.Convert.ToDateTime(oNode.InnerText, CultureInfo.InvariantCulture);
            }
        }
    }
}
