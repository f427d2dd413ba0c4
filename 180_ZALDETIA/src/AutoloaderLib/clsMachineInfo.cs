/*
 * Gathers a snapshot of the local machine as display strings and lists, and round-trips that
 * snapshot through XML. The constructor sets every string to "Not Available" and creates one
 * LogicalDisk for the install directory, plus a second for the Windows directory when the two
 * strings differ. GetMachineInformation then runs seven independent collectors, each of which
 * swallows its own errors, so a failure in one leaves its fields at their earlier values without
 * stopping the others. GetSerialization writes the result as a MachineInformation element,
 * embedding each disk's own XML, and LoadSerilization replaces the fields and lists from that same
 * shape, so the two must change together.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Collections;
using System.Reflection;
using System.Management;
using System.Xml;
using System.Text;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public class clsMachineInfo
    {
        #region Private Members

        /// <summary>
        /// Root for the second LogicalDisk; it is compared as a plain string with m_sInstalledDir.
        /// </summary>
        private string m_sWindowsDir;
        private string m_sInstalledDir;
        /// <summary>
        /// Set only by GetComputerSystemInfo. GetSerialization does not write it, so after
        /// LoadSerilization it keeps whatever the instance already held.
        /// </summary>
        private string m_sMachineName;
        /// <summary>
        /// LogicalDisk objects. The constructor puts the install-directory disk first, and
        /// LoadSerilization clears the list and rebuilds it from XML.
        /// </summary>
        private ArrayList m_alLogicalDisks;
        /// <summary>
        /// DotNetFramework entries, appended by GetDotNetVersions or rebuilt by LoadSerilization.
        /// </summary>
        private ArrayList m_alDotNetVersions;
        private ArrayList m_alApplicationsVersion; // ApplicationObj objects
        private string m_sDotNetVersion;
        private string m_sEnvVersion;
        private string m_sComputerSystemType;
        private string m_sComputerModel;
        private string m_sComputerManufacturer;
        private string m_sProcessorName;
        private string m_sProcessorArchitecture;
        private string m_sProcessorFamily;
        private string m_sProcessorManufacturer;
        private string m_sProcessorMaxClockSpeed;
        private string m_sOSName;
        private string m_sOSBuild;
        private string m_sOSVersion;
        private string m_sOSServicePackVersion;
        private string m_sOSManufacturer;
        private string m_sOSLocale;
        private string m_sWindowsDirectory;
        private string m_sFreePhysicalMemory;
        private string m_sTotalPhysicalMemory;
        private string m_sFreeVirtualMemory;
        private string m_sTotalVirtualMemory;

        private const string INVALID_DOT_NET = "Invalid Microsoft .Net Framework folder";
        private const string NO_DOT_NET = "Microsoft .Net Framework folder is corrupted";
        private const string CENTERPOINT_VER_FILE = "_Centerpoint.ver";
        private const string CALNOVIO_VER_FILE = "_SchedulerBase.ver";
        private const string TRACKPOINT_VER_FILE = "_InventoryManager.ver";
        private const int INS_COMMA = 3;

        #endregion

        #region Public Methods

        /// <summary>
        /// Both directories default to "c:", so only one LogicalDisk is created.
        /// </summary>
        public clsMachineInfo()
            : this("c:", "c:")
        {
        }

        public clsMachineInfo(string installedDirectory)
            : this(installedDirectory, "c:")
        {
        }

        /// <summary>
        /// Both arguments become Win32_LogicalDisk keys inside LogicalDisk. The comparison below is
        /// ordinal and case-sensitive, so "C:" and "c:" would produce two entries for the same
        /// drive.
        /// </summary>
        public clsMachineInfo(string installedDirectory, string windowsDirectory)
        {
            m_sMachineName = "Not Available";
            m_sWindowsDir = windowsDirectory;
            m_sInstalledDir = installedDirectory;

            m_alDotNetVersions = new ArrayList();
            m_alApplicationsVersion = new ArrayList();
            m_alLogicalDisks = new ArrayList();

            LogicalDisk logical1 = new LogicalDisk(m_sInstalledDir);
            m_alLogicalDisks.Add(logical1);
            if (m_sInstalledDir != m_sWindowsDir)
            {
                LogicalDisk logicalWinDir = new LogicalDisk(m_sWindowsDir);
                m_alLogicalDisks.Add(logicalWinDir);
            }

            m_sDotNetVersion = "Not Available";
            m_sEnvVersion = "Not Available";
            m_sComputerSystemType = "Not Available";
            m_sComputerModel = "Not Available";
            m_sComputerManufacturer = "Not Available";
            m_sProcessorName = "Not Available";
            m_sProcessorArchitecture = "Not Available";
            m_sProcessorFamily = "Not Available";
            m_sProcessorManufacturer = "Not Available";
            m_sProcessorMaxClockSpeed = "Not Available";
            m_sOSName = "Not Available";
            m_sOSBuild = "Not Available";
            m_sOSVersion = "Not Available";
            m_sOSServicePackVersion = "Not Available";
            m_sOSManufacturer = "Not Available";
            m_sOSLocale = "Not Available";
            m_sWindowsDirectory = "Not Available";
            m_sFreePhysicalMemory = "Not Available";
            m_sTotalPhysicalMemory = "Not Available";
            m_sFreeVirtualMemory = "Not Available";
            m_sTotalVirtualMemory = "Not Available";
        }

        /// <summary>
        /// Runs the collectors in sequence. None of them reads another's output, and each catches
        /// its own exceptions. GetDotNetVersions and GetApplicationsVersion append without
        /// clearing, so a second call duplicates their entries.
        /// </summary>
        public void GetMachineInformation()
        {
            GetEnvironmentInfo();
            GetProcessorInfo();
            GetComputerSystemInfo();
            GetOperatingSystemInfo();
            GetLogicalDisksInfo();
            GetDotNetVersions();
            GetApplicationsVersion();
        }

        public void GetEnvironmentInfo()
        {
            try
            {
                // Environment.Version is the version of the running CLR. Installed frameworks are
                // collected separately by GetDotNetVersions.
                m_sDotNetVersion = Environment.Version.ToString();
                m_sEnvVersion = Environment.OSVersion.ToString();
            }
            catch
            {
            }
        }

        public void GetProcessorInfo()
        {
            try
            {
                // Only the first Win32_Processor instance is read, after a single MoveNext, so any
                // further processor instances are ignored.
                ManagementClass mc = new ManagementClass("Win32_Processor");
                ManagementObjectCollection moc = mc.GetInstances();
                ManagementObjectCollection.ManagementObjectEnumerator enumerator =
                    moc.GetEnumerator();
                enumerator.MoveNext();

                //Retrieving all the required values.
                m_sProcessorName = enumerator.Current.Properties["Name"].Value.ToString();
                
                m_sProcessorArchitecture = enumerator.Current.Properties["Architecture"].Value.ToString();
                // Architecture comes back as a number and is converted to the member name of the
                // enum type that processorArchitecture carries.
                Enum processorArchitecture =  ProcessorArchitectureType.x86;
                EnumConverter typeConverter = new EnumConverter(processorArchitecture.GetType());          
                m_sProcessorArchitecture = typeConverter.ConvertToString(Int32.Parse(m_sProcessorArchitecture));
                
                m_sProcessorFamily = enumerator.Current.Properties["Family"].Value.ToString();
                // The same Enum variable is reused. Assigning a ProcessorFamilyType value changes
                // the type that the new converter is built for, so Family maps to that enum's
                // names.
                processorArchitecture = ProcessorFamilyType.Unknown;
                typeConverter = new EnumConverter(processorArchitecture.GetType());
                m_sProcessorFamily = typeConverter.ConvertToString(Int32.Parse(m_sProcessorFamily));
                
                m_sProcessorManufacturer = enumerator.Current.Properties["Manufacturer"].Value.ToString();
                
                string strClockSpeed = enumerator.Current.Properties["MaxClockSpeed"].Value.ToString();                          
                // A MaxClockSpeed of 2400 becomes "2,400", and the prefix and suffix give "~2,400
                // MHz".
                strClockSpeed = InsertComma(strClockSpeed);
                m_sProcessorMaxClockSpeed = "~" + strClockSpeed + " MHz";
            }
            catch
            {
            }
        }

        public void GetComputerSystemInfo()
        {
            try
            {             
                // As with the processor, only the first Win32_ComputerSystem instance is read.
                ManagementClass mc = new ManagementClass("Win32_ComputerSystem");
                ManagementObjectCollection moc = mc.GetInstances();
                ManagementObjectCollection.ManagementObjectEnumerator enumerator =
                    moc.GetEnumerator();
                enumerator.MoveNext();

                //Retrieving all the required values.
                m_sMachineName = enumerator.Current.Properties["Name"].Value.ToString();
                m_sComputerSystemType = enumerator.Current.Properties["SystemType"].Value.ToString();
                m_sComputerModel = enumerator.Current.Properties["Model"].Value.ToString();
                m_sComputerManufacturer = enumerator.Current.Properties["Manufacturer"].Value.ToString();
            }
            catch
            {
            }
        }

        public void GetOperatingSystemInfo()
        {
            try
            {
                ManagementClass mc = new ManagementClass("Win32_OperatingSystem");
                ManagementObjectCollection moc = mc.GetInstances();
                ManagementObjectCollection.ManagementObjectEnumerator enumerator =
                    moc.GetEnumerator();
                enumerator.MoveNext();

                //Retrieving all the required values.
                m_sOSName = enumerator.Current.Properties["Name"].Value.ToString();
                // The WMI Name holds the system caption followed by '|'-separated fields, so
                // keeping the text before the first '|' leaves the caption. With no '|', IndexOf
                // returns -1, Substring throws, and every OS field after this one keeps its
                // earlier value.
                m_sOSName = m_sOSName.Substring(0, m_sOSName.IndexOf("|"));
                m_sOSBuild = enumerator.Current.Properties["BuildNumber"].Value.ToString();
                m_sOSVersion = enumerator.Current.Properties["Version"].Value.ToString();
                // Convert.ToString is used because it returns an empty string for a null value,
                // where calling ToString on null would throw.
                m_sOSServicePackVersion = Convert.ToString(enumerator.Current.Properties["CSDVersion"].Value);
                m_sOSManufacturer = enumerator.Current.Properties["Manufacturer"].Value.ToString();
                m_sOSLocale = enumerator.Current.Properties["Locale"].Value.ToString();
                Enum OSLanguage = OSLanguageType.English;
                EnumConverter typeConverter = new EnumConverter(OSLanguage.GetType());
                //the locale is given as a hexadecimal string
                int iOSLocale = Convert.ToInt32(m_sOSLocale, 16);
                m_sOSLocale = typeConverter.ConvertToString(iOSLocale);
                m_sWindowsDirectory = enumerator.Current.Properties["WindowsDirectory"].Value.ToString();

                // Memory figures are used as WMI returns them, with no unit conversion, so
                // "8388608" becomes "8,388,608 KB".
                string numToConvert = enumerator.Current.Properties["FreePhysicalMemory"].Value.ToString();
                numToConvert = InsertComma(numToConvert);
                m_sFreePhysicalMemory = numToConvert + " KB";

                numToConvert = enumerator.Current.Properties["TotalVisibleMemorySize"].Value.ToString();
                numToConvert = InsertComma(numToConvert);
                m_sTotalPhysicalMemory = numToConvert + " KB";

                numToConvert = enumerator.Current.Properties["FreeVirtualMemory"].Value.ToString(); 
                numToConvert = InsertComma(numToConvert);
                m_sFreeVirtualMemory = numToConvert + " KB";

                numToConvert = enumerator.Current.Properties["TotalVirtualMemorySize"].Value.ToString(); 
                numToConvert = InsertComma(numToConvert);
                m_sTotalVirtualMemory = numToConvert + " KB";
            }
            catch
            {
            }
        }

        public void GetLogicalDisksInfo()
        {
            try
            {
                // Each disk runs its own WMI query and swallows its own errors, so one unreadable
                // drive does not stop the next.
                for(int i = 0; i < m_alLogicalDisks.Count; i++)
                {
                    LogicalDisk logical = (LogicalDisk)(m_alLogicalDisks[i]);
                    logical.GetLogicalDiskInfo();
                }
            }
            catch
            {
            }
        }

        public void GetDotNetVersions()
        {
            try
            {
                // Derives the framework folder from the system directory. "C:\Windows\System32" is
                // cut at its last backslash to "C:\Windows", then extended to
                // "C:\Windows\Microsoft.NET\Framework\".
                string windowsSysDir = Environment.SystemDirectory.ToString();
                windowsSysDir = windowsSysDir.Substring(0, windowsSysDir.LastIndexOf("\\"));
                windowsSysDir += "\\Microsoft.NET\\Framework\\";
                DirectoryInfo dirInfo1 = new DirectoryInfo(windowsSysDir);
                // Only subfolders whose names start with v are considered. If the Framework folder
                // is missing, GetDirectories throws, the outer catch ends the method, and no
                // fallback entry is added.
                DirectoryInfo[] arrDotNetDirs = dirInfo1.GetDirectories("v*");
                for(int i = 0; i < arrDotNetDirs.Length; i++)
                {
                    DirectoryInfo dirInfo2 = arrDotNetDirs[i];
                    string strTemp = dirInfo2.Name;
                    string versionNumber = "";
                    int index1 = -1;                    
                    string versionNumberMajor = "";
                    int index2 = -1;
                    string versionNumberMinor = "";

                    //Ex. Folder Name = v4.0.30319
                    // First, removing the leading 'v'
                    strTemp = strTemp.Remove(0, 1);
                    //to extract version = 4.0
                    index1 = strTemp.IndexOf("."); //returns 1 
                    // Names with no dot after the v are skipped. For "v4.0.30319", major is "4",
                    // the remainder "0.30319" gives minor "0", and Versiontmp becomes "4.0". With
                    // a single dot, as in "v3.5", index2 is -1 and minor stays empty, so
                    // Versiontmp becomes "3.".
                    if (index1 != -1)
                    {
                        versionNumberMajor = strTemp.Substring(0, index1); // returns '4' from above strTemp
                        versionNumber = strTemp.Substring(index1 + 1, strTemp.Length - (index1 + 1));
                        index2 = versionNumber.IndexOf(".");
                        if (index2 != -1)
                        {
                            versionNumberMinor = versionNumber.Substring(0, index2); // returns '0' from above strTemp excluding 30319
                        }
                        try
                        {
                            // Create Version Structure
                            string Versiontmp = versionNumberMajor + "." + versionNumberMinor;
                            // Parsed with the invariant culture so that "4.0" reads as four even
                            // where the decimal separator is a comma. A failure here skips only
                            // this folder.
                            float fVersionNumber = float.Parse(Versiontmp, CultureInfo.InvariantCulture);
                            DotNetFramework dotNetVersion = new DotNetFramework();
                            dotNetVersion.DotNetVersion = fVersionNumber;
                            dotNetVersion.Name = "Microsoft .NET Framework version " + Versiontmp;
                            // Stores the full folder path with a trailing backslash, ending for
                            // example in \v4.0.30319\.
                            dotNetVersion.Folder = windowsSysDir + dirInfo2.Name + "\\";
                            m_alDotNetVersions.Add(dotNetVersion);
                        }
                        catch
                        {
                            //If a version sub dir name is malformed, the version parse fails;
                            //just continue getting other version folders in sequence
                        }
                    }
                }

                // if versions is empty then the .NET folder is broken
                if (arrDotNetDirs.Length == 0 || m_alDotNetVersions.Count == 0)
                {
                    // Reached when no v* folder exists or none of them parsed. One entry with
                    // version 0 and the NO_DOT_NET name records that case, so a run that gets this
                    // far leaves at least one entry.
                    DotNetFramework dotNetVersion = new DotNetFramework();
                    dotNetVersion.DotNetVersion = 0.0f;
                    dotNetVersion.Name = NO_DOT_NET;
                    dotNetVersion.Folder = "Either no valid MS .Net Framework folder exist or user has no read access to Windows SystemDirectory folder.";
                    m_alDotNetVersions.Add(dotNetVersion);
                }                
            }
            catch
            {
            }
        }

        public void GetApplicationsVersion()
        {
            try
            {
                DirectoryInfo dirInfo;
                // The version file and executables are looked for in the folder of the assembly
                // that contains AutoloaderLib, found by cutting Location at its last backslash.
                string AppPath = typeof(AutoloaderLib).Assembly.Location;
                AppPath = AppPath.Substring(0, AppPath.LastIndexOf("\\"));
                dirInfo = new DirectoryInfo(AppPath);

                FileInfo ver = new FileInfo(dirInfo.FullName + "\\FENMERO_App.ver");
                string BaseCampCUR = "";
                if (ver.Exists)
                {
                    StreamReader reader = new StreamReader(ver.FullName);
                    // Only the first line, trimmed, is used, and that version is shared by every
                    // entry added below. For an empty file ReadLine returns null, Trim throws, and
                    // the outer catch ends the method before any entry is added, the fallback
                    // included.
                    BaseCampCUR = reader.ReadLine().Trim();
                    reader.Close();                    
                }
                // Finding Calnovio.exe adds two entries at once, one for Calnovio and one for
                // Trackpoint.
                if (File.Exists(dirInfo.FullName + "\\Calnovio.exe"))
                {
                    ApplicationObj mpObj = new ApplicationObj();
                    mpObj.AppType = ApplicationTypes.Calnovio;
                    mpObj.VersionNumber = BaseCampCUR;
                    m_alApplicationsVersion.Add(mpObj);

                    ApplicationObj tpObj = new ApplicationObj();
                    tpObj.AppType = ApplicationTypes.Trackpoint;
                    tpObj.VersionNumber = BaseCampCUR;
                    m_alApplicationsVersion.Add(tpObj);
                }

                if (File.Exists(dirInfo.FullName + "\\ParadigmPlus.exe"))
                {
                    ApplicationObj cpObj = new ApplicationObj();
                    cpObj.AppType = ApplicationTypes.Centerpoint;
                    cpObj.VersionNumber = BaseCampCUR;
                    m_alApplicationsVersion.Add(cpObj);
                }

                // Adds an Other entry marked "Unknown" when no version was read or no executable
                // was found. If the version is empty but executables exist, this entry is added
                // alongside theirs, whose version strings are empty.
                if (String.IsNullOrEmpty(BaseCampCUR) || m_alApplicationsVersion.Count == 0)
                {
                    ApplicationObj unknown = new ApplicationObj();
                    unknown.AppType = ApplicationTypes.Other;
                    unknown.VersionNumber = "Unknown";
                    m_alApplicationsVersion.Add(unknown);
                }
            }
            catch
            {                
            }
        }

        /// <summary>
        /// Serializes the Machineinformation object and exposes its contents as an XML string 
        /// and can be retrieved into a new object by calling 
        /// LoadSerilization
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            // Create XML writer.
            StringBuilder stringBuilder = new StringBuilder();
            System.Xml.XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            XmlWriterValidationWrapper xmlWriter = new XmlWriterValidationWrapper(XmlWriter.Create(stringBuilder, settings));
            // Sections are written in a fixed order, but LoadSerilization finds them by name.
            // environment, computersystem, processor, operatingsystem and logicaldisks must all be
            // present for loading to succeed.
            xmlWriter.WriteStartElement("MachineInformation");
            {
                xmlWriter.WriteStartElement("environment");
                xmlWriter.WriteStartElement("dotnetversion", null);
                xmlWriter.WriteAttributeString("Value", m_sDotNetVersion);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("version", null);
                xmlWriter.WriteAttributeString("Value", m_sEnvVersion);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("computersystem");
                xmlWriter.WriteStartElement("type", null);
                xmlWriter.WriteAttributeString("Value", m_sComputerSystemType);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("model", null);
                xmlWriter.WriteAttributeString("Value", m_sComputerModel);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("manufacturer", null);
                xmlWriter.WriteAttributeString("Value", m_sComputerManufacturer);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("processor");
                xmlWriter.WriteStartElement("name", null);
                xmlWriter.WriteAttributeString("Value", m_sProcessorName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("architecture", null);
                xmlWriter.WriteAttributeString("Value", m_sProcessorArchitecture);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("family", null);
                xmlWriter.WriteAttributeString("Value", m_sProcessorFamily);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("manufacturer", null);
                xmlWriter.WriteAttributeString("Value", m_sProcessorManufacturer);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("maxclockspeed", null);
                xmlWriter.WriteAttributeString("Value", m_sProcessorMaxClockSpeed);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("operatingsystem");
                xmlWriter.WriteStartElement("name", null);
                xmlWriter.WriteAttributeString("Value", m_sOSName);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("build", null);
                xmlWriter.WriteAttributeString("Value", m_sOSBuild);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("version", null);
                xmlWriter.WriteAttributeString("Value", m_sOSVersion);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("spversion", null);
                xmlWriter.WriteAttributeString("Value", m_sOSServicePackVersion);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("manufacturer", null);
                xmlWriter.WriteAttributeString("Value", m_sOSManufacturer);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("locale", null);
                xmlWriter.WriteAttributeString("Value", m_sOSLocale);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("windowsdir", null);
                xmlWriter.WriteAttributeString("Value", m_sWindowsDirectory);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("freephysicalmemory", null);
                xmlWriter.WriteAttributeString("Value", m_sFreePhysicalMemory);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("totalphysicalmemory", null);
                xmlWriter.WriteAttributeString("Value", m_sTotalPhysicalMemory);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("freevirtualmemory", null);
                xmlWriter.WriteAttributeString("Value", m_sFreeVirtualMemory);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("totalvirtualmemory", null);
                xmlWriter.WriteAttributeString("Value", m_sTotalVirtualMemory);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteEndElement();
                
                xmlWriter.WriteStartElement("logicaldisks");
                for (int i = 0; i < m_alLogicalDisks.Count; i++)
                {
                    LogicalDisk logical = (LogicalDisk)(m_alLogicalDisks[i]);
                    // WriteRaw inserts each disk's XML fragment as written, without escaping, so
                    // its logicaldisk element becomes a child of logicaldisks. LoadSerilization
                    // later treats every child of logicaldisks as one disk.
                    xmlWriter.WriteRaw(logical.GetSerialization());
                }
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("dotnetversions");
                for(int i = 0; i < m_alDotNetVersions.Count; i++)
                {
                
                    DotNetFramework dotNetVersion = (DotNetFramework)(m_alDotNetVersions[i]);
                    xmlWriter.WriteStartElement("dotnetversion");
                    xmlWriter.WriteStartElement("version");
                    // Written with the invariant culture to match the invariant parse in
                    // LoadSerilization. For example, 4.0f is written as "4" and reads back as 4 on
                    // any locale.
                    xmlWriter.WriteAttributeString("Value", dotNetVersion.DotNetVersion.ToString(CultureInfo.InvariantCulture));
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteStartElement("name");
                    xmlWriter.WriteAttributeString("Value", dotNetVersion.Name);
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteStartElement("folder");
                    xmlWriter.WriteAttributeString("Value", dotNetVersion.Folder);
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndElement();
                }
                xmlWriter.WriteEndElement();
                
                xmlWriter.WriteStartElement("applicationsver");
                for (int i = 0; i < m_alApplicationsVersion.Count; i++)
                {
                    ApplicationObj application = (ApplicationObj)(m_alApplicationsVersion[i]);                    
                    xmlWriter.WriteStartElement("applicationver");
                    xmlWriter.WriteStartElement("ApplicationObj");
                    // The application type is stored as its integer value and cast back on load,
                    // so renumbering ApplicationTypes changes the meaning of data already saved.
                    xmlWriter.WriteAttributeString("Value", ((int)application.AppType).ToString());
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteStartElement("version");
                    xmlWriter.WriteAttributeString("Value", application.VersionNumber);
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteEndElement();
                }         

                xmlWriter.WriteEndElement();
            }
            xmlWriter.WriteEndElement();

            // Close writer.
            xmlWriter.Flush();
            xmlWriter.Close();
            xmlWriter = null;

            return stringBuilder.ToString();
        }

        /// <summary>
        /// Populates the Machine Information object based on the serialized data passed in.
        /// </summary>
        /// <param name="serializedData">A string value obtained from calling the GetSerialization method
        /// on an instance of this object</param>
        public void LoadSerilization(string serializedData)
        {
            XmlDocument xmlDoc2 = new XmlDocument();
            xmlDoc2.LoadXml(serializedData);
            XmlNode rootNode = xmlDoc2.DocumentElement;
            LoadSerilization(rootNode);
        }

        /// <summary> 
        /// Populates the Machine Information object based on the serialized data passed in.
        /// </summary>
        /// <param name="rootNode">An Xml Node containing the MachineInformation</param>
        public void LoadSerilization(XmlNode rootNode)
        {
            // Holds the invariant culture, matching the format GetSerialization used when it wrote
            // the version numbers.
            IFormatProvider CurrentUICulture = CultureInfo.InvariantCulture;

            XmlNode prjNode = null;
            XmlNode childNode = null;

            // These four sections are read without null checks. A missing section or child makes
            // SelectSingleNode return null and the next access throws, after earlier fields have
            // already been replaced.
            prjNode = rootNode.SelectSingleNode("environment");
            childNode = prjNode.SelectSingleNode("dotnetversion");
            m_sDotNetVersion = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("version");
            m_sEnvVersion = GetAttrValue(childNode, 0);

            prjNode = rootNode.SelectSingleNode("computersystem");
            childNode = prjNode.SelectSingleNode("type");
            m_sComputerSystemType = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("model");
            m_sComputerModel = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("manufacturer");
            m_sComputerManufacturer = GetAttrValue(childNode, 0);

            prjNode = rootNode.SelectSingleNode("processor");
            childNode = prjNode.SelectSingleNode("name");
            m_sProcessorName = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("architecture");
            m_sProcessorArchitecture = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("family");
            m_sProcessorFamily = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("manufacturer");
            m_sProcessorManufacturer = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("maxclockspeed");
            m_sProcessorMaxClockSpeed = GetAttrValue(childNode, 0);

            prjNode = rootNode.SelectSingleNode("operatingsystem");
            childNode = prjNode.SelectSingleNode("name");
            m_sOSName = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("build");
            m_sOSBuild = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("version");
            m_sOSVersion = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("spversion");
            m_sOSServicePackVersion = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("manufacturer");
            m_sOSManufacturer = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("locale");
            m_sOSLocale = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("windowsdir");
            m_sWindowsDirectory = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("freephysicalmemory");
            m_sFreePhysicalMemory = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("totalphysicalmemory");
            m_sTotalPhysicalMemory = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("freevirtualmemory");
            m_sFreeVirtualMemory = GetAttrValue(childNode, 0);
            childNode = prjNode.SelectSingleNode("totalvirtualmemory");
            m_sTotalVirtualMemory = GetAttrValue(childNode, 0);

            // Each list is cleared before refilling so loaded data replaces what the instance held
            // instead of adding to it. logicaldisks has no null check and must exist.
            m_alLogicalDisks.Clear();
            prjNode = rootNode.SelectSingleNode("logicaldisks");
            for (int i = 0; i < prjNode.ChildNodes.Count; i++)
            {
                childNode = prjNode.ChildNodes[i];
                // The root given here matters only to GetLogicalDiskInfo; LoadSerialization
                // overwrites all six fields from the XML.
                LogicalDisk logicalDisk = new LogicalDisk("C:");
                logicalDisk.LoadSerialization(childNode);
                m_alLogicalDisks.Add(logicalDisk);
            }

            m_alDotNetVersions.Clear();
            prjNode = rootNode.SelectSingleNode("dotnetversions");
            // dotnetversions and applicationsver are optional, and when either is absent its
            // cleared list stays empty.
            if (prjNode != null)
            {
                for (int i = 0; i < prjNode.ChildNodes.Count; i++)
                {
                    childNode = prjNode.ChildNodes[i];
                    DotNetFramework dotNetVersion = new DotNetFramework();
                    XmlNode node = childNode.SelectSingleNode("version");
                    dotNetVersion.DotNetVersion = float.Parse(GetAttrValue(node, 0), CurrentUICulture);
                    node = childNode.SelectSingleNode("name");
                    dotNetVersion.Name = GetAttrValue(node, 0);
                    node = childNode.SelectSingleNode("folder");
                    dotNetVersion.Folder = GetAttrValue(node, 0);

                    m_alDotNetVersions.Add(dotNetVersion);
                }
            }

            m_alApplicationsVersion.Clear();
            prjNode = rootNode.SelectSingleNode("applicationsver");
            if (prjNode != null)
            {
                for (int i = 0; i < prjNode.ChildNodes.Count; i++)
                {
                    childNode = prjNode.ChildNodes[i];
                    ApplicationObj appObj = new ApplicationObj();
                    XmlNode node = childNode.SelectSingleNode("ApplicationObj");
                    // Reads back the integer written by GetSerialization. The cast does not check
                    // that the number is a defined ApplicationTypes member.
                    appObj.AppType = (ApplicationTypes)Convert.ToInt32(GetAttrValue(node, 0));
                    node = childNode.SelectSingleNode("version");
                    appObj.VersionNumber = GetAttrValue(node, 0);

                    m_alApplicationsVersion.Add(appObj);
                }
            }
        }

        #endregion

        #region Properties

        public string MachineName
        {
            get { return m_sMachineName; }
        }

        public string DotNetVersion
        {
            get { return m_sDotNetVersion; }
        }

        public string EnvVersion
        {
            get { return m_sEnvVersion; }
        }

        public string ComputerSystemType
        {
            get { return m_sComputerSystemType; }
        }

        public string ComputerModel
        {
            get { return m_sComputerModel; }
        }

        public string ComputerManufacturer
        {
            get { return m_sComputerManufacturer; }
        }

        public string ProcessorName
        {
            get { return m_sProcessorName; }
        }

        public string ProcessorArchitecture
        {
            get { return m_sProcessorArchitecture; }
        }

        public string ProcessorFamily
        {
            get { return m_sProcessorFamily; }
        }

        public string ProcessorManufacturer
        {
            get { return m_sProcessorManufacturer; }
        }

        public string ProcessorMaxClockSpeed
        {
            get { return m_sProcessorMaxClockSpeed; }
        }

        public string OSName
        {
            get { return m_sOSName; }
        }

        public string OSBuild
        {
            get { return m_sOSBuild; }
        }

        public string OSVersion
        {
            get { return m_sOSVersion; }
        }

        public string OSServicePackVersion
        {
            get { return m_sOSServicePackVersion; }
        }

        public string OSManufacturer
        {
            get { return m_sOSManufacturer; }
        }

        public string OSLocale
        {
            get { return m_sOSLocale; }
        }

        public string WindowsDirectory
        {
            get { return m_sWindowsDirectory; }
        }

        public string FreePhysicalMemory
        {
            get { return m_sFreePhysicalMemory; }
        }

        public string TotalPhysicalMemory
        {
            get { return m_sTotalPhysicalMemory; }
        }

        public string FreeVirtualMemory
        {
            get { return m_sFreeVirtualMemory; }
        }

        public string TotalVirtualMemory
        {
            get { return m_sTotalVirtualMemory; }
        }

        /// <summary>
        /// Returns the list field itself, so changes made by callers show up in later
        /// serialization.
        /// </summary>
        public ArrayList LogicalDisks
        {
            get { return m_alLogicalDisks; }
        }

        public ArrayList DotNetVersions
        {
            get { return m_alDotNetVersions; }
        }

        public ArrayList ApplicationsVersion
        {
            get { return m_alApplicationsVersion; }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Uses the same right-to-left grouping as LogicalDisk: "8388608" (length 7) gets commas at
        /// 4 and then at 1, giving "8,388,608".
        /// </summary>
        private string InsertComma(string input)
        {
            string strReturn = input;
            int iStrLen = input.Length;
            for (int i = INS_COMMA; i < iStrLen; i += INS_COMMA)
            {
                strReturn = input.Insert(iStrLen - i, ",");
                input = strReturn;
            }
            return strReturn;
        }

        /// <summary>
        /// Reads the attribute at position Count, and every caller passes 0. A null node, or an
        /// element with no attributes, makes this throw.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap map1 = node.Attributes;
            return map1.Item(Count).Value;
        }

        #endregion
    }
}
