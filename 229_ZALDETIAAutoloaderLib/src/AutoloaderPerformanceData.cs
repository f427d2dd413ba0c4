/*
 * Keeps per-user performance statistics for the autoloader and moves them between memory, XML text
 * and encrypted per-day files. AutoloaderPerformanceData is a list of download records that also
 * holds binary-patch records and operation totals. WriteFile serializes it to XML, encrypts the
 * text and writes the bytes, and LoadFromFile reverses those steps before LoadSerialization
 * appends the parsed entries. GetPerformanceObject and WritePerformanceObject wrap that pair
 * around a dated file in BaseCampFiles under the user's ID, and each write prunes older dated
 * files in that folder. The other classes are value records and lists that write only non-default
 * fields as child elements and read each field back by element name, so absent elements keep their
 * constructor defaults.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Download records are the list items themselves, and the other collections are fields. UserID
    /// is not part of the XML, so it comes only from the caller; GetPerformanceObject sets it, and
    /// WritePerformanceObject uses it to choose the folder.
    /// </summary>
    public class AutoloaderPerformanceData : List<AutoloaderDownloadPerformanceData>
    {
        public Guid UserID;
        /// <summary>
        /// Null means no value. The IsInternalUser attribute is written only when a value is set,
        /// and it is restored only when the attribute is present.
        /// </summary>
        public bool? IsInternalUser;
        /// <summary>
        /// Written under an OperationTotalsInfo element only when it has entries; AddOperation is
        /// the counting path into it.
        /// </summary>
        public OperationTotalsInfoList OperationTotals = new OperationTotalsInfoList();
        public List<AutoloaderBinaryPatchPerformanceData> BinaryPatchPerformanceData = new List<AutoloaderBinaryPatchPerformanceData>();

        //for writing operations to the performance data file
        public void AddOperation(OperationType OpType, int OpSubType)
        {
            //find and update existing
            Boolean m_bUpdated = false;
            // Matches on both the operation and its numeric sub-type. Only the first match has its
            // use count raised by one, because the loop stops there.
            foreach (OperationTotalsInfo oInfo in OperationTotals)
            {
                if (oInfo.Operation == OpType
                    && oInfo.OperationSubTypeInt == OpSubType)
                {
                    oInfo.NumberUses++;
                    m_bUpdated = true;
                    break;
                }
            }
            // With no match, a new entry starts at one use, so calling AddOperation(x, 5) three
            // times leaves a single entry for (x, 5) with NumberUses 3. The sub-type is stored
            // through its string form, while matching reads OperationSubTypeInt.
            if (m_bUpdated == false)
            {
                //add
                OperationTotalsInfo oNewOperation = new OperationTotalsInfo();
                oNewOperation.Operation = OpType;
                oNewOperation.OperationSubType = OpSubType.ToString();
                oNewOperation.NumberUses = 1;
                OperationTotals.Add(oNewOperation);
            }
        }

        /// <summary>
        /// True when any of the three collections has entries; a set IsInternalUser on its own does
        /// not count as data.
        /// </summary>
        public bool HasData()
        {
            return this.Count > 0
                || this.BinaryPatchPerformanceData.Count > 0
                || this.OperationTotals.Count > 0;
        }

        /// <summary>
        /// Serializes to XML, encrypts the text with BaseCampEncryption and writes the raw bytes;
        /// FileMode.Create replaces any existing file. File security is applied after the writer is
        /// closed. LoadFromFile reads back exactly this layout.
        /// </summary>
        public void WriteFile(string Path)
        {
            string sSerialization = GetSerialization();
            BaseCampEncryption oEncrytpion = new BaseCampEncryption();
            byte[] cryptInfo = oEncrytpion.Encrypt(sSerialization);

            BinaryWriter oBW =
                    new BinaryWriter(System.IO.File.Open(Path,
                                                         FileMode.Create));
            // BinaryWriter.Write(byte[]) writes the array with no length prefix, so the file holds
            // only the encrypted bytes and LoadFromFile can read it whole.
            oBW.Write(cryptInfo);
            oBW.Close();

            BaseCampSharedFunctions.SetFileSecurity(Path);
        }

        /// <summary>
        /// A missing file is not an error, and the object is left untouched. Otherwise the whole
        /// file is read, decrypted, decoded as UTF-8 and parsed, and the parsed entries are
        /// appended to those already held.
        /// </summary>
        public void LoadFromFile(string Path)
        {
            if (System.IO.File.Exists(Path))
            {
                BinaryReader oBR =
                    new BinaryReader(System.IO.File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                // Reads the entire stream in one call; the cast to int limits the file to
                // int.MaxValue bytes.
                byte[] cryptInfo = oBR.ReadBytes((int)oBR.BaseStream.Length);
                oBR.Close();

                BaseCampEncryption oEncrytpion = new BaseCampEncryption();
                byte[] decryptInfo = oEncrytpion.Decrypt(cryptInfo);

                LoadSerialization(System.Text.Encoding.UTF8.GetString(decryptInfo));
            }
        }

        //xml serialization
        public string GetSerialization()
        {
            // Produces indented XML with no declaration. ConformanceLevel.Auto lets the writer
            // accept what GetSerialization(XmlWriter) produces, which is a single root element.
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            //this class has a known xml format, so we will not specify a root element when create the XmlWriter
            //Note: this was done this way instead of using the built-in .net serialize function
            //      because we did not want to store instancing info and other miscellaneous type info.
            XmlWriter oWriter = XmlWriter.Create(sb, settings);
            GetSerialization(oWriter);
            // Flush and Close must come before sb is read, or the final end tags may still be
            // buffered in the writer.
            oWriter.Flush();
            oWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Layout is an AutoloaderPerformanceDataList root with an optional IsInternalUser
        /// attribute, then Children and BinaryPatchInfo, then OperationTotalsInfo. Children and
        /// BinaryPatchInfo are written even when empty, while OperationTotalsInfo appears only when
        /// there are totals. Each item writes its own element inside these wrappers.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("AutoloaderPerformanceDataList");

            // The attribute has to be written before any child element starts, so it comes
            // straight after the root start tag. Its text is True or False, from bool.ToString.
            if (IsInternalUser.HasValue)
            {
                oWriter.WriteAttributeString(
                "IsInternalUser",
                IsInternalUser.ToString());
            }

            oWriter.WriteStartElement("Children");
            foreach (AutoloaderDownloadPerformanceData oPerformanceData in this)
            {
                oPerformanceData.GetSerialization(oWriter);
            }
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("BinaryPatchInfo");
            foreach (AutoloaderBinaryPatchPerformanceData oBinaryPatchPerfData in this.BinaryPatchPerformanceData)
            {
                oBinaryPatchPerfData.GetSerialization(oWriter);
            }
            oWriter.WriteEndElement();

            // Skipped when empty, so a file without totals has no OperationTotalsInfo element, and
            // LoadSerialization then leaves the list as it is.
            if (OperationTotals.Count > 0)
            {
                oWriter.WriteStartElement("OperationTotalsInfo");
                OperationTotals.GetSerialization(oWriter);
                oWriter.WriteEndElement(); // </OperationTotalsInfo>
            }

            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses a complete XML string and hands its root element to the node overload.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            LoadSerialization(xd.DocumentElement);
        }

        /// <summary>
        /// Appends to the current contents rather than replacing them, so loading the same XML
        /// twice doubles the download and patch lists. Sections are looked up by element name under
        /// the given node, so their order does not matter, and a missing section is skipped.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlAttribute xa in node.Attributes)
            {
                string val = xa.Value;
                // Only IsInternalUser is recognised, and other attributes are ignored. bool.Parse
                // accepts the True/False text that GetSerialization writes and throws on anything
                // else.
                switch (xa.Name)
                {
                    case "IsInternalUser":
                        this.IsInternalUser = bool.Parse(val);
                        break;
                }
            }

            XmlNode xChildren = node.SelectSingleNode("Children");
            if (xChildren != null)
            {
                // Each child node of Children becomes one download record, parsed by that record's
                // own LoadSerialization.
                foreach (XmlNode xChild in xChildren.ChildNodes)
                {
                    AutoloaderDownloadPerformanceData childData = new AutoloaderDownloadPerformanceData();
                    childData.LoadSerialization(xChild);
                    this.Add(childData);
                }
            }

            xChildren = node.SelectSingleNode("BinaryPatchInfo");
            if (xChildren != null)
            {
                foreach (XmlNode xChild in xChildren.ChildNodes)
                {
                    // Patch records are built through their XmlNode constructor rather than
                    // through a separate LoadSerialization call.
                    this.BinaryPatchPerformanceData.Add(new AutoloaderBinaryPatchPerformanceData(xChild));
                }
            }

            xChildren = node.SelectSingleNode("OperationTotalsInfo");
            if (xChildren != null)
            {
                // The OperationTotalsInfo element itself is passed in, matching the wrapper that
                // GetSerialization writes around the list's own output.
                OperationTotals.LoadSerialization(xChildren);
            }
        }

        /// <summary>
        /// Returns a fresh object for the given user and hands back today's file path through
        /// FileFullPath, so the caller can later pass that path to WritePerformanceObject. The path
        /// is AppPath\BaseCampFiles\UserID\AutoloaderPerformanceData_ followed by today's local
        /// date as MMddyyyy, with no extension, which gives one file per user per calendar day.
        /// </summary>
        public static AutoloaderPerformanceData GetPerformanceObject(string AppPath, Guid UserID, out string FileFullPath, bool? IsInternalUser)
        {
            AutoloaderPerformanceData CurrPerformanceData = new AutoloaderPerformanceData();
            CurrPerformanceData.UserID = UserID;
            // IsInternalUser is set before any load. If the file carries the attribute, the stored
            // value replaces the caller's value; if it does not, the caller's value stays.
            CurrPerformanceData.IsInternalUser = IsInternalUser;
       
            // Invariant culture fixes the digits and their order, matching the MMddyyyy pattern
            // that CleanUpBaseCampFiles parses back out of file names.
            string CurrDate = DateTime.Now.ToString("MMddyyyy", CultureInfo.InvariantCulture);

            FileFullPath = AppPath + "\\BaseCampFiles\\" + UserID.ToString() + "\\AutoloaderPerformanceData_" + CurrDate;
            // When the user folder or the file is absent, nothing is loaded and the object holds
            // only UserID and IsInternalUser, but FileFullPath is still returned for a later
            // write.
            if (System.IO.Directory.Exists(AppPath + "\\BaseCampFiles\\" + UserID.ToString()))
            {
                if (System.IO.File.Exists(FileFullPath))
                {
                    //only get the list if the file has been read out before, otherwise only use the current value as the list gets over written.
                    CurrPerformanceData.LoadFromFile(FileFullPath);
                }
            }

            return CurrPerformanceData;
        }

        /// <summary>
        /// Makes sure BaseCampFiles and the user's subfolder exist, hiding each one when it is
        /// created. It then replaces FileName with a fresh encrypted write and prunes old dated
        /// files. Pruning always targets the folder built from PerformanceDataToSave.UserID,
        /// whatever path FileName holds.
        /// </summary>
        public static void WritePerformanceObject(string AppPath, string FileName, AutoloaderPerformanceData PerformanceDataToSave, int SaveBaseCampFilesForXDays)
        {
            if (!System.IO.Directory.Exists(AppPath + "\\BaseCampFiles"))
            {
                DirectoryInfo oNewFolder = System.IO.Directory.CreateDirectory(AppPath + "\\BaseCampFiles");
                // Assigning Attributes replaces the whole set, which is why Directory is included
                // alongside Hidden.
                oNewFolder.Attributes = FileAttributes.Hidden | FileAttributes.Directory;
            }

            if (!System.IO.Directory.Exists(AppPath + "\\BaseCampFiles\\" + PerformanceDataToSave.UserID.ToString()))
            {
                DirectoryInfo oNewFolder = System.IO.Directory.CreateDirectory(AppPath + "\\BaseCampFiles\\" + PerformanceDataToSave.UserID.ToString());
                oNewFolder.Attributes = FileAttributes.Hidden | FileAttributes.Directory;
            }

            // An existing file is removed first; WriteFile would also overwrite it through
            // FileMode.Create.
            if (System.IO.File.Exists(FileName))
            {
                System.IO.File.Delete(FileName);
            }
            PerformanceDataToSave.WriteFile(FileName);
            // Pruning runs after the write. Because the cutoff counts back from the current
            // moment, today's file is kept for any positive window.
            CleanUpBaseCampFiles(AppPath + "\\BaseCampFiles\\" + PerformanceDataToSave.UserID.ToString(), SaveBaseCampFilesForXDays);
        }

        /// <summary>
        /// Deletes files in the given folder whose date stamp is older than now minus
        /// SaveBaseCampFilesForXDays days; a value of zero or less keeps every file. Any file whose
        /// name gives a valid MMddyyyy date after its first underscore is a candidate, not only
        /// performance files.
        /// </summary>
        private static void CleanUpBaseCampFiles(string AppPath, int SaveBaseCampFilesForXDays)
        {
            //get all the base camp files and keep only what the user wants
            if (System.IO.Directory.Exists(AppPath))
            {
                List<string> FilesInDirectory = new List<string>(Directory.GetFiles(AppPath));

                List<string> FilesToDelete = new List<string>();
                foreach (string currFile in FilesInDirectory)
                {
                    try
                    {
                        string sFileName = Path.GetFileName(currFile);
                        // Takes the 8 characters after the first underscore. With no underscore,
                        // IndexOf returns -1, so the first 8 characters are tried instead. A name
                        // that is too short, or text that is not a valid date, throws, and the
                        // empty catch below skips that file.
                        string DateString = sFileName.Substring(sFileName.IndexOf("_") + 1, 8);
                        DateTime FileDate = DateTime.ParseExact(DateString, "MMddyyyy", CultureInfo.InvariantCulture);
                        if (SaveBaseCampFilesForXDays > 0)
                        {
                            // FileDate is midnight of the stamped day, while the cutoff keeps the
                            // current time of day. With a window of 1, a file stamped yesterday is
                            // already older than the cutoff and is deleted, so only today's file
                            // is left. With a window of 7, files stamped up to 6 days back are
                            // kept.
                            if (DateTime.Compare(DateTime.Now.AddDays(-1 * SaveBaseCampFilesForXDays), FileDate) > 0)
                            {
                                //The file is out of date.
                                FilesToDelete.Add(currFile);
                            }
                        }
                    }
                    catch { }
                }
                // All deletions run inside one try, so the first failure ends this pass and the
                // remaining candidates wait for the next write.
                try
                {
                    foreach (string currFile in FilesToDelete)
                    {
                        File.Delete(currFile);
                    }
                }
                catch { }
            }
        }
    }

    /// <summary>
    /// Success and failure counters for one named integration, with separate counts for on-demand
    /// runs. It serializes under an IntegrationPerformanceData element and has its own encrypted
    /// file read and write, in the same way as AutoloaderPerformanceData.
    /// </summary>
    public class IntegrationPerformanceData
    {
        #region Constructor
        /// <summary>
        /// These defaults match the omission checks in GetSerialization: an empty name and zero
        /// counts are not written, and a load leaves them at these values.
        /// </summary>
        public IntegrationPerformanceData()
        {
            this.IntegrationName = string.Empty;
            this.Successes = 0;
            this.Failures = 0;
            this.SuccessesForOnDemand = 0;
            this.FailuresForOnDemand = 0;
        }
        #endregion

        #region Public Members
        private string m_sIntegrationName;
        public string IntegrationName
        {
            get { return m_sIntegrationName; }
            set { m_sIntegrationName = value; }
        }

        private int m_iSuccesses;
        public int Successes
        {
            get { return m_iSuccesses; }
            set { m_iSuccesses = value; }
        }

        private int m_iFailures;
        public int Failures
        {
            get { return m_iFailures; }
            set { m_iFailures = value; }
        }

        public int SuccessesForOnDemand { get; set; }

        public int FailuresForOnDemand { get; set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// Uses the same serialize, encrypt, write and secure sequence as
        /// AutoloaderPerformanceData.WriteFile, applied to this record's XML.
        /// </summary>
        public void WriteFile(string Path)
        {
            string sSerialization = GetSerialization();
            BaseCampEncryption oEncrytpion = new BaseCampEncryption();
            byte[] cryptInfo = oEncrytpion.Encrypt(sSerialization);

            BinaryWriter oBW =
                    new BinaryWriter(System.IO.File.Open(Path,
                                                         FileMode.Create));
            oBW.Write(cryptInfo);
            oBW.Close();

            BaseCampSharedFunctions.SetFileSecurity(Path);
        }

        /// <summary>
        /// A missing file leaves the object unchanged. Otherwise, fields present in the decrypted
        /// XML overwrite the current values, and absent fields keep theirs.
        /// </summary>
        public void LoadFromFile(string Path)
        {
            if (System.IO.File.Exists(Path))
            {
                BinaryReader oBR =
                    new BinaryReader(System.IO.File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                byte[] cryptInfo = oBR.ReadBytes((int)oBR.BaseStream.Length);
                oBR.Close();

                BaseCampEncryption oEncrytpion = new BaseCampEncryption();
                byte[] decryptInfo = oEncrytpion.Decrypt(cryptInfo);

                LoadSerialization(System.Text.Encoding.UTF8.GetString(decryptInfo));
            }
        }

        //xml serialization
        public string GetSerialization()
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            //this class has a known xml format, so we will not specify a root element when create the XmlWriter
            //Note: this was done this way instead of using the built-in .net serialize function
            //      because we did not want to store instancing info and other miscellaneous type info.
            XmlWriter oWriter = XmlWriter.Create(sb, settings);
            GetSerialization(oWriter);
            oWriter.Flush();
            oWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Each field is a child element written only when it differs from its default, so a record
        /// with an empty name and all counts at zero serializes as an empty
        /// IntegrationPerformanceData element. Counts use invariant culture to match the reader.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("IntegrationPerformanceData");
            if (IntegrationName != string.Empty)
            {
                oWriter.WriteStartElement("IntegrationName");
                oWriter.WriteString(IntegrationName);
                oWriter.WriteEndElement();
            }
            if (Successes != 0)
            {
                oWriter.WriteStartElement("Successes");
                oWriter.WriteString(Successes.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (Failures != 0)
            {
                oWriter.WriteStartElement("Failures");
                oWriter.WriteString(Failures.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // On-demand failures are written before successes here, but the reader finds each
            // element by name, so the order has no effect.
            if (FailuresForOnDemand != 0)
            {
                oWriter.WriteStartElement("FailuresForOnDemand");
                oWriter.WriteString(FailuresForOnDemand.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (SuccessesForOnDemand != 0)
            {
                oWriter.WriteStartElement("SuccessesForOnDemand");
                oWriter.WriteString(SuccessesForOnDemand.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            LoadSerialization(xd.DocumentElement);
        }

        /// <summary>
        /// Looks up each field by element name. Convert.ToInt32 throws on text that is not a whole
        /// number, and a missing element keeps the current value.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode child = node.SelectSingleNode("IntegrationName");
            if (child != null)
            {
                this.IntegrationName = child.InnerText;
            }
            child = node.SelectSingleNode("Successes");
            if (child != null)
            {
                this.Successes = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("Failures");
            if (child != null)
            {
                this.Failures = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("FailuresForOnDemand");
            if (child != null)
            {
                this.FailuresForOnDemand = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("SuccessesForOnDemand");
            if (child != null)
            {
                this.SuccessesForOnDemand = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
        }
        #endregion
    }

    /// <summary>
    /// One timing measurement for an operation, holding optional minimum and maximum durations and
    /// the configurator, user and brand context it ran under.
    /// </summary>
    public class TimedInfo
    {
        #region Constructors
        /// <summary>
        /// These defaults are the values GetSerialization leaves out. Changing one without changing
        /// the matching check there would make loaded records differ from the saved ones.
        /// </summary>
        public TimedInfo()
        {
            this.Operation = TimedInfoOperation.None;
            this.Duration = 0.0;
            this.DurationMax = null;
            this.DurationMin = null;
            this.NumberRecords = 0;
            this.ConfiguratorType = ConfiguratorTypes.ErrorCode;
            this.UserType = UserTypes.Internal;
            this.LocalOperation = true;
            this.NewConfiguratorUsed = false;
            this.BrandID = null;
        }
        #endregion

        #region Members

        private TimedInfoOperation m_eOperation;
        public TimedInfoOperation Operation
        {
            get { return m_eOperation; }
            set { m_eOperation = value; }
        }

        private double m_dDuration;
        public double Duration
        {
            get { return m_dDuration; }
            set { m_dDuration = value; }
        }

        public double? DurationMin { get; set; }

        public double? DurationMax { get; set; }

        private int m_iNumberRecords;
        public int NumberRecords
        {
            get { return m_iNumberRecords; }
            set { m_iNumberRecords = value; }
        }

        private ConfiguratorTypes m_oConfiguratorType;
        public ConfiguratorTypes ConfiguratorType
        {
            get
            {
                return m_oConfiguratorType;
            }
            set
            {
                m_oConfiguratorType = value;
            }
        }

        private UserTypes m_eUserType;
        public UserTypes UserType
        {
            get
            {
                return m_eUserType;
            }
            set
            {
                m_eUserType = value;
            }
        }

        private bool m_bLocalOperation;
        public bool LocalOperation
        {
            get
            {
                return m_bLocalOperation;
            }
            set
            {
                m_bLocalOperation = value;
            }
        }

        public bool NewConfiguratorUsed { get; set; }

        public int? BrandID { get; set; }
        #endregion

        #region Functions
        /// <summary>
        /// Writes only non-default fields, with enums stored as their integer values. Duration and
        /// NumberRecords are written only when above zero, so a zero or negative duration comes
        /// back as 0.0 when loaded into a new TimedInfo.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("TimedInfo");
            if (Operation != TimedInfoOperation.None)
            {
                oWriter.WriteStartElement("Operation");
                oWriter.WriteString(((int)Operation).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (Duration > 0.0)
            {
                oWriter.WriteStartElement("Duration");
                oWriter.WriteString(Duration.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Min and max are nullable, so a measured zero can be told apart from no measurement.
            // Any non-null value, zero included, is written.
            if (DurationMax != null)
            {
                oWriter.WriteStartElement("DurationMax");
                oWriter.WriteString(DurationMax.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            if (DurationMin != null)
            {
                oWriter.WriteStartElement("DurationMin");
                oWriter.WriteString(DurationMin.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberRecords > 0)
            {
                oWriter.WriteStartElement("NumberRecords");
                oWriter.WriteString(NumberRecords.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {
                oWriter.WriteStartElement("ConfiguratorType");
                oWriter.WriteString(((int)ConfiguratorType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (UserType != UserTypes.Internal)
            {
                oWriter.WriteStartElement("UserType");
                oWriter.WriteString(((int)UserType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // LocalOperation is written only when false, as the text False from bool.ToString,
            // which Convert.ToBoolean reads back.
            if (LocalOperation != true)
            {
                oWriter.WriteStartElement("LocalOperation");
                oWriter.WriteString(LocalOperation.ToString());
                oWriter.WriteEndElement();
            }
            if (NewConfiguratorUsed != false)
            {
                oWriter.WriteStartElement("NewConfiguratorUsed");
                oWriter.WriteString(NewConfiguratorUsed.ToString());
                oWriter.WriteEndElement();
            }
            if (BrandID != null)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(BrandID.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Reads each field by element name into this instance. Enums are cast straight from the
        /// stored integer, so a number with no named member is kept as it is.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode child = node.SelectSingleNode("Operation");
            if (child != null)
            {
                this.Operation = (TimedInfoOperation)Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("Duration");
            if (child != null)
            {
                this.Duration = Convert.ToDouble(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("DurationMin");
            if (child != null)
            {
                this.DurationMin = Convert.ToDouble(child.InnerText, CultureInfo.InvariantCulture);
            }

            child = node.SelectSingleNode("DurationMax");
            if (child != null)
            {
                this.DurationMax = Convert.ToDouble(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("NumberRecords");
            if (child != null)
            {
                this.NumberRecords = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("ConfiguratorType");
            if (child != null)
            {
                this.ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("UserType");
            if (child != null)
            {
                this.UserType = (UserTypes)Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("LocalOperation");
            if (child != null)
            {
                this.LocalOperation = Convert.ToBoolean(child.InnerText);
            }
            child = node.SelectSingleNode("NewConfiguratorUsed");
            if (child != null)
            {
                this.NewConfiguratorUsed = Convert.ToBoolean(child.InnerText);
            }
            child = node.SelectSingleNode("BrandID");
            if (child != null)
            {
                this.BrandID = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
        }

        #endregion
    }

    /// <summary>
    /// Ordered list of TimedInfo records that round-trips through a TimedInfoList root element.
    /// </summary>
    public class TimedInfoList : List<TimedInfo>
    {
        #region Constructors
        public TimedInfoList()
        {
        }
        #endregion

        #region Public Methods
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("TimedInfoList");
            foreach (TimedInfo oTimedInfo in this)
            {
                oTimedInfo.GetSerialization(oWriter);
            }
            oWriter.WriteEndElement();
        }


        /// <summary>
        /// Each child of the document root becomes a new TimedInfo appended to the list, and
        /// existing entries are kept. Indentation from GetSerialization adds no extra nodes,
        /// because XmlDocument drops insignificant whitespace by default.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument theDoc = new XmlDocument();
            theDoc.LoadXml(sXML);
            XmlNodeList theNodes = theDoc.DocumentElement.ChildNodes;
            foreach (XmlNode node in theNodes)
            {
                TimedInfo oTimedInfo = new TimedInfo();
                oTimedInfo.LoadSerialization(node);
                this.Add(oTimedInfo);
            }
        }
        #endregion
    }

    /// <summary>
    /// Aggregated figures for one operation code: the occurrence count, the record total with its
    /// minimum and maximum, and the same context fields as TimedInfo.
    /// </summary>
    public class OperationAverageInfo
    {
        #region Constructors
        public OperationAverageInfo()
        {
            this.Operation = 0;
            this.NumberRecords = 0;
            this.NumberOfOccurrences = 0;
            this.NumberRecordsMin = 0;
            this.NumberRecordsMax = 0;
            this.ConfiguratorType = ConfiguratorTypes.ErrorCode;
            this.UserType = UserTypes.Internal;
            this.LocalOperation = true;
            this.BrandID = null;
        }
        #endregion

        #region Properties
        public int Operation { get; set; }

        public int NumberOfOccurrences { get; set; }

        public int NumberRecordsMin { get; set; }

        public int NumberRecordsMax { get; set; }

        public int NumberRecords { get; set; }

        public ConfiguratorTypes ConfiguratorType { get; set; }

        public UserTypes UserType { get; set; }

        public bool LocalOperation { get; set; }

        public int? BrandID { get; set; }
        #endregion

        #region Memebers

        /// <summary>
        /// Every field is a value type or a nullable int, so the copy shares no state with the
        /// original.
        /// </summary>
        public OperationAverageInfo Clone()
        {
            OperationAverageInfo oRet = new OperationAverageInfo();
            oRet.Operation = Operation;
            oRet.NumberRecords = NumberRecords;
            oRet.NumberOfOccurrences = NumberOfOccurrences;
            oRet.NumberRecordsMin = NumberRecordsMin;
            oRet.NumberRecordsMax = NumberRecordsMax;
            oRet.ConfiguratorType = ConfiguratorType;
            oRet.UserType = UserType;
            oRet.LocalOperation = LocalOperation;
            oRet.BrandID = BrandID;
            return oRet;
        }
        #endregion

        #region Functions

        /// <summary>
        /// Operation is written for any non-zero value, negatives included, while the record counts
        /// and the occurrence count are written only when positive.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("OperationAverageInfo");

            if (Operation != 0)
            {
                oWriter.WriteStartElement("Operation");
                oWriter.WriteString(Operation.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            if (NumberRecords > 0)
            {
                oWriter.WriteStartElement("NumberRecords");
                oWriter.WriteString(NumberRecords.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            if (NumberRecordsMin > 0)
            {
                oWriter.WriteStartElement("NumberRecordsMin");
                oWriter.WriteString(NumberRecordsMin.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberRecordsMax > 0)
            {
                oWriter.WriteStartElement("NumberRecordsMax");
                oWriter.WriteString(NumberRecordsMax.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberOfOccurrences > 0)
            {
                oWriter.WriteStartElement("NumberOfOccurrences");
                oWriter.WriteString(NumberOfOccurrences.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            if (ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {
                oWriter.WriteStartElement("ConfiguratorType");
                oWriter.WriteString(((int)ConfiguratorType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (UserType != UserTypes.Internal)
            {
                oWriter.WriteStartElement("UserType");
                oWriter.WriteString(((int)UserType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (LocalOperation != true)
            {
                oWriter.WriteStartElement("LocalOperation");
                oWriter.WriteString(LocalOperation.ToString());
                oWriter.WriteEndElement();
            }
            if (BrandID != null)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(BrandID.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement(); // </OperationAverageInfo>
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xd = new XmlDocument();
            xd.LoadXml(serialization);
            LoadSerialization(xd.DocumentElement);
        }

        /// <summary>
        /// Missing elements leave the current values, so a fresh instance keeps the constructor
        /// defaults for anything GetSerialization skipped.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode child = node.SelectSingleNode("Operation");
            if (child != null)
            {
                this.Operation = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }

            child = node.SelectSingleNode("NumberRecords");
            if (child != null)
            {
                this.NumberRecords = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("NumberOfOccurrences");
            if (child != null)
            {
                this.NumberOfOccurrences = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }

            child = node.SelectSingleNode("NumberRecordsMin");
            if (child != null)
            {
                this.NumberRecordsMin = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("NumberRecordsMax");
            if (child != null)
            {
                this.NumberRecordsMax = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }

            child = node.SelectSingleNode("ConfiguratorType");
            if (child != null)
            {
                this.ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("UserType");
            if (child != null)
            {
                this.UserType = (UserTypes)Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
            child = node.SelectSingleNode("LocalOperation");
            if (child != null)
            {
                this.LocalOperation = Convert.ToBoolean(child.InnerText);
            }
            child = node.SelectSingleNode("BrandID");
            if (child != null)
            {
                this.BrandID = Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }
        }
        #endregion
    }

    public class OperationAverageInfoList : List<OperationAverageInfo>
    {
        #region Constructors
        public OperationAverageInfoList()
        {
        }
        #endregion

        #region Memebers
        /// <summary>
        /// Builds a new list holding the same OperationAverageInfo instances, not copies of them. A
        /// change made to an item through either list shows in both, while adding or removing items
        /// affects only one list.
        /// </summary>
        public OperationAverageInfoList Clone()
        {
           OperationAverageInfoList oRet = new OperationAverageInfoList();
            foreach (OperationAverageInfo oInfo in this)
            {
                oRet.Add(oInfo);
            }
            return oRet;
        }

        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("OperationAverageInfoList");
            foreach (OperationAverageInfo oOperationInfo in this)
            {
                oOperationInfo.GetSerialization(oWriter);
            }
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Appends one OperationAverageInfo per child of the document root, in document order,
        /// without checking the root's name.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument theDoc = new XmlDocument();
            theDoc.LoadXml(sXML);
            XmlNodeList theNodes = theDoc.DocumentElement.ChildNodes;
            foreach (XmlNode node in theNodes)
            {
                OperationAverageInfo info = new OperationAverageInfo();
                info.LoadSerialization(node);
                this.Add(info);
            }
        }
        #endregion
    }

    /// <summary>
    /// Pairs a preference kind with an average-per-line value. A preference of None and an average
    /// of zero or less are left out of the XML.
    /// </summary>
    public class PreferenceTotalsInfo
    {
        #region Constructors
        public PreferenceTotalsInfo()
        {
            this.Preference = PreferenceTypes.None;
            this.AvgPerLine = 0.0;
        }
        #endregion

        #region Properties
        private PreferenceTypes m_ePreference;
        public PreferenceTypes Preference
        {
            get { return m_ePreference; }
            set { m_ePreference = value; }
        }

        private double m_dAvgPerLine;
        public double AvgPerLine
        {
            get { return m_dAvgPerLine; }
            set { m_dAvgPerLine = value; }
        }
        #endregion

        #region Members
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PreferenceTotalsInfo");

            if (Preference != PreferenceTypes.None)
            {
                oWriter.WriteStartElement("Preference");
                oWriter.WriteString(((int)Preference).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }

            if (AvgPerLine > 0.0)
            {
                oWriter.WriteStartElement("AvgPerLine");
                oWriter.WriteString(AvgPerLine.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement(); // </PreferenceTotalsInfo>
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode child = node.SelectSingleNode("Preference");
            if (child != null)
            {
                // The stored integer is cast straight to PreferenceTypes, so a value with no named
                // member is kept as it is.
                this.Preference = (PreferenceTypes)Convert.ToInt32(child.InnerText, CultureInfo.InvariantCulture);
            }

            child = node.SelectSingleNode("AvgPerLine");
            if (child != null)
            {
                this.AvgPerLine = Convert.ToDouble(child.InnerText, CultureInfo.InvariantCulture);
            }
        }
        #endregion
    }

    public class PreferenceTotalsInfoList : List<PreferenceTotalsInfo>
    {
        #region Constructors
        public PreferenceTotalsInfoList()
        {
        }
        #endregion

        #region Members
        /// <summary>
        /// Wraps each entry's PreferenceTotalsInfo element in a PreferenceTotalsInfoList root, the
        /// shape that LoadSerialization(string) reads back.
        /// </summary>
        public void GetSerialization(XmlWriter oWriter)
        {
            oWriter.WriteStartElement("PreferenceTotalsInfoList");
            foreach (PreferenceTotalsInfo oPreferenceInfo in this)
            {
                oPreferenceInfo.GetSerialization(oWriter);
            }
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Appends one entry per child of the root element, keeping the existing entries; an entry
        /// missing a field keeps that field's default.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument theDoc = new XmlDocument();
            theDoc.LoadXml(sXML);
            XmlNodeList theNodes = theDoc.DocumentElement.ChildNodes;
            foreach (XmlNode node in theNodes)
            {
                PreferenceTotalsInfo oInfo = new PreferenceTotalsInfo();
                oInfo.LoadSerialization(node);
                this.Add(oInfo);
            }
        }
        #endregion
    }
}
