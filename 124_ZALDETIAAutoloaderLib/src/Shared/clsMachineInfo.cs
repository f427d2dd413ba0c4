/*
 * Holds a descriptive snapshot of one machine and converts it to and from a MachineInformation XML
 * element. The snapshot covers runtime, computer system, processor, operating system and memory
 * values as text, plus lists of logical disks, framework versions and application versions. Every
 * text value starts as Not Available, so a snapshot that is never filled still serializes
 * completely. GetSerialization groups leaf elements under category elements, each leaf keeping its
 * value in a Value attribute, and embeds each LogicalDisk's own fragment; LoadSerilization walks
 * the same layout and replaces the lists. clsMachine embeds this element inside each machine it
 * writes.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Shared
    {
    public class clsMachineInfo
        {
        /// <summary>
        /// Paths given to the constructor; they only decide which LogicalDisk entries are created
        /// and are not serialized.
        /// </summary>
        private string m_sWindowsDir;
        private string m_sInstalledDir;

        /// <summary>
        /// With no arguments both paths are c:, so the equality test in the main constructor sees
        /// one directory and creates a single disk entry.
        /// </summary>
        public clsMachineInfo() : this("c:", "c:")
            { }

        public clsMachineInfo(string installedDirectory) : this(installedDirectory, "c:")
            { }

        /// <summary>
        /// The installed directory always gets a LogicalDisk. The Windows directory gets a second
        /// one only when the two strings differ, compared whole and case-sensitively: installed
        /// c:\App with Windows c: gives two entries, and so does C: with c:.
        /// </summary>
        public clsMachineInfo(string installedDirectory, string windowsDirectory)
            {
            MachineName = "Not Available";

            m_sWindowsDir = windowsDirectory;
            m_sInstalledDir = installedDirectory;
            DotNetVersions = new List<DotNetFramework>();
            ApplicationsVersion = new List<ApplicationObj>();
            LogicalDisks = new List<LogicalDisk>();

            LogicalDisk oDisk = new LogicalDisk(m_sInstalledDir);
            LogicalDisks.Add(oDisk);

            // Only add the Windows directory drive if different than the installed directory drive
            if (m_sInstalledDir != m_sWindowsDir)
                {
                oDisk = new LogicalDisk(m_sWindowsDir);
                LogicalDisks.Add(oDisk);
                }


            DotNetVersion = "Not Available";
            EnvVersion = "Not Available";
            ComputerSystemType = "Not Available";
            ComputerModel = "Not Available";
            ComputerManufacturer = "Not Available";
            ProcessorName = "Not Available";
            ProcessorArchitecture = "Not Available";
            ProcessorFamily = "Not Available";
            ProcessorManufacturer = "Not Available";
            ProcessorMaxClockSpeed = "Not Available";
            OSName = "Not Available";
            OSBuild = "Not Available";
            OSVersion = "Not Available";
            OSServicePackVersion = "Not Available";
            OSManufacturer = "Not Available";
            OSLocale = "Not Available";
            // This property is independent of the windowsDirectory argument, which only shapes the
            // disk list; it stays Not Available until set.
            WindowsDirectory = "Not Available";
            FreePhysicalMemory = "Not Available";
            TotalPhysicalMemory = "Not Available";
            FreeVirtualMemory = "Not Available";
            TotalVirtualMemory = "Not Available";
            }



        /// <summary>
        /// Writes the environment, computersystem, processor and operatingsystem categories, then
        /// the logicaldisks, dotnetversions and applicationsver lists, each in list order.
        /// MachineName is not written, so LoadSerilization leaves it unchanged. The writer settings
        /// come from clsMachine, so the result has no declaration and can be embedded with
        /// WriteRaw.
        /// </summary>
        public string GetSerialization()
            {
            StringBuilder sbResults = new StringBuilder();
            XmlWriter rawXmlWriter = XmlWriter.Create(sbResults, clsMachine.GetXmlWriterSettings());
            XmlWriterValidationWrapper machineWriter = new XmlWriterValidationWrapper(rawXmlWriter);

            machineWriter.WriteStartElement("MachineInformation");
            {
                machineWriter.WriteStartElement("environment");
                {
                    machineWriter.WriteStartElement("dotnetversion", null);
                    machineWriter.WriteAttributeString("Value", DotNetVersion);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("version", null);
                    machineWriter.WriteAttributeString("Value", EnvVersion);
                    machineWriter.WriteEndElement();
                }
                machineWriter.WriteEndElement();    // environment

                machineWriter.WriteStartElement("computersystem");
                {
                    machineWriter.WriteStartElement("type", null);
                    machineWriter.WriteAttributeString("Value", ComputerSystemType);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("model", null);
                    machineWriter.WriteAttributeString("Value", ComputerModel);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("manufacturer", null);
                    machineWriter.WriteAttributeString("Value", ComputerManufacturer);
                    machineWriter.WriteEndElement();
                }
                machineWriter.WriteEndElement();  // computersystem

                machineWriter.WriteStartElement("processor");
                {
                    machineWriter.WriteStartElement("name", null);
                    machineWriter.WriteAttributeString("Value", ProcessorName);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("architecture", null);
                    machineWriter.WriteAttributeString("Value", ProcessorArchitecture);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("family", null);
                    machineWriter.WriteAttributeString("Value", ProcessorFamily);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("manufacturer", null);
                    machineWriter.WriteAttributeString("Value", ProcessorManufacturer);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("maxclockspeed", null);
                    machineWriter.WriteAttributeString("Value", ProcessorMaxClockSpeed);
                    machineWriter.WriteEndElement();
                }
                machineWriter.WriteEndElement();    // processor

                machineWriter.WriteStartElement("operatingsystem");
                {
                    machineWriter.WriteStartElement("name", null);
                    machineWriter.WriteAttributeString("Value", OSName);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("build", null);
                    machineWriter.WriteAttributeString("Value", OSBuild);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("version", null);
                    machineWriter.WriteAttributeString("Value", OSVersion);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("spversion", null);
                    machineWriter.WriteAttributeString("Value", OSServicePackVersion);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("manufacturer", null);
                    machineWriter.WriteAttributeString("Value", OSManufacturer);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("locale", null);
                    machineWriter.WriteAttributeString("Value", OSLocale);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("windowsdir", null);
                    machineWriter.WriteAttributeString("Value", WindowsDirectory);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("freephysicalmemory", null);
                    machineWriter.WriteAttributeString("Value", FreePhysicalMemory);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("totalphysicalmemory", null);
                    machineWriter.WriteAttributeString("Value", TotalPhysicalMemory);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("freevirtualmemory", null);
                    machineWriter.WriteAttributeString("Value", FreeVirtualMemory);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteStartElement("totalvirtualmemory", null);
                    machineWriter.WriteAttributeString("Value", TotalVirtualMemory);
                    machineWriter.WriteEndElement();
                }
                machineWriter.WriteEndElement();    // operatingsystem

                machineWriter.WriteStartElement("logicaldisks");
                {
                    for (int i = 0; i < LogicalDisks.Count; i++)
                        {
                        LogicalDisk oDisk = LogicalDisks[i];

                        // Each disk supplies a complete logicaldisk element, copied unescaped, so
                        // logicaldisks ends up with one child per disk.
                        machineWriter.WriteRaw(oDisk.GetSerialization());
                        }
                }
                machineWriter.WriteEndElement();    // logicaldisks

                machineWriter.WriteStartElement("dotnetversions");
                {
                    for (int i = 0; i < DotNetVersions.Count; i++)
                        {
                        DotNetFramework oFramework = DotNetVersions[i];

                        machineWriter.WriteStartElement("dotnetversion");
                        machineWriter.WriteStartElement("version");
                        // The cast to int drops any fractional part, so a version of 3.5 is
                        // written as 3 and reads back as 3.
                        machineWriter.WriteAttributeString("Value", ((int)oFramework.DotNetVersion).ToString());
                        machineWriter.WriteEndElement();
                        machineWriter.WriteStartElement("name");
                        machineWriter.WriteAttributeString("Value", oFramework.Name);
                        machineWriter.WriteEndElement();
                        machineWriter.WriteStartElement("folder");
                        machineWriter.WriteAttributeString("Value", oFramework.Folder);
                        machineWriter.WriteEndElement();
                        machineWriter.WriteEndElement();    // dotnetversion
                        }
                }
                machineWriter.WriteEndElement();    // dotnetversions

                // Each applicationver child stores the ApplicationTypes value as an integer in an
                // element named ApplicationObj, followed by the version string; loading casts that
                // integer back.
                machineWriter.WriteStartElement("applicationsver"); // Added for the App Versions;

                for (int i = 0; i < ApplicationsVersion.Count; i++)
                    {
                    ApplicationObj oSettings = ApplicationsVersion[i];

                    machineWriter.WriteStartElement("applicationver");
                    machineWriter.WriteStartElement("ApplicationObj");
                    machineWriter.WriteAttributeString("Value", ((int)oSettings.AppType).ToString());
                    machineWriter.WriteEndElement();
                    machineWriter.WriteStartElement("version");
                    machineWriter.WriteAttributeString("Value", oSettings.VersionNumber);
                    machineWriter.WriteEndElement();

                    machineWriter.WriteEndElement();    // applicationver
                    }
                machineWriter.WriteEndElement();    // applicationsver

            }
            machineWriter.WriteEndElement();    // MachineInformation
            // Flush and Close must run before sbResults is read, or buffered output may be
            // missing.
            machineWriter.Flush();
            machineWriter.Close();
            machineWriter = null;

            return sbResults.ToString();
            }

        /// <summary>
        /// Parses a standalone MachineInformation document and loads from its root. The XmlNode
        /// overload does the work, and clsMachine calls that overload on the nested element.
        /// </summary>
        public void LoadSerilization(string serializedData)
            {
            XmlDocument xmlMachineDoc = new XmlDocument();
            xmlMachineDoc.LoadXml(serializedData);
            XmlNode rootNode = xmlMachineDoc.DocumentElement;

            LoadSerilization(rootNode);
            }

        /// <summary>
        /// Overwrites every text property and rebuilds the three lists from rootNode, which must be
        /// a MachineInformation element. The four categories, each of their leaves and logicaldisks
        /// are required. A missing one yields null and the next lookup or attribute read throws,
        /// after earlier properties have already been replaced. dotnetversions and applicationsver
        /// may be absent, in which case their lists end up empty.
        /// </summary>
        public void LoadSerilization(XmlNode rootNode)
            {
            // The invariant culture applies only to the framework version number, which
            // GetSerialization writes as a plain integer.
            IFormatProvider formatProvider = System.Globalization.CultureInfo.InvariantCulture;

            XmlNode categoryNode = null;
            XmlNode oNode = null;

            // Lookups run against the category node because leaves sit one level down, and names
            // such as version, name and manufacturer repeat in several categories.
            categoryNode = rootNode.SelectSingleNode("environment");
            oNode = categoryNode.SelectSingleNode("dotnetversion");
            DotNetVersion = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("version");
            EnvVersion = GetAttrValue(oNode, 0);

            categoryNode = rootNode.SelectSingleNode("computersystem");
            oNode = categoryNode.SelectSingleNode("type");
            ComputerSystemType = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("model");
            ComputerModel = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("manufacturer");
            ComputerManufacturer = GetAttrValue(oNode, 0);

            categoryNode = rootNode.SelectSingleNode("processor");

            oNode = categoryNode.SelectSingleNode("name");
            ProcessorName = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("architecture");
            ProcessorArchitecture = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("family");
            ProcessorFamily = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("manufacturer");
            ProcessorManufacturer = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("maxclockspeed");
            ProcessorMaxClockSpeed = GetAttrValue(oNode, 0);

            categoryNode = rootNode.SelectSingleNode("operatingsystem");

            oNode = categoryNode.SelectSingleNode("name");
            OSName = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("build");
            OSBuild = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("version");
            OSVersion = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("spversion");
            OSServicePackVersion = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("manufacturer");
            OSManufacturer = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("locale");
            OSLocale = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("windowsdir");
            WindowsDirectory = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("freephysicalmemory");
            FreePhysicalMemory = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("totalphysicalmemory");
            TotalPhysicalMemory = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("freevirtualmemory");
            FreeVirtualMemory = GetAttrValue(oNode, 0);

            oNode = categoryNode.SelectSingleNode("totalvirtualmemory");
            TotalVirtualMemory = GetAttrValue(oNode, 0);

            // Clearing first makes the loaded disks replace those created by the constructor
            // instead of adding to them. Every child of logicaldisks is loaded as a disk.
            LogicalDisks.Clear();
            categoryNode = rootNode.SelectSingleNode("logicaldisks");
            for (int i = 0; i < categoryNode.ChildNodes.Count; i++)
                {
                oNode = categoryNode.ChildNodes[i];

                // RootDirectory is not in the serialized form and LoadSerialization does not set
                // it, so every loaded disk keeps C: as its root.
                LogicalDisk oDisk = new LogicalDisk("C:");
                oDisk.LoadSerialization(oNode);

                LogicalDisks.Add(oDisk);
                }

            // Cleared before the lookup, so a document without dotnetversions leaves this list
            // empty rather than holding earlier entries.
            DotNetVersions.Clear();
            categoryNode = rootNode.SelectSingleNode("dotnetversions");
            if (categoryNode != null)
            {
            for (int i = 0; i < categoryNode.ChildNodes.Count; i++)
                {
                oNode = categoryNode.ChildNodes[i];

                // Each entry starts from default(DotNetFramework) and is filled field by field
                // before being added; its version, name and folder subelements are all required.
                DotNetFramework oFramework = default(DotNetFramework);
                XmlNode oSubNode;
                oSubNode = oNode.SelectSingleNode("version");
                // Reads back the integer written by GetSerialization, so a stored 4 becomes 4.0.
                oFramework.DotNetVersion = float.Parse(GetAttrValue(oSubNode, 0), formatProvider);

                oSubNode = oNode.SelectSingleNode("name");
                oFramework.Name = GetAttrValue(oSubNode, 0);

                oSubNode = oNode.SelectSingleNode("folder");
                oFramework.Folder = GetAttrValue(oSubNode, 0);

                DotNetVersions.Add(oFramework);
                }
            }
            ApplicationsVersion.Clear();
            categoryNode = rootNode.SelectSingleNode("applicationsver");
            if (categoryNode != null)
                {
                for (int i = 0; i < categoryNode.ChildNodes.Count; i++)
                    {
                    oNode = categoryNode.ChildNodes[i];

                    ApplicationObj appobj = default(ApplicationObj);
                    XmlNode oSubNode;
                    oSubNode = oNode.SelectSingleNode("ApplicationObj");
                    // Convert.ToInt32 and the cast restore the enum from its stored integer; a
                    // number with no named member still casts without error.
                    appobj.AppType = (ApplicationTypes)Convert.ToInt32(GetAttrValue(oSubNode, 0));

                    oSubNode = oNode.SelectSingleNode("version");
                    appobj.VersionNumber = GetAttrValue(oSubNode, 0);

                    ApplicationsVersion.Add(appobj);
                    }
            }
            }

        // Machine information
        public string MachineName { get; set; }
        public string DotNetVersion { get; set; }
        public string EnvVersion { get; set; }

        // Computer system properties
        public string ComputerSystemType { get; set; }
        public string ComputerModel { get; set; }
        public string ComputerManufacturer { get; set; }

        // Processor properties
        public string ProcessorName { get; set; }
        public string ProcessorArchitecture { get; set; }
        public string ProcessorFamily { get; set; }
        public string ProcessorManufacturer { get; set; }
        public string ProcessorMaxClockSpeed { get; set; }

        // OS properties
        public string OSName { get; set; }
        public string OSBuild { get; set; }
        public string OSVersion { get; set; }
        public string OSServicePackVersion { get; set; }
        public string OSManufacturer { get; set; }
        public string OSLocale { get; set; }
        public string WindowsDirectory { get; set; }

        // OS memory
        public string FreePhysicalMemory { get; set; }
        public string TotalPhysicalMemory { get; set; }
        public string FreeVirtualMemory { get; set; }
        public string TotalVirtualMemory { get; set; }

        // Logical drive info
        public List<LogicalDisk> LogicalDisks { get; private set; }
        /// <summary>
        /// The lists have private setters, so callers work on the instances created in the
        /// constructor, and LoadSerilization clears and refills them in place.
        /// </summary>
        public List<DotNetFramework> DotNetVersions { get; private set; }
        public List<ApplicationObj> ApplicationsVersion { get; private set; }

        /// <summary>
        /// Reads the first attribute by position, relying on each leaf carrying its Value attribute
        /// first; a null node throws.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
            {
            return node.Attributes.Item(Count).Value.ToString();
            }
        }

    /// <summary>
    /// Describes one disk as text. RootDirectory is fixed at construction and is not part of the
    /// XML. The six descriptive values default to Not Available and round-trip through a
    /// logicaldisk element.
    /// </summary>
    public class LogicalDisk
        {
        public LogicalDisk(string rootDirectory)
            {
            RootDirectory = rootDirectory;
            LogicalDiskName = "Not Available";
            LogicalDiskDescription = "Not Available";
            LogicalDiskType = "Not Available";
            LogicalDiskFileSystem = "Not Available";
            LogicalDiskSize = "Not Available";
            LogicalDiskFreeSpace = "Not Available";
            }

        /// <summary>
        /// Produces a standalone logicaldisk fragment without a declaration, which
        /// clsMachineInfo.GetSerialization embeds with WriteRaw.
        /// </summary>
        public string GetSerialization()
            {
            StringBuilder sbResults = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sbResults, clsMachine.GetXmlWriterSettings());

            xw.WriteStartElement("logicaldisk");
            xw.WriteStartElement("name", null);
            xw.WriteAttributeString("Value", LogicalDiskName);
            xw.WriteEndElement();

            xw.WriteStartElement("description", null);
            xw.WriteAttributeString("Value", LogicalDiskDescription);
            xw.WriteEndElement();

            xw.WriteStartElement("type", null);
            xw.WriteAttributeString("Value", LogicalDiskType);
            xw.WriteEndElement();

            xw.WriteStartElement("filesystem", null);
            xw.WriteAttributeString("Value", LogicalDiskFileSystem);
            xw.WriteEndElement();

            xw.WriteStartElement("size", null);
            xw.WriteAttributeString("Value", LogicalDiskSize);
            xw.WriteEndElement();

            xw.WriteStartElement("freespace", null);
            xw.WriteAttributeString("Value", LogicalDiskFreeSpace);
            xw.WriteEndElement();

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();

            return sbResults.ToString();
            }

        /// <summary>
        /// Parses a standalone logicaldisk document and passes its root to LoadSerialization.
        /// </summary>
        public void LoadSerilization(string serializedData)
            {
            XmlDocument xmlMachineDoc = new XmlDocument();
            xmlMachineDoc.LoadXml(serializedData);
            XmlNode rootNode = xmlMachineDoc.DocumentElement;

            LoadSerialization(rootNode);
            }

        /// <summary>
        /// All six child elements are required; a missing one throws, leaving the values read
        /// before it already assigned. The name of node itself is not checked.
        /// </summary>
        public void LoadSerialization(XmlNode node)
            {
            XmlNode oNode;

            oNode = node.SelectSingleNode("name");
            LogicalDiskName = GetAttrValue(oNode, 0);

            oNode = node.SelectSingleNode("description");
            LogicalDiskDescription = GetAttrValue(oNode, 0);

            oNode = node.SelectSingleNode("type");
            LogicalDiskType = GetAttrValue(oNode, 0);

            oNode = node.SelectSingleNode("filesystem");
            LogicalDiskFileSystem = GetAttrValue(oNode, 0);

            oNode = node.SelectSingleNode("size");
            LogicalDiskSize = GetAttrValue(oNode, 0);

            oNode = node.SelectSingleNode("freespace");
            LogicalDiskFreeSpace = GetAttrValue(oNode, 0);
            }

        public string RootDirectory { get; private set; }

        public string LogicalDiskName { get; set; }
        public string LogicalDiskDescription { get; set; }
        public string LogicalDiskType { get; set; }
        public string LogicalDiskFileSystem { get; set; }
        public string LogicalDiskSize { get; set; }
        public string LogicalDiskFreeSpace { get; set; }

        /// <summary>
        /// Same positional lookup as in clsMachineInfo: index 0 is the Value attribute of each
        /// child written by GetSerialization.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
            {
            return node.Attributes.Item(Count).Value.ToString();
            }
        }
    }
