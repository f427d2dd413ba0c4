/*
 * Records the timing, counts and sizes of two autoloader runs, a binary patch apply and a
 * download, and converts them to and from XML. Each class sets defaults that mean "not set":
 * DateTime.MinValue, zero, -1, None or null. Its GetSerialization writes one wrapper element, with
 * a child element only for each value that differs from its default. Reading goes the other way.
 * The binary-patch class reads in a constructor chained to the default one, and the download class
 * reads in LoadSerialization. Both look up each child by name and leave the field untouched when
 * the child is absent. Numbers and times use the invariant culture on both sides, so the text
 * parses the same under any machine locale.
 */
using System;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    #region AutoloaderBinaryPatchPerformanceData class
    /// <summary>
    /// Holds the measurements of one binary patch run in public fields, with no validation between
    /// what is assigned and what GetSerialization writes.
    /// </summary>
    public class AutoloaderBinaryPatchPerformanceData
    {
        public DateTime StartTime;
        public DateTime EndTime;
        public bool RunningFromService;
        public bool RunFromBaseCamp;
        public bool RunWithUI;
        public AutoloaderBaseCampBinaryPatchResult BinaryPatchDBResult;
        public int DLLCopySuccessCount;
        public int DLLCopyFailureCount;
        public int DLLPatchSuccessCount;
        public int DLLPatchFailureCount;
        public int? BrandID;
        public bool Successful;
        public double DBSizeKB;
        public double DLLTotalSizeKB;
        /// <summary>
        /// Sets the "not set" markers that GetSerialization tests against: MinValue for both times,
        /// None for the result, null for BrandID, and -1 for both sizes so that a measured size of
        /// 0 is still written. Counts start at 0 and booleans at false, which GetSerialization also
        /// omits.
        /// </summary>
        public AutoloaderBinaryPatchPerformanceData()
        {
            StartTime = DateTime.MinValue;
            EndTime = DateTime.MinValue;
            RunningFromService = false;
            RunFromBaseCamp = false;
            RunWithUI = false;
            BinaryPatchDBResult = AutoloaderBaseCampBinaryPatchResult.None;
            DLLCopySuccessCount = 0;
            DLLCopyFailureCount = 0;
            DLLPatchFailureCount = 0;
            DLLPatchSuccessCount = 0;
            BrandID = null;
            Successful = false;
            DBSizeKB = -1;
            DLLTotalSizeKB = -1;
        }
        /// <summary>
        /// Chains to the default constructor first, so every child element missing from node leaves
        /// its field at the default marker. Children are found by relative name, so node must be
        /// the wrapper element itself, as written by GetSerialization. A child whose text does not
        /// parse makes the Convert call throw, and the constructor fails.
        /// </summary>
        public AutoloaderBinaryPatchPerformanceData(XmlNode node)
            : this()
        {
            XmlNode xmlNodeValue = node.SelectSingleNode("StartTime");
            if (xmlNodeValue != null)
            {
                // Parses with the invariant culture to match the text GetSerialization writes with
                // the same culture.
                StartTime = Convert.ToDateTime(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("EndTime");
            if (xmlNodeValue != null)
            {
                EndTime = Convert.ToDateTime(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("RunFromBaseCamp");
            if (xmlNodeValue != null)
            {
                // Convert.ToBoolean accepts "True" or "False" in any letter case, which matches
                // bool.ToString output.
                RunFromBaseCamp = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("RunningFromService");
            if (xmlNodeValue != null)
            {
                RunningFromService = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("RunWithUI");
            if (xmlNodeValue != null)
            {
                RunWithUI = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("BinaryPatchDBResult");
            if (xmlNodeValue != null)
            {
                // The stored integer is cast back without a range check, so a number outside the
                // enum's declared members becomes an undefined enum value rather than an error.
                BinaryPatchDBResult = (AutoloaderBaseCampBinaryPatchResult)Convert.ToInt32(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("DLLCopySuccessCount");
            if (xmlNodeValue != null)
            {
                // Reads 0 or a negative count as readily as a positive one, although
                // GetSerialization only ever writes counts above 0.
                DLLCopySuccessCount = Convert.ToInt32(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("DLLCopyFailureCount");
            if (xmlNodeValue != null)
            {
                DLLCopyFailureCount = Convert.ToInt32(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("DLLPatchFailureCount");
            if (xmlNodeValue != null)
            {
                DLLPatchFailureCount = Convert.ToInt32(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("DLLPatchSuccessCount");
            if (xmlNodeValue != null)
            {
                DLLPatchSuccessCount = Convert.ToInt32(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("BrandID");
            if (xmlNodeValue != null)
            {
                // Assigning the int makes BrandID non-null, so a present element, even "0", is
                // written again on the next serialization.
                BrandID = Convert.ToInt32(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("Successful");
            if (xmlNodeValue != null)
            {
                Successful = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("DBSizeKB");
            if (xmlNodeValue != null)
            {
                // A stored value of -1 cannot be told apart from "not set": it reads back as -1,
                // and GetSerialization then omits it.
                DBSizeKB = Convert.ToDouble(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("DLLTotalSizeKB");
            if (xmlNodeValue != null)
            {
                DLLTotalSizeKB = Convert.ToDouble(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
        }
        /// <summary>
        /// Writes one element named AutoloaderApplyPKPerformanceData into the caller's writer
        /// without flushing or closing it, so the caller must position the writer where an element
        /// is allowed and finish the document. Only values that differ from the constructor
        /// defaults become child elements, so an instance left at its defaults produces an empty
        /// wrapper element.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            // start of package data section
            oWriter.WriteStartElement("AutoloaderApplyPKPerformanceData");

            // DateTime.ToString with the invariant culture uses the general format, which stops at
            // whole seconds, so any fractional part of the time is lost on a round trip.
            if (StartTime != DateTime.MinValue)
            {
                oWriter.WriteStartElement("StartTime");
                oWriter.WriteString(StartTime.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (EndTime != DateTime.MinValue)
            {
                oWriter.WriteStartElement("EndTime");
                oWriter.WriteString(EndTime.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // A false boolean is omitted because the reader's default is false, so omission and an
            // explicit false read back the same.
            if (RunningFromService) // only serialize if true
            {
                oWriter.WriteStartElement("RunningFromService");
                oWriter.WriteString(RunningFromService.ToString());
                oWriter.WriteEndElement();
            }
            if (RunFromBaseCamp) // only serialize if true
            {
                oWriter.WriteStartElement("RunFromBaseCamp");
                oWriter.WriteString(RunFromBaseCamp.ToString());
                oWriter.WriteEndElement();
            }
            
            if (RunWithUI) // only serialize if true
            {
                oWriter.WriteStartElement("RunWithUI");
                oWriter.WriteString(RunWithUI.ToString());
                oWriter.WriteEndElement();        
            }
            // Written as the enum's integer value rather than its name, which is the form the
            // constructor's integer parse expects.
            if (BinaryPatchDBResult != AutoloaderBaseCampBinaryPatchResult.None)
            {
                oWriter.WriteStartElement("BinaryPatchDBResult");
                oWriter.WriteString(Convert.ToInt32(BinaryPatchDBResult).ToString());
                oWriter.WriteEndElement();
            }
            // Only positive counts are written, and an omitted count reads back as the default 0.
            // For example, DLLCopySuccessCount = 3 becomes
            // <DLLCopySuccessCount>3</DLLCopySuccessCount>, while 0 writes nothing.
            if (DLLCopySuccessCount > 0)
            {
                oWriter.WriteStartElement("DLLCopySuccessCount");
                oWriter.WriteString(DLLCopySuccessCount.ToString());
                oWriter.WriteEndElement();
            }
            if (DLLCopyFailureCount > 0)
            {
                oWriter.WriteStartElement("DLLCopyFailureCount");
                oWriter.WriteString(DLLCopyFailureCount.ToString());
                oWriter.WriteEndElement();
            }
            if (DLLPatchFailureCount > 0)
            {
                oWriter.WriteStartElement("DLLPatchFailureCount");
                oWriter.WriteString(DLLPatchFailureCount.ToString());
                oWriter.WriteEndElement();
            }
            if (DLLPatchSuccessCount > 0)
            {
                oWriter.WriteStartElement("DLLPatchSuccessCount");
                oWriter.WriteString(DLLPatchSuccessCount.ToString());
                oWriter.WriteEndElement();
            }
            // Unlike the counts, BrandID is written whenever it has a value, including 0, because
            // null rather than 0 is its "not set" marker.
            if (BrandID != null)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(((int)BrandID).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
           if (Successful)
            {
                oWriter.WriteStartElement("Successful");
                oWriter.WriteString(Successful.ToString());
                oWriter.WriteEndElement();
            }
           // Compares against the -1 marker, so a size of 0 is written as "0". A size of 12.5 is
           // written as "12.5", with the invariant culture's period as the separator.
           if (DBSizeKB != -1)
            {
                oWriter.WriteStartElement("DBSizeKB");
                oWriter.WriteString(DBSizeKB.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
           if (DLLTotalSizeKB != -1)
            {
                oWriter.WriteStartElement("DLLTotalSizeKB");
                oWriter.WriteString(DLLTotalSizeKB.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // end of package data section
            oWriter.WriteEndElement();
        }
    }
    #endregion

    #region AutoloaderDownloadPerformanceData class
    /// <summary>
    /// Holds the measurements of one download run behind get/set properties over private fields.
    /// BrandID and IsBinaryPatch are nullable auto-properties, so "not set" differs from 0 or
    /// false.
    /// </summary>
    public class AutoloaderDownloadPerformanceData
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
            get { return m_dtStartTime; }
            set { m_dtStartTime = value; }
        }
        public DateTime EndTime
        {
            get { return m_dtEndTime; }
            set { m_dtEndTime = value; }
        }
        public double AutoloaderDownloadSize 
        {
            get { return m_dAutoloaderDownloadSize; }
            set { m_dAutoloaderDownloadSize = value; }
        }
        public double AutoloaderDownloadAvgTransferRate
        {
            get { return m_dAutoloaderDownloadAvgTransferRate; }
            set { m_dAutoloaderDownloadAvgTransferRate = value; }
        }
        public bool RunningFromService
        {
            get { return m_bRunningFromService; }
            set { m_bRunningFromService = value; }
        }
        public double TotalsFilesKBFromCache
        {
            get { return m_dTotalFilesKBFromCache; }
            set { m_dTotalFilesKBFromCache = value; }
        }
        public double TotalsFilesKBFromWebServices
        {
            get { return m_dTotalTilesKBFromWebServices; }
            set { m_dTotalTilesKBFromWebServices = value; }
        }
        public CacheTypes CacheType
        {
            get { return m_eCacheType; }
            set { m_eCacheType = value; }
        }
        public bool RunFromBaseCamp
        {
            get { return m_bRunFromBaseCamp; }
            set { m_bRunFromBaseCamp = value; }
        }
        public bool RunWithUI
        {
            get { return m_bRunWithUI; }
            set { m_bRunWithUI = value; }
        }
        public int TotalChunks
        {
            get { return m_iTotalChunks; }
            set { m_iTotalChunks = value; }
        }
        public int? BrandID { get; set; }
        public bool? IsBinaryPatch { get; set; }
        /// <summary>
        /// Zero is the "not set" marker here for the sizes, rate and chunk count, unlike the -1
        /// used by the binary patch class, so GetSerialization never writes a measured 0.
        /// </summary>
        public AutoloaderDownloadPerformanceData()
        {
            StartTime = DateTime.MinValue;
            EndTime = DateTime.MinValue;
            AutoloaderDownloadSize = 0;
            AutoloaderDownloadAvgTransferRate = 0;
            RunningFromService = false;
            TotalsFilesKBFromCache = 0;
            TotalsFilesKBFromWebServices = 0;
            CacheType = CacheTypes.None;
            RunFromBaseCamp = false;
            RunWithUI = false;
            TotalChunks = 0;
            BrandID = null;
            IsBinaryPatch = null;
        }
        /// <summary>
        /// Writes one element named AutoloaderPerformanceData, with a child for each value that
        /// differs from the constructor default. Its element names match those LoadSerialization
        /// looks up, so the two reverse each other for every value that is written, apart from the
        /// sub-second part of the times.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            // start of package data section
            oWriter.WriteStartElement("AutoloaderPerformanceData");

            if (StartTime != DateTime.MinValue)
            {
                oWriter.WriteStartElement("StartTime");
                oWriter.WriteString(StartTime.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (EndTime != DateTime.MinValue)
            {
                oWriter.WriteStartElement("EndTime");
                oWriter.WriteString(EndTime.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Only positive values are written, so a negative size or rate is dropped just like 0.
            if (AutoloaderDownloadSize > 0)
            {
                oWriter.WriteStartElement("AutoloaderDownloadSize");
                oWriter.WriteString(AutoloaderDownloadSize.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (AutoloaderDownloadAvgTransferRate > 0)
            {
                oWriter.WriteStartElement("AutoloaderDownloadAvgTransferRate");
                oWriter.WriteString(AutoloaderDownloadAvgTransferRate.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (RunningFromService) // only serialize if true
            {
                oWriter.WriteStartElement("RunningFromService");
                oWriter.WriteString(RunningFromService.ToString());
                oWriter.WriteEndElement();
            }
            if (TotalsFilesKBFromCache > 0)
            {
                oWriter.WriteStartElement("TotalsFilesKBFromCache");
                oWriter.WriteString(TotalsFilesKBFromCache.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (TotalsFilesKBFromWebServices > 0)
            {
                oWriter.WriteStartElement("TotalsFilesKBFromWebServices");
                oWriter.WriteString(TotalsFilesKBFromWebServices.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // CacheType is written as its integer value, and LoadSerialization casts that integer
            // back without checking that it is a declared member.
            if (CacheType != CacheTypes.None) // only serialize if not none
            {
                oWriter.WriteStartElement("CacheType");
                oWriter.WriteString(((int)CacheType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (RunFromBaseCamp) // only serialize if true
            {
                oWriter.WriteStartElement("RunFromBaseCamp");
                oWriter.WriteString(RunFromBaseCamp.ToString());
                oWriter.WriteEndElement();
            }
            if (RunWithUI) // only serialize if true
            {
                oWriter.WriteStartElement("RunWithUI");
                oWriter.WriteString(RunWithUI.ToString());
                oWriter.WriteEndElement();        
            }
            if (TotalChunks > 0)
            {
                oWriter.WriteStartElement("TotalChunks");
                oWriter.WriteString(TotalChunks.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (BrandID != null)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(((int)BrandID).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // IsBinaryPatch keeps three states: null is omitted, while both true and false are
            // written. The plain booleans above are written only when true.
            if (IsBinaryPatch != null)
            {
                oWriter.WriteStartElement("IsBinaryPatch");
                oWriter.WriteString(((bool)IsBinaryPatch).ToString());
                oWriter.WriteEndElement();
            }

            // end of package data section
            oWriter.WriteEndElement();
        }
        /// <summary>
        /// Unlike the binary patch class, this reads into an existing instance and resets nothing
        /// first. A field whose element is absent keeps its current value, so to reproduce a
        /// serialized record exactly, call it on a freshly constructed instance. node must be the
        /// wrapper element, since children are looked up by relative name. If a value fails to
        /// parse, the Convert call throws after the earlier fields have already been overwritten.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
 
            XmlNode xmlNodeValue = node.SelectSingleNode("StartTime");
            if (xmlNodeValue != null)
            {
                StartTime = Convert.ToDateTime(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("EndTime");
            if (xmlNodeValue != null)
            {
                EndTime = Convert.ToDateTime(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("AutoloaderDownloadSize");
            if (xmlNodeValue != null)
            {
                // Uses the invariant culture, so a value written as "1536.25" parses the same
                // whatever the local decimal separator is.
                AutoloaderDownloadSize = Convert.ToDouble(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("AutoloaderDownloadAvgTransferRate");
            if (xmlNodeValue != null)
            {
                AutoloaderDownloadAvgTransferRate = Convert.ToDouble(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("RunningFromService");
            if (xmlNodeValue != null)
            {
                RunningFromService = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("TotalsFilesKBFromCache");
            if (xmlNodeValue != null)
            {
                TotalsFilesKBFromCache = Convert.ToDouble(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("TotalsFilesKBFromWebServices");
            if (xmlNodeValue != null)
            {
                TotalsFilesKBFromWebServices = Convert.ToDouble(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("CacheType");
            if (xmlNodeValue != null)
            {
                CacheType = (CacheTypes)Convert.ToInt32(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("RunFromBaseCamp");
            if (xmlNodeValue != null)
            {
                RunFromBaseCamp = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("RunWithUI");
            if (xmlNodeValue != null)
            {
                RunWithUI = Convert.ToBoolean(xmlNodeValue.InnerText);
            }
            xmlNodeValue = node.SelectSingleNode("TotalChunks");
            if (xmlNodeValue != null)
            {
                TotalChunks = Convert.ToInt32(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("BrandID");
            if (xmlNodeValue != null)
            {
                // Assigning a parsed int makes BrandID non-null, so the value is written again on
                // the next serialization even if it is 0.
                BrandID = Convert.ToInt32(xmlNodeValue.InnerText, CultureInfo.InvariantCulture);
            }
            xmlNodeValue = node.SelectSingleNode("IsBinaryPatch");
            if (xmlNodeValue != null)
            {
                // Assigning a parsed bool makes IsBinaryPatch non-null, including for "False", so
                // it is written again on the next serialization.
                IsBinaryPatch = Convert.ToBoolean(xmlNodeValue.InnerText);
            }

        }
    }
    #endregion
}
