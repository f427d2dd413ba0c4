/*
 * Parses a warm-start XML document into an object tree. At the top are global switches and logger
 * settings, followed by a list of groups, each with a priority, a machine list and a list of
 * preload entries. Parsing runs top-down: the root constructor calls LoadSerialization, which
 * passes the Groups element to the group list, and each group passes its Machines and Preloader
 * elements on to their own lists. Every level reads only direct element children, skips other node
 * kinds and ignores unknown names, and a repeated element overwrites a scalar value read earlier.
 * Preload entries are chosen by a numeric Type child and share an abstract base with validation, a
 * readable description and value equality, while the BrandList is passed down unchanged so
 * brand-aware entries can resolve a backend name.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Xml;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Root of the parsed configuration; every property has a private setter, so values come only
    /// from the constructor defaults and from parsing.
    /// </summary>
    internal class WarmStartConfiguration
    {
        /// <summary>
        /// Gives a configuration with defaults only, because the empty string makes the main
        /// constructor skip parsing.
        /// </summary>
        public WarmStartConfiguration()
            : this(string.Empty, null)
        {
        }

        /// <summary>
        /// The collections and the parallelism default are set before parsing because
        /// LoadSerialization adds to LoggerAttributes, MultiThreadTypeAttributes and Groups rather
        /// than replacing them; a null or whitespace string leaves every property at these
        /// defaults.
        /// </summary>
        public WarmStartConfiguration(string configuration, BrandList brands)
        {
            Groups = new WarmStartGroupsConfiguration();
            LoggerAttributes = new Dictionary<string, string>();
            MultiThreadTypeAttributes = new Dictionary<string, string>();
            MultiThreadType = MaxDegreeOfParallelismTypes.CoreCountMinus1;

            if (!string.IsNullOrWhiteSpace(configuration))
            {
                LoadSerialization(configuration, brands);
            }
        }

        /// <summary>
        /// False unless a MultiThread element parses as true; bool.Parse accepts true or false in
        /// any letter case and throws FormatException on anything else.
        /// </summary>
        public bool MultiThread { get; private set; }

        public MaxDegreeOfParallelismTypes MultiThreadType { get; private set; }
        /// <summary>
        /// Every attribute of the MultiThreadType element, keyed by attribute name.
        /// </summary>
        public Dictionary<string, string> MultiThreadTypeAttributes { get; private set; }

        public bool AllowDuplicatePreLoadEntries { get; private set; }

        /// <summary>
        /// Stays at TraceLevel.Off, the enum's zero value, when no LogLevel element is present.
        /// </summary>
        public TraceLevel LogLevel { get; private set; }

        public Dictionary<string, string> LoggerAttributes { get; private set; }

        public WarmStartLoggerTypes LoggerType { get; private set; }

        public WarmStartGroupsConfiguration Groups { get; private set; }

        /// <summary>
        /// Nothing here is caught: LoadXml throws XmlException on malformed text and int.Parse or
        /// bool.Parse throw FormatException on bad values, which leaves the object filled only with
        /// the elements read before the failure.
        /// </summary>
        private void LoadSerialization(string sXML, BrandList brands)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXML);

            foreach (XmlNode node in oDoc.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string key = node.Name;

                    switch (key)
                    {
                        case "MultiThread":
                            MultiThread = bool.Parse(node.InnerText);
                            break;

                        case "LogLevel":
                            // The integer is cast without a range check, so any number is stored
                            // as is; for example, 3 gives TraceLevel.Info.
                            LogLevel = (TraceLevel)int.Parse(node.InnerText);
                            break;

                        case "LoggerType":
                            LoggerType = (WarmStartLoggerTypes)int.Parse(node.InnerText);
                            // Attributes are added, not assigned, so a second LoggerType element
                            // with an attribute name already seen makes Dictionary.Add throw
                            // ArgumentException.
                            foreach (XmlAttribute attr in node.Attributes)
                            {
                                LoggerAttributes.Add(attr.Name, attr.Value);
                            }

                            break;

                        case "MultiThreadType":
                            // The cast keeps any integer, even one that matches no named member of
                            // MaxDegreeOfParallelismTypes.
                            MultiThreadType = (MaxDegreeOfParallelismTypes)int.Parse(node.InnerText);
                            foreach (XmlAttribute attr in node.Attributes)
                            {
                                // Same Add rule as the logger attributes: a repeated attribute
                                // name across two MultiThreadType elements throws.
                                MultiThreadTypeAttributes.Add(attr.Name, attr.Value);
                            }

                            break;

                        case "Groups":
                            // Each Groups element appends to the same list, so two Groups elements
                            // yield all their groups in document order.
                            Groups.LoadSerialization(node, brands);
                            break;

                        case "AllowDuplicatePreLoadEntries":
                            AllowDuplicatePreLoadEntries = bool.Parse(node.InnerText);
                            break;

                        default:
                            break;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Ordered list of groups, one for each element child of the Groups node in document order; the
    /// child element's own name is not checked.
    /// </summary>
    internal class WarmStartGroupsConfiguration : List<WarmStartGroupConfiguration>
    {
        public void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    WarmStartGroupConfiguration group = new WarmStartGroupConfiguration();
                    group.LoadSerialization(node, brands);
                    this.Add(group);
                }
            }
        }
    }

    internal class WarmStartGroupConfiguration
    {
        public WarmStartGroupConfiguration()
        {
            this.Machines = new WarmStartMachinesConfiguration();
            this.PreLoad = new WarmStartPreloadersConfiguration();
        }

        /// <summary>
        /// Read from the Default attribute of the MachineSpecific element, not from an element of
        /// its own; stays false without that attribute.
        /// </summary>
        public bool Default { get; private set; }

        /// <summary>
        /// Stays 0 when the group has no Priority element.
        /// </summary>
        public int Priority { get; private set; }

        public bool MachineSpecific { get; private set; }

        public WarmStartMachinesConfiguration Machines { get; private set; }

        public WarmStartPreloadersConfiguration PreLoad { get; private set; }

        /// <summary>
        /// Uses the same rules as the root parser: direct element children only, names matched
        /// case-sensitively, unknown names ignored, and parse errors passed on to the caller.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string key = node.Name;

                    switch (key)
                    {
                        case "Priority":
                            this.Priority = int.Parse(node.InnerText);
                            break;

                        case "MachineSpecific":
                            this.MachineSpecific = bool.Parse(node.InnerText);
                            foreach (XmlAttribute attr in node.Attributes)
                            {
                                if (attr.Name == "Default")
                                {
                                    // For an attribute node InnerText is its value, so
                                    // Default="true" sets the property to true.
                                    this.Default = bool.Parse(attr.InnerText);
                                }
                            }
                            break;

                        case "Machines":
                            this.Machines.LoadSerialization(node);
                            break;

                        // Only an element named exactly Preloader feeds the PreLoad list; each of
                        // its element children becomes one entry.
                        case "Preloader":
                            this.PreLoad.LoadSerialization(node, brands);
                            break;

                        default:
                            break;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Machines listed for a group, one per element child of the Machines node, in document order.
    /// </summary>
    internal class WarmStartMachinesConfiguration : List<WarmStartMachineConfiguration>
    {
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    WarmStartMachineConfiguration machine = new WarmStartMachineConfiguration();
                    machine.LoadSerialization(node);
                    this.Add(machine);
                }
            }
        }

        /// <summary>
        /// Linear scan that compares Guid values; returns false on an empty list.
        /// </summary>
        public bool ContainsMachine(Guid ID)
        {
            return this.Any(machine => machine.ID == ID);
        }
    }

    internal class WarmStartMachineConfiguration
    {
        public Guid ID { get; private set; }

        /// <summary>
        /// Takes the text of an ID child element, so with several ID children the last one wins and
        /// with none the ID keeps its default; new Guid throws FormatException on text that is not
        /// a GUID.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element && node.Name == "ID")
                {
                    ID = new Guid(node.InnerText);
                }
            }
        }
    }

    /// <summary>
    /// Builds one preload entry per element child, choosing the concrete class from the entry's
    /// Type child.
    /// </summary>
    internal class WarmStartPreloadersConfiguration : List<AWarmStartPreloadConfiguration>
    {
        public void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    // The XPath "Type" selects the first direct child element named Type, and an
                    // entry without one is skipped silently.
                    XmlNode typeNode = node.SelectSingleNode("Type");
                    if (typeNode != null)
                    {
                        // int.Parse throws on non-numeric text; a number matching none of the five
                        // cases below leaves preLoadConfig null, and the entry is dropped.
                        WarmStartPreloadTypes type = (WarmStartPreloadTypes)int.Parse(typeNode.InnerText);
                        AWarmStartPreloadConfiguration preLoadConfig = null;

                        switch (type)
                        {
                            case WarmStartPreloadTypes.PKWindowset:
                                preLoadConfig = new WarmStartPreloadPKWindowsetConfiguration();
                                break;
                            case WarmStartPreloadTypes.PKStandbyCache:
                                preLoadConfig = new WarmStartPreloadPKStandbyCacheConfiguration();
                                break;
                            case WarmStartPreloadTypes.StandbyCacheFile:
                                preLoadConfig = new WarmStartPreloadFileStandbyCacheConfiguration();
                                break;
                            case WarmStartPreloadTypes.PreJIT:
                                preLoadConfig = new WarmStartPreJITConfiguration();
                                break;
                            case WarmStartPreloadTypes.PreJITPK:
                                preLoadConfig = new WarmStartPreJITPKConfiguration();
                                break;
                        }

                        if (preLoadConfig != null)
                        {
                            // Each entry reads its own fields before it is added, and it is added
                            // even when its ValidConfiguration would return false.
                            preLoadConfig.LoadSerialization(node, brands);
                            this.Add(preLoadConfig);
                        }
                    }
                }
            }
        }
    }

    /// <summary>
    /// Contract for every preload entry: a fixed Type equal to the value that selected it, parsing
    /// from its XML node, a validity check and a one-line readable description.
    /// </summary>
    internal abstract class AWarmStartPreloadConfiguration
    {
        public abstract WarmStartPreloadTypes Type { get; }

        public abstract void LoadSerialization(XmlNode rootNode, BrandList brands);

        public abstract bool ValidConfiguration();

        public abstract string HumanInformation { get; }
    }

    /// <summary>
    /// Preload entry that names one assembly.
    /// </summary>
    internal class WarmStartPreJITConfiguration : AWarmStartPreloadConfiguration, IEquatable<WarmStartPreJITConfiguration>
    {
        public override WarmStartPreloadTypes Type
        {
            get { return WarmStartPreloadTypes.PreJIT; }
        }

        public string Assembly { get; private set; }

        public override void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element && node.Name == "Assembly")
                {
                    Assembly = node.InnerText;
                }
            }
        }

        /// <summary>
        /// Requires a non-blank name that does not end in .dll, checked case-insensitively:
        /// "Foo.Core" passes, while "Foo.Core.DLL" and "  " fail.
        /// </summary>
        public override bool ValidConfiguration()
        {
            return !string.IsNullOrWhiteSpace(Assembly) && !Assembly.ToLowerInvariant().EndsWith(".dll");
        }

        /// <summary>
        /// Equality rests on Assembly alone, using ordinal, case-sensitive string comparison; Type
        /// needs no check because the class fixes it.
        /// </summary>
        public bool Equals(WarmStartPreJITConfiguration other)
        {
            return other.Assembly == Assembly;
        }

        public override bool Equals(object obj)
        {
            return (obj is WarmStartPreJITConfiguration) && Equals((WarmStartPreJITConfiguration)obj);
        }

        /// <summary>
        /// Starts from a fixed seed, then mixes in Type's hash and Assembly's hash by multiplying
        /// by 16777619 and xoring, so entries that are Equal hash alike.
        /// </summary>
        public override int GetHashCode()
        {
            return (unchecked((Int32)2166136261 * 16777619) ^ Type.GetHashCode()) * 16777619 ^ Assembly.GetHashCode();
        }

        public override string HumanInformation
        {
            get { return string.Format("Assembly [{0}]", Assembly); }
        }
    }

    /// <summary>
    /// Preload entry that names a single file.
    /// </summary>
    internal class WarmStartPreloadFileStandbyCacheConfiguration : AWarmStartPreloadConfiguration, IEquatable<WarmStartPreloadFileStandbyCacheConfiguration>
    {
        public override WarmStartPreloadTypes Type
        {
            get { return WarmStartPreloadTypes.StandbyCacheFile; }
        }

        public string File { get; private set; }

        public override void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element && node.Name == "File")
                {
                    File = node.InnerText;
                }
            }
        }

        /// <summary>
        /// Valid only when File has non-whitespace text; whether the file exists is not checked
        /// here.
        /// </summary>
        public override bool ValidConfiguration()
        {
            return !string.IsNullOrWhiteSpace(File);
        }

        /// <summary>
        /// Equal when File matches with ordinal, case-sensitive comparison.
        /// </summary>
        public bool Equals(WarmStartPreloadFileStandbyCacheConfiguration other)
        {
            return other.File == File;
        }

        public override bool Equals(object obj)
        {
            return (obj is WarmStartPreloadFileStandbyCacheConfiguration) && Equals((WarmStartPreloadFileStandbyCacheConfiguration)obj);
        }

        public override int GetHashCode()
        {
            return (unchecked((Int32)2166136261 * 16777619) ^ Type.GetHashCode()) * 16777619 ^ File.GetHashCode();
        }

        public override string HumanInformation
        {
            get { return string.Format("file name [{0}]", File); }
        }
    }

    internal class WarmStartPreloadPKWindowsetConfiguration : AWarmStartPreloadConfiguration, IEquatable<WarmStartPreloadPKWindowsetConfiguration>
    {
        /// <summary>
        /// Values are distinct powers of two, so actions combine in one integer: 5 means
        /// LoadWindowGroup plus TrackQuestionChange.
        /// </summary>
        [Flags]
        internal enum Actions
        {
            None = 0
            , LoadWindowGroup = 1
            , AcceptWindowGroup = 2
            , TrackQuestionChange = 4
            , SetPickListDimension = 8
        }

        public WarmStartPreloadPKWindowsetConfiguration()
        {
            // This starting value stays in place when the entry has no Action element.
            Action = WarmStartPreloadPKWindowsetConfiguration.Actions.None.AllFlags();
        }

        public override WarmStartPreloadTypes Type
        {
            get { return WarmStartPreloadTypes.PKWindowset; }
        }

        public string BrandName { get; private set; }

        public int BrandID { get; private set; }

        public Brand Brand { get; private set; }

        public int WSID { get; private set; }

        public WarmStartPreloadPKWindowsetConfiguration.Actions Action { get; private set; }

        public override void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "WSID":
                            // Without a WSID element the value stays 0, which ValidConfiguration
                            // rejects.
                            WSID = int.Parse(node.InnerText);
                            break;

                        case "BrandBackendName":
                            BrandName = node.InnerText;
                            // The brand is resolved while parsing; when GetBrand yields null,
                            // BrandID becomes -1 so ValidConfiguration fails.
                            Brand = WarmStartHelpers.GetBrand(BrandName, brands);
                            BrandID = Brand != null ? Brand.BrandID : -1;
                            break;

                        case "Action":
                            // The cast keeps any integer, including bits that match no named flag;
                            // 0 makes the entry invalid.
                            Action = (WarmStartPreloadPKWindowsetConfiguration.Actions)int.Parse(node.InnerText);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// WSID must be positive and Action non-zero. BrandID is -1 only after a BrandBackendName
        /// element that did not resolve; without that element it stays 0 and passes.
        /// </summary>
        public override bool ValidConfiguration()
        {
            return WSID > 0 && BrandID > -1 && Action > 0;
        }

        public bool Equals(WarmStartPreloadPKWindowsetConfiguration other)
        {
            // Compares brand name, resolved ID, windowset and action; the Brand object itself is
            // not compared.
            return other.BrandName == BrandName && other.WSID == WSID && other.BrandID == BrandID && other.Action == Action;
        }

        public override bool Equals(object obj)
        {
            return (obj is WarmStartPreloadPKWindowsetConfiguration) && Equals((WarmStartPreloadPKWindowsetConfiguration)obj);
        }

        public override int GetHashCode()
        {
            // Mixes in Type, BrandName, BrandID, WSID and Action in that order with the same
            // multiply-and-xor step, covering the fields that Equals compares.
            return
                (
                    (
                        (
                            (unchecked((Int32)2166136261 * 16777619) ^ Type.GetHashCode()) * 16777619 ^ BrandName.GetHashCode()
                        ) * 16777619 ^ BrandID.GetHashCode()
                    ) * 16777619 ^ WSID.GetHashCode()
                ) * 16777619 ^ Action.GetHashCode();
        }

        public override string HumanInformation
        {
            // Because Actions is a Flags enum, combined values print as a comma-separated list,
            // for example "LoadWindowGroup, TrackQuestionChange".
            get { return string.Format("Brand [{0}] BrandID [{1}] WSID [{2}] Action [{3}]", BrandName, BrandID, WSID, Action); }
        }
    }

    internal class WarmStartPreJITPKConfiguration : AWarmStartPreloadConfiguration, IEquatable<WarmStartPreJITPKConfiguration>
    {
        public override WarmStartPreloadTypes Type
        {
            get { return WarmStartPreloadTypes.PreJITPK; }
        }

        public string BrandName { get; private set; }

        public int BrandID { get; private set; }

        public Brand Brand { get; private set; }

        /// <summary>
        /// Null until a PKDLLType element holds a number defined in PKDLLTypes.
        /// </summary>
        public PKDLLTypes? PKDLLType { get; private set; }

        public string RecordID { get; private set; }

        /// <summary>
        /// Has a public setter, is never filled by parsing, and takes no part in equality or
        /// hashing.
        /// </summary>
        public IEnumerable<string> Files { get; set; }

        public override void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "PKDLLType":
                            // int.Parse throws on non-numeric text; Enum.IsDefined then keeps out
                            // undefined numbers, which leaves PKDLLType null and the entry
                            // invalid.
                            int type = int.Parse(node.InnerText);

                            if (Enum.IsDefined(typeof(PKDLLTypes), type))
                            {
                                PKDLLType = (PKDLLTypes)type;
                            }
                            break;

                        case "RecordID":
                            // Stays null without this element, while an empty element sets it to
                            // the empty string.
                            RecordID = node.InnerText;
                            break;

                        case "BrandBackendName":
                            BrandName = node.InnerText;
                            Brand = WarmStartHelpers.GetBrand(BrandName, brands);
                            BrandID = Brand != null ? Brand.BrandID : -1;
                            break;
                    }
                }
            }
        }

        public override bool ValidConfiguration()
        {
            // Needs a defined PKDLLType and a brand that did not fail to resolve; RecordID is
            // optional.
            return PKDLLType.HasValue && BrandID > -1;
        }

        public bool Equals(WarmStartPreJITPKConfiguration other)
        {
            return
                other.BrandName == BrandName
                && other.PKDLLType == PKDLLType
                && other.RecordID == RecordID
                && other.BrandID == BrandID;
        }

        public override bool Equals(object obj)
        {
            return (obj is WarmStartPreJITPKConfiguration) && Equals((WarmStartPreJITPKConfiguration)obj);
        }

        public override int GetHashCode()
        {
            // RecordID is hashed behind a null check and adds 0 when absent; a null PKDLLType
            // hashes through Nullable's GetHashCode, which returns 0.
            return
                (
                    (
                        (
                            (
                                (unchecked((Int32)2166136261 * 16777619) ^ Type.GetHashCode()) * 16777619 ^ BrandName.GetHashCode()
                            ) * 16777619 ^ BrandID.GetHashCode()
                        ) * 16777619 ^ PKDLLType.GetHashCode()
                    ) * 16777619 ^ (RecordID != null ? RecordID.GetHashCode() : 0)
                );
        }

        public override string HumanInformation
        {
            get
            {
                // Missing parts become empty strings, so brand "A" with ID 2 and neither part
                // gives "BrandName [A] BrandID [2]" followed by two spaces.
                string record = string.Empty;
                if (!string.IsNullOrEmpty(RecordID))
                {
                    record = string.Format("RecordID [{0}]", RecordID);
                }

                string type = string.Empty;
                if (PKDLLType.HasValue)
                {
                    type = string.Format("PKDLLType [{0}]", PKDLLType.Value);
                }

                return string.Format("BrandName [{0}] BrandID [{1}] {2} {3}", BrandName, BrandID, type, record);
            }
        }
    }

    /// <summary>
    /// Parsed, validated, compared, hashed and described exactly like
    /// WarmStartPreJITPKConfiguration; only the Type value differs.
    /// </summary>
    internal class WarmStartPreloadPKStandbyCacheConfiguration : AWarmStartPreloadConfiguration, IEquatable<WarmStartPreloadPKStandbyCacheConfiguration>
    {
        public override WarmStartPreloadTypes Type
        {
            get { return WarmStartPreloadTypes.PKStandbyCache; }
        }

        public string BrandName { get; private set; }

        public int BrandID { get; private set; }

        public Brand Brand { get; private set; }

        public PKDLLTypes? PKDLLType { get; private set; }

        public string RecordID { get; private set; }

        public IEnumerable<string> Files { get; set; }

        public override void LoadSerialization(XmlNode rootNode, BrandList brands)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "PKDLLType":
                            int type = int.Parse(node.InnerText);

                            if (Enum.IsDefined(typeof(PKDLLTypes), type))
                            {
                                PKDLLType = (PKDLLTypes)type;
                            }
                            break;

                        case "RecordID":
                            RecordID = node.InnerText;
                            break;

                        case "BrandBackendName":
                            BrandName = node.InnerText;
                            Brand = WarmStartHelpers.GetBrand(BrandName, brands);
                            BrandID = Brand != null ? Brand.BrandID : -1;
                            break;
                    }
                }
            }
        }

        public override bool ValidConfiguration()
        {
            // Same rule as the PreJIT PK entry: a defined PKDLLType and a BrandID other than -1.
            return PKDLLType.HasValue && BrandID > -1;
        }

        public bool Equals(WarmStartPreloadPKStandbyCacheConfiguration other)
        {
            return
                other.BrandName == BrandName
                && other.PKDLLType == PKDLLType
                && other.RecordID == RecordID
                && other.BrandID == BrandID;
        }

        public override bool Equals(object obj)
        {
            return (obj is WarmStartPreloadPKStandbyCacheConfiguration) && Equals((WarmStartPreloadPKStandbyCacheConfiguration)obj);
        }

        public override int GetHashCode()
        {
            return
                (
                    (
                        (
                            (
                                (unchecked((Int32)2166136261 * 16777619) ^ Type.GetHashCode()) * 16777619 ^ BrandName.GetHashCode()
                            ) * 16777619 ^ BrandID.GetHashCode()
                        ) * 16777619 ^ PKDLLType.GetHashCode()
                    ) * 16777619 ^ (RecordID != null ? RecordID.GetHashCode() : 0)
                );
        }

        public override string HumanInformation
        {
            get
            {
                string record = string.Empty;
                if (!string.IsNullOrEmpty(RecordID))
                {
                    record = string.Format("RecordID [{0}]", RecordID);
                }

                string type = string.Empty;
                if (PKDLLType.HasValue)
                {
                    type = string.Format("PKDLLType [{0}]", PKDLLType.Value);
                }

                return string.Format("BrandName [{0}] BrandID [{1}] {2} {3}", BrandName, BrandID, type, record);
            }
        }
    }
}
