/*
 * Holds the performance figures for one autoloader run and saves them as XML, either singly or as
 * a list that goes to an encrypted file. Each AutoloaderPerformanceData writes itself as one
 * element. A value equal to its constructor default is left out, and on load only the elements
 * that are present are assigned. AutoloaderPerformanceDataList wraps these elements as
 * AutoloaderPerformanceDataList > Children > AutoloaderPerformanceData. It can also encrypt that
 * XML to disk and read it back. Loading always appends to the list and never replaces what is
 * already in it.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Plain value holder: every field is a value type or enum, so Clone gives a fully independent
    /// copy.
    /// </summary>
    public class AutoloaderPerformanceData
    {
        private DateTime m_dtStartTime;
        private DateTime m_dtEndTime;
        private double m_dAutoloaderDownloadSize;
        private double m_dAutoloaderDownloadAvgTransferRate;
        private bool m_bRunningFromService;
        private double m_dTotalFilesKBFromCache;
        private double m_dTotalTilesKBFromWebServices;
        private CacheTypes m_eCacheType;
        private bool m_bRunFromBaseCamp;
        private bool m_bRunWithUI;
        private int m_iTotalChunks;


        public DateTime StartTime
        {
            get { return this.m_dtStartTime; }
            set { this.m_dtStartTime = value; }
        }

        public DateTime EndTime
        {
            get { return this.m_dtEndTime; }
            set { this.m_dtEndTime = value; }
        }

        public double AutoloaderDownloadSize
        {
            get { return this.m_dAutoloaderDownloadSize; }
            set { this.m_dAutoloaderDownloadSize = value; }
        }

        public double AutoloaderDownloadAvgTransferRate
        {
            get { return this.m_dAutoloaderDownloadAvgTransferRate; }
            set { this.m_dAutoloaderDownloadAvgTransferRate = value; }
        }

        public bool RunningFromService
        {
            get { return this.m_bRunningFromService; }
            set { this.m_bRunningFromService = value; }
        }

        public double TotalsFilesKBFromCache
        {
            get { return this.m_dTotalFilesKBFromCache; }
            set { this.m_dTotalFilesKBFromCache = value; }
        }

        public double TotalsFilesKBFromWebServices
        {
            get { return this.m_dTotalTilesKBFromWebServices; }
            set { this.m_dTotalTilesKBFromWebServices = value; }
        }

        public CacheTypes CacheType
        {
            get { return this.m_eCacheType; }
            set { this.m_eCacheType = value; }
        }

        public bool RunFromBaseCamp
        {
            get { return this.m_bRunFromBaseCamp; }
            set { this.m_bRunFromBaseCamp = value; }
        }

        public bool RunWithUI
        {
            get { return this.m_bRunWithUI; }
            set { this.m_bRunWithUI = value; }
        }

        public int TotalChunks
        {
            get { return this.m_iTotalChunks; }
            set { this.m_iTotalChunks = value; }
        }


        /// <summary>
        /// These defaults are the same values that GetSerialization treats as "not set" and omits.
        /// If one is changed here, change the matching check there as well, or default values will
        /// start being written, or real values will be dropped.
        /// </summary>
        public AutoloaderPerformanceData()
        {
            this.StartTime = DateTime.MinValue;
            this.EndTime = DateTime.MinValue;
            this.AutoloaderDownloadSize = 0;
            this.AutoloaderDownloadAvgTransferRate = 0;
            this.RunningFromService = false;
            this.TotalsFilesKBFromCache = 0;
            this.TotalsFilesKBFromWebServices = 0;
            this.CacheType = CacheTypes.None;
            this.RunFromBaseCamp = false;
            this.RunWithUI = false;
            this.TotalChunks = 0;
        }

        /// <summary>
        /// Uses an object initializer over a fresh default instance, so every property is copied
        /// explicitly. A property added later must be added here too, or the copy will keep the
        /// constructor default.
        /// </summary>
        public AutoloaderPerformanceData Clone()
        {
            AutoloaderPerformanceData oData = new AutoloaderPerformanceData() 
            {
                StartTime = this.StartTime,
                EndTime = this.EndTime,
                AutoloaderDownloadSize = this.AutoloaderDownloadSize,
                AutoloaderDownloadAvgTransferRate = this.AutoloaderDownloadAvgTransferRate,
                RunningFromService = this.RunningFromService,
                TotalsFilesKBFromCache = this.TotalsFilesKBFromCache,
                TotalsFilesKBFromWebServices = this.TotalsFilesKBFromWebServices,
                CacheType = this.CacheType,
                RunFromBaseCamp = this.RunFromBaseCamp,
                RunWithUI = this.RunWithUI,
                TotalChunks = this.TotalChunks
            };
            return oData;
        }
        /// <summary>
        /// Writes one AutoloaderPerformanceData element into a writer the caller owns and keeps
        /// open. Nothing is flushed or closed here, so the list serializer can call it once per
        /// item. For example, an instance with only TotalChunks = 12 produces just
        /// &lt;AutoloaderPerformanceData&gt;&lt;TotalChunks&gt;12&lt;/TotalChunks&gt;&lt;/AutoloaderPerformanceData&gt;.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("AutoloaderPerformanceData");

            // DateTime.MinValue is the "not set" marker, so an unset time writes no element and
            // reads back as MinValue on a fresh object.
            if (this.StartTime != DateTime.MinValue)
            {
                oWriter.WriteStartElement("StartTime");
                // Formatted with the invariant culture so that Convert.ToDateTime with the same
                // culture in LoadSerialization can parse it on any machine locale.
                oWriter.WriteString(this.StartTime.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.EndTime != DateTime.MinValue)
            {
                oWriter.WriteStartElement("EndTime");
                oWriter.WriteString(this.EndTime.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Only positive sizes are written: zero or a negative value is omitted and reloads as
            // the default 0. Doubles use the invariant culture, so 1.5 is written as "1.5" rather
            // than "1,5".
            if (this.AutoloaderDownloadSize > 0)
            {
                oWriter.WriteStartElement("AutoloaderDownloadSize");
                oWriter.WriteString(this.AutoloaderDownloadSize.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.AutoloaderDownloadAvgTransferRate > 0)
            {
                oWriter.WriteStartElement("AutoloaderDownloadAvgTransferRate");
                oWriter.WriteString(this.AutoloaderDownloadAvgTransferRate.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Booleans are written only when true, and then as "True" from bool.ToString(). An
            // absent element reloads as false.
            if (this.RunningFromService)
            {
                oWriter.WriteStartElement("RunningFromService");
                oWriter.WriteString(this.RunningFromService.ToString());
                oWriter.WriteEndElement();
            }
            if (this.TotalsFilesKBFromCache > 0)
            {
                oWriter.WriteStartElement("TotalsFilesKBFromCache");
                oWriter.WriteString(this.TotalsFilesKBFromCache.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.TotalsFilesKBFromWebServices > 0)
            {
                oWriter.WriteStartElement("TotalsFilesKBFromWebServices");
                oWriter.WriteString(this.TotalsFilesKBFromWebServices.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.CacheType != CacheTypes.None)
            {
                oWriter.WriteStartElement("CacheType");
                // The enum is stored as its integer value, not its name, so the reader casts that
                // integer straight back.
                oWriter.WriteString(((int)this.CacheType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.RunFromBaseCamp)
            {
                oWriter.WriteStartElement("RunFromBaseCamp");
                oWriter.WriteString(this.RunFromBaseCamp.ToString());
                oWriter.WriteEndElement();
            }
            if (this.RunWithUI)
            {
                oWriter.WriteStartElement("RunWithUI");
                oWriter.WriteString(this.RunWithUI.ToString());
                oWriter.WriteEndElement();
            }
            if (this.TotalChunks > 0)
            {
                oWriter.WriteStartElement("TotalChunks");
                oWriter.WriteString(this.TotalChunks.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            oWriter.WriteEndElement();
        }
        /// <summary>
        /// Parses the text into a document and hands its root element to the node overload.
        /// Malformed XML throws from LoadXml before any property is touched.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Looks up each value as a direct child element of node by name, so element order in the
        /// XML does not matter. A missing element leaves the property as it was; on an
        /// already-filled instance the old value stays rather than being reset. Unparsable text
        /// throws partway through, leaving the earlier properties already assigned.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            XmlNode oNode;

            oNode = node.SelectSingleNode("StartTime");
            if (oNode != null)
            {
                this.StartTime = Convert.ToDateTime(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("EndTime");
            if (oNode != null)
            {
                this.EndTime = Convert.ToDateTime(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("AutoloaderDownloadSize");
            if (oNode != null)
            {
                this.AutoloaderDownloadSize = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("AutoloaderDownloadAvgTransferRate");
            if (oNode != null)
            {
                this.AutoloaderDownloadAvgTransferRate = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("RunningFromService");
            if (oNode != null)
            {
                // Convert.ToBoolean compares against "True"/"False" ignoring case. Any other text
                // throws a FormatException.
                this.RunningFromService = Convert.ToBoolean(oNode.InnerText);
            }
            oNode = node.SelectSingleNode("TotalsFilesKBFromCache");
            if (oNode != null)
            {
                this.TotalsFilesKBFromCache = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("TotalsFilesKBFromWebServices");
            if (oNode != null)
            {
                this.TotalsFilesKBFromWebServices = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("CacheType");
            if (oNode != null)
            {
                // Any integer is cast to CacheTypes without checking that it names a defined
                // member.
                this.CacheType = (CacheTypes)Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("RunFromBaseCamp");
            if (oNode != null)
            {
                this.RunFromBaseCamp = Convert.ToBoolean(oNode.InnerText);
            }
            oNode = node.SelectSingleNode("RunWithUI");
            if (oNode != null)
            {
                this.RunWithUI = Convert.ToBoolean(oNode.InnerText);
            }
            oNode = node.SelectSingleNode("TotalChunks");
            if (oNode != null)
            {
                this.TotalChunks = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
        }
    }

    /// <summary>
    /// List of per-run records with file and XML persistence. UserID is a public field, and neither
    /// serializer here writes or reads it.
    /// </summary>
    public class AutoloaderPerformanceDataList : List<AutoloaderPerformanceData>
    {

        #region Properties
        public Guid UserID;
        #endregion

        /// <summary>
        /// Builds a new list holding the same item references. Changing a property of an item
        /// through either list is visible in both, and only adding or removing items is
        /// independent.
        /// </summary>
        public AutoloaderPerformanceDataList Clone()
        {
            AutoloaderPerformanceDataList Clone = new AutoloaderPerformanceDataList();

            foreach (AutoloaderPerformanceData oData in this)
            {
                Clone.Add(oData);
            }
            return Clone;
        }

        /// <summary>
        /// Serializes the whole list to an XML string, encrypts it, and writes the resulting bytes
        /// as the entire file content. It then adjusts the file's security so the later import
        /// stage can read it.
        /// </summary>
        public void WriteFile(string Path)
        {
            string sSerialization = this.GetSerialization();
            BaseCampEncryption oBaseCampEncryption = new BaseCampEncryption();
            byte[] encrypted = oBaseCampEncryption.Encrypt(sSerialization);
            // FileMode.Create replaces an existing file's contents, so each call overwrites rather
            // than appends.
            BinaryWriter bwWriter = new BinaryWriter(File.Open(Path, FileMode.Create));
            bwWriter.Write(encrypted);
            bwWriter.Close();

            // Make sure the file is viewable from within the LOB (so SQL import stage can see it)
            BaseCampSharedFunctions.SetFileSecurity(Path);
        }
        /// <summary>
        /// Reverses WriteFile: it reads the bytes, decrypts them, decodes them as UTF-8 and parses
        /// the XML. A missing path is silently ignored and leaves the list unchanged. Loaded items
        /// are added after any items already present.
        /// </summary>
        public void LoadFromFile(string Path)
        {
            if (File.Exists(Path))
            {
                BinaryReader brReader = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                // Reads the whole file in one call; the stream length is cast to int for
                // ReadBytes.
                byte[] encrypted = brReader.ReadBytes((int)brReader.BaseStream.Length);
                brReader.Close();
                BaseCampEncryption oBaseCampEncryption = new BaseCampEncryption();
                byte[] roundTrip = oBaseCampEncryption.Decrypt(encrypted);
                this.LoadSerialization(Encoding.UTF8.GetString(roundTrip));
            }
        }
        /// <summary>
        /// Produces the standalone XML text used by WriteFile. It is indented and has no XML
        /// declaration. ConformanceLevel.Auto lets the writer accept whatever level of content is
        /// written.
        /// </summary>
        public string GetSerialization()
        {
            System.Xml.XmlWriterSettings oSettings = new XmlWriterSettings();
            oSettings.Indent = true;
            oSettings.OmitXmlDeclaration = true;
            oSettings.ConformanceLevel = ConformanceLevel.Auto;
            StringBuilder sbXML = new StringBuilder();
            System.Xml.XmlWriter oTemplateWriter = System.Xml.XmlWriter.Create(sbXML, oSettings);

            //Add Tops element
            oTemplateWriter.WriteStartElement("AutoloaderPerformanceDataList");

            oTemplateWriter.WriteStartElement("Children");

            foreach (AutoloaderPerformanceData oData in this)
            {
                oData.GetSerialization(oTemplateWriter);
            }
            oTemplateWriter.WriteEndElement();

            oTemplateWriter.WriteEndElement();

            // Flush and Close must come before reading the StringBuilder; otherwise output still
            // buffered in the writer would be missing from the returned string.
            oTemplateWriter.Flush();
            oTemplateWriter.Close();

            return sbXML.ToString();
        }
        /// <summary>
        /// Writes the same AutoloaderPerformanceDataList/Children layout as the string version, but
        /// into a writer owned by the caller, which is left open.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            //Add Tops element
            oWriter.WriteStartElement("AutoloaderPerformanceDataList");

            oWriter.WriteStartElement("Children");

            foreach (AutoloaderPerformanceData oData in this)
            {
                oData.GetSerialization(oWriter);
            }
            oWriter.WriteEndElement();

            oWriter.WriteEndElement();
        }
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Expects node to be the AutoloaderPerformanceDataList element with a Children child
        /// element. Each child node of Children becomes a new default item, which is filled from
        /// that node and appended.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            // Get the children
            XmlNode oChildrenNode = node.SelectSingleNode("Children");
            foreach (XmlNode oChildNode in oChildrenNode.ChildNodes)
            {
                AutoloaderPerformanceData oData = new AutoloaderPerformanceData();
                oData.LoadSerialization(oChildNode);
                this.Add(oData);
            }
        }
    }
}
