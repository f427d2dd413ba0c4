/*
 * Holds one configurator's description: assembly and class names, version identifiers, PK version
 * data and brand IDs. It moves that description between three forms: a full XML document, a
 * smaller version-only XML document, and a versioned binary stream through the
 * WELLERIABinarySerialization overrides. The PKVersionXML property keeps raw PK markup and parses
 * any non-empty value into PKDLLInfo, so both XML loaders refresh PKDLLInfo as a side effect.
 * Clone copies every field this class declares into a new instance. The copy gets its own BrandIDs
 * list and a PKDLLInfo from PKDLLInfo.Clone, but shares BrandPKVersionInformation with the
 * original.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;
using System.IO;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorStruct : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version tag written first in the binary form. LoadBinarySerialization throws when the
        /// stored tag differs, so a change to the binary layout must come with a new value here;
        /// otherwise old data would be misread rather than rejected.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public Guid ConfiguratorID;

        public string ConfiguratorName;

        public string AssemblyName;

        public string ClassName;

        /// <summary>
        /// LastUpdateCheck, TTL, GlobalChanges, GlobalChangesSeries, Preferences and PKType travel
        /// only through Clone and the binary form; neither XML method writes or reads them.
        /// </summary>
        public DateTime LastUpdateCheck;

        public int TTL;

        public int VersionNumber;

        public int PKVersion;

        public Guid Version;

        public string WorkingPath;

        public int ConfiguratorType;

        public string GlobalChanges;

        public string Preferences;

        public string GlobalChangesSeries;

        public int LocalDataAccessType;

        public int PKType;

        public int IncrementalPKType;

        public int CompiledPKDLLType;

        public int LatestVersionNumber;

        public string SecondaryClassName;
        
        public string SecondaryConfiguratorName;

        public ConfiguratorClasses ClassToLoad;

        /// <summary>
        /// Backing field of PKVersionXML. Assigning it directly, as FillClone does, skips the parse
        /// into PKDLLInfo.
        /// </summary>
        public string sPKVersionXML;

        public List<Int32> BrandIDs;

        /// <summary>
        /// PKDLLInfo and BrandIDs start non-null, which the PKVersionXML setter, FillClone and both
        /// serializers rely on. The other string fields start null, apart from
        /// SecondaryConfiguratorName.
        /// </summary>
        public ConfiguratorStruct()
        {
            this.SecondaryConfiguratorName = string.Empty;
            this.ClassToLoad = ConfiguratorClasses.Primary;

            this.ConfiguratorID = Guid.Empty;
            this.Version = Guid.Empty;

            this.PKDLLInfo = new PKDLLInfoByVersionList();

            this.BrandIDs = new List<int>();
        }

        public string PKVersionXML
        {
            get { return this.sPKVersionXML; }
            // The raw text is stored first. Then, only when it is non-empty, it is loaded into
            // PKDLLInfo; null or "" leaves PKDLLInfo's current content in place.
            set
            {
                this.sPKVersionXML = value;
                if (this.sPKVersionXML != null && this.sPKVersionXML.Length > 0)
                {
                    this.PKDLLInfo.LoadSerialization(this.sPKVersionXML, true);
                }
            }
        }
        /// <summary>
        /// Starts null, and neither the XML form nor the binary form writes it. It survives only
        /// through Clone, which hands the copy the same dictionary instance.
        /// </summary>
        public Dictionary<int, int> BrandPKVersionInformation
        {
            get;
            set;
        }

        public PKDLLInfoByVersionList PKDLLInfo;

        public string ConfiguratorNameProp
        {
            get
            {
                return this.ConfiguratorName;
            }
            set
            {
                this.ConfiguratorName = value;
            }
        }

        public ConfiguratorStruct Clone()
        {
            ConfiguratorStruct oRet = new ConfiguratorStruct();
            this.FillClone(oRet);
            return oRet;
        }

        /// <summary>
        /// Protected, so a subclass can fill an instance of its own type with these fields.
        /// </summary>
        protected void FillClone(ConfiguratorStruct clone)
        {
            clone.AssemblyName = this.AssemblyName;
            clone.ClassName = this.ClassName;
            clone.CompiledPKDLLType = this.CompiledPKDLLType;
            clone.ConfiguratorID = this.ConfiguratorID;
            clone.ConfiguratorName = this.ConfiguratorName;
            clone.ConfiguratorType = this.ConfiguratorType;
            clone.GlobalChanges = this.GlobalChanges;
            clone.GlobalChangesSeries = this.GlobalChangesSeries;
            clone.IncrementalPKType = this.IncrementalPKType;
            clone.LastUpdateCheck = this.LastUpdateCheck;
            clone.LocalDataAccessType = this.LocalDataAccessType;
            // PKDLLInfo comes from its own Clone, and sPKVersionXML is copied through the field
            // rather than the property. As a result, the copy's PK data is not reparsed from XML.
            clone.PKDLLInfo = this.PKDLLInfo.Clone();
            clone.PKType = this.PKType;
            clone.PKVersion = this.PKVersion;
            clone.sPKVersionXML = this.sPKVersionXML;
            clone.Preferences = this.Preferences;
            clone.TTL = this.TTL;
            clone.Version = this.Version;
            clone.VersionNumber = this.VersionNumber;
            clone.WorkingPath = this.WorkingPath;
            clone.LatestVersionNumber = this.LatestVersionNumber;
            clone.SecondaryClassName = this.SecondaryClassName;
            clone.SecondaryConfiguratorName = this.SecondaryConfiguratorName;
            clone.ClassToLoad = this.ClassToLoad;
            // A new list, so adding or removing brand IDs on one instance does not show in the
            // other.
            clone.BrandIDs = new List<Int32>(this.BrandIDs);
            // Same dictionary reference: changes to its entries are seen by both the original and
            // the clone.
            clone.BrandPKVersionInformation = this.BrandPKVersionInformation;
        }

        /// <summary>
        /// Values are stored as element text under a configuratorxml root. LoadSerialization finds
        /// each element with SelectSingleNode, which matches names case-sensitively, so these
        /// spellings must stay as they are. Element order does not matter to the loader.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oSB = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("configuratorxml");

            myXmlTextWriter.WriteStartElement("AssemblyName");
            myXmlTextWriter.WriteString(this.AssemblyName.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ClassName");
            myXmlTextWriter.WriteString(this.ClassName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ConfiguratorName");
            myXmlTextWriter.WriteString(this.ConfiguratorName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ConfiguratorType");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.ConfiguratorType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("versionid");
            myXmlTextWriter.WriteString(this.Version.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("configuratorid");
            myXmlTextWriter.WriteString(this.ConfiguratorID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("version");
            myXmlTextWriter.WriteString(this.VersionNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("workingpath");
            myXmlTextWriter.WriteString(this.WorkingPath);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("pkversion");
            myXmlTextWriter.WriteString(this.PKVersion.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("localdataaccesstype");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.LocalDataAccessType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IncrementalPKType");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.IncrementalPKType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CompiledPKDLLType");
            myXmlTextWriter.WriteString(this.CompiledPKDLLType.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PKVersionXML");
            // Null or empty markup is passed on as is. Otherwise trailing '\0' characters, which
            // XML does not allow, are trimmed before the markup is embedded unescaped.
            myXmlTextWriter.WriteRaw(string.IsNullOrEmpty(this.PKVersionXML) ? this.PKVersionXML : this.PKVersionXML.TrimEnd('\0'));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LatestVersionNumber");
            myXmlTextWriter.WriteRaw(this.LatestVersionNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SecondaryConfiguratorName");
            myXmlTextWriter.WriteString(this.SecondaryConfiguratorName);
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteStartElement("SecondaryClassName");
            myXmlTextWriter.WriteString(this.SecondaryClassName);
            myXmlTextWriter.WriteEndElement();


            // Stored as the enum's integer value here, whereas ConfiguratorChoice stores the
            // member name.
            myXmlTextWriter.WriteStartElement("ClassToLoad");
            myXmlTextWriter.WriteRaw(Convert.ToInt32(ClassToLoad).ToString());
            myXmlTextWriter.WriteEndElement();

            // The element is left out for a null or empty list. When it is absent,
            // LoadSerialization keeps whatever BrandIDs already holds, which is an empty list on a
            // fresh instance.
            if (this.BrandIDs != null && this.BrandIDs.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("BrandIDs");
                // The helper's XML is embedded raw; LoadSerialization hands the element's inner
                // XML back to LoadListIntSerialization.
                myXmlTextWriter.WriteRaw(
                    BaseSerializationHelper.GetSerialization(this.BrandIDs));
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return oSB.ToString();
        }

        /// <summary>
        /// Writes exactly the element set that LoadVersionXML reads. It leaves out the name, class,
        /// ClassToLoad and brand elements, so its output cannot be loaded with LoadSerialization.
        /// </summary>
        public string GetVersionXML()
        {
            StringBuilder oSB = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("versionxml");

            myXmlTextWriter.WriteStartElement("versionid");
            myXmlTextWriter.WriteString(this.Version.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("configuratorid");
            myXmlTextWriter.WriteString(this.ConfiguratorID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("version");
            myXmlTextWriter.WriteString(this.VersionNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("workingpath");
            myXmlTextWriter.WriteString(this.WorkingPath);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("pkversion");
            myXmlTextWriter.WriteString(this.PKVersion.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("localdataaccesstype");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.LocalDataAccessType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IncrementalPKType");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.IncrementalPKType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PKVersionXML");
            myXmlTextWriter.WriteRaw(string.IsNullOrEmpty(this.PKVersionXML) ? this.PKVersionXML : this.PKVersionXML.TrimEnd('\0'));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CompiledPKDLLType");
            myXmlTextWriter.WriteString(this.CompiledPKDLLType.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LatestVersionNumber");
            myXmlTextWriter.WriteRaw(this.LatestVersionNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return oSB.ToString();
        }

        /// <summary>
        /// Ten elements are required: versionid, configuratorid, version, workingpath, pkversion,
        /// localdataaccesstype, AssemblyName, ClassName, ConfiguratorName and ConfiguratorType. If
        /// any is missing, SelectSingleNode returns null and the InnerText access throws, after
        /// earlier fields have already been overwritten.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            XmlElement root         = doc.DocumentElement;
            XmlNode    node         = root.SelectSingleNode("versionid");
            this.Version            = new Guid(node.InnerText);

            node                    = root.SelectSingleNode("configuratorid");
            this.ConfiguratorID     = new Guid(node.InnerText);

            node                    = root.SelectSingleNode("version");
            this.VersionNumber      = Int32.Parse(node.InnerText);

            node                    = root.SelectSingleNode("workingpath");
            this.WorkingPath        = node.InnerText;

            node                    = root.SelectSingleNode("pkversion");
            this.PKVersion          = Int32.Parse(node.InnerText);

            node                    = root.SelectSingleNode("localdataaccesstype");
            this.LocalDataAccessType = Int32.Parse(node.InnerText);

            // Output of GetVersionXML has no AssemblyName element, so loading it here throws at
            // this step.
            node               = root.SelectSingleNode("AssemblyName");
            this.AssemblyName  = node.InnerText;

            node               = root.SelectSingleNode("ClassName");
            this.ClassName     = node.InnerText;

            node                   = root.SelectSingleNode("ConfiguratorName");
            this.ConfiguratorName  = node.InnerText;

            node                   = root.SelectSingleNode("ConfiguratorType");
            this.ConfiguratorType  = Int32.Parse(node.InnerText);

            node                   = root.SelectSingleNode("PKVersionXML");
            // From here on every element is optional; a missing one keeps the field's current
            // value.
            if (node != null)
            {
                // Assigned through the property, so PKDLLInfo is parsed from the embedded markup.
                // An empty element gives "" and no parse.
                this.PKVersionXML          = node.InnerXml;
            }

            node                   = root.SelectSingleNode("IncrementalPKType");
            if (node != null)
            {
                this.IncrementalPKType = Int32.Parse(node.InnerText);
            }

            node = root.SelectSingleNode("CompiledPKDLLType");
            if (node != null)
            {
                this.CompiledPKDLLType = Int32.Parse(node.InnerText);
            }

            node = root.SelectSingleNode("LatestVersionNumber");
            if (node != null)
            {
                this.LatestVersionNumber = Int32.Parse(node.InnerText);
            }

            node = root.SelectSingleNode("SecondaryConfiguratorName");
            if (node != null)
            {
                this.SecondaryConfiguratorName = node.InnerText;
            }

            node = root.SelectSingleNode("SecondaryClassName");
            if (node != null)
            {
                this.SecondaryClassName = node.InnerText;
            }

            node = root.SelectSingleNode("ClassToLoad");
            if (node != null)
            {
                // The integer is cast without a range check; a number with no matching member is
                // stored unchanged.
                this.ClassToLoad = (ConfiguratorClasses)Int32.Parse(node.InnerText);
            }

            node = root.SelectSingleNode("BrandIDs");
            if (node != null)
            {
                this.BrandIDs = BaseSerializationHelper.LoadListIntSerialization(node.InnerXml);
            }
        }

        /// <summary>
        /// This is what is used to determine if a new version of a product is available
        /// </summary>
        public void LoadVersionXML(string sXML)
        {
            // Updates only version-related fields. Names, class names, ClassToLoad and BrandIDs
            // keep their current values.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            XmlElement root = doc.DocumentElement;
            XmlNode node = root.SelectSingleNode("versionid");
            this.Version = new Guid(node.InnerText);

            node = root.SelectSingleNode("configuratorid");
            this.ConfiguratorID = new Guid(node.InnerText);

            node = root.SelectSingleNode("version");
            this.VersionNumber = Int32.Parse(node.InnerText);

            node = root.SelectSingleNode("workingpath");
            this.WorkingPath = node.InnerText;

            node = root.SelectSingleNode("pkversion");
            this.PKVersion = Int32.Parse(node.InnerText);

            node = root.SelectSingleNode("localdataaccesstype");
            this.LocalDataAccessType = Int32.Parse(node.InnerText);

            node = root.SelectSingleNode("IncrementalPKType");
            if (node != null)
            {
                this.IncrementalPKType = Int32.Parse(node.InnerText);
            }

            node = root.SelectSingleNode("PKVersionXML");
            if (node != null)
            {
                this.PKVersionXML = node.InnerXml;
            }        

            node = root.SelectSingleNode("CompiledPKDLLType");
            if (node != null)
            {
                this.CompiledPKDLLType = Int32.Parse(node.InnerText);
            }

            node = root.SelectSingleNode("LatestVersionNumber");
            if (node != null)
            {
                this.LatestVersionNumber = Int32.Parse(node.InnerText);
            }
        }

        public override string ToString()
        {
            // For example, PKVersion 3 with a PKType naming a PKTypes member gives "3  -  <member
            // name> PK". An int with no member prints as the number.
            return this.PKVersion.ToString() + "  -  " + ((PKTypes)this.PKType).ToString() + " PK";
        }

        #region Binary serialization

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The binary layout is the version tag followed by the fields in this fixed order.
            // LoadBinarySerialization reads them in the same order, so the two lists must change
            // together.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.AssemblyName);
            // BrandIDs become a byte array from the helper and are read back with ReadByteArray
            // plus LoadIntBinarySerialization; the same true flag is passed on both sides.
            writer.Write(BaseSerializationHelper.GetIntBinarySerialization(this.BrandIDs, true));
            writer.Write(this.ClassName);
            writer.WriteOptimized(Convert.ToInt32(this.ClassToLoad)); // Convert to int (optimized), so not backward compatible
            writer.WriteOptimized(this.CompiledPKDLLType);
            writer.Write(this.ConfiguratorID);
            writer.Write(this.ConfiguratorName);
            writer.WriteOptimized(this.ConfiguratorType);
            writer.Write(this.GlobalChanges);
            writer.Write(this.GlobalChangesSeries);
            writer.WriteOptimized(this.IncrementalPKType);
            writer.Write(this.LastUpdateCheck);
            writer.WriteOptimized(this.LatestVersionNumber);
            writer.WriteOptimized(this.LocalDataAccessType);
            // PKDLLInfo writes into the same writer at this position, and its loader reads from
            // the same point of the reader, keeping the two streams aligned.
            this.PKDLLInfo.GetBinarySerialization(writer);
            writer.WriteOptimized(this.PKType);
            writer.WriteOptimized(this.PKVersion);
            writer.Write(this.Preferences);
            writer.Write(this.SecondaryClassName);
            writer.Write(this.SecondaryConfiguratorName);
            writer.WriteOptimized(this.TTL);
            writer.Write(this.Version);
            writer.WriteOptimized(this.VersionNumber);
            writer.Write(this.WorkingPath);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The tag is checked before any field is touched, so a mismatched stream leaves the
            // object unchanged.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.AssemblyName        = reader.ReadString();
            this.BrandIDs            = BaseSerializationHelper.LoadIntBinarySerialization(reader.ReadByteArray(), true);
            this.ClassName           = reader.ReadString();
            this.ClassToLoad         = (ConfiguratorClasses)reader.ReadOptimizedInt32();
            this.CompiledPKDLLType   = reader.ReadOptimizedInt32();
            this.ConfiguratorID      = reader.ReadGuid();
            this.ConfiguratorName    = reader.ReadString();
            this.ConfiguratorType    = reader.ReadOptimizedInt32();
            this.GlobalChanges       = reader.ReadString();
            this.GlobalChangesSeries = reader.ReadString();
            this.IncrementalPKType   = reader.ReadOptimizedInt32();
            this.LastUpdateCheck     = reader.ReadDateTime();
            this.LatestVersionNumber = reader.ReadOptimizedInt32();
            this.LocalDataAccessType = reader.ReadOptimizedInt32();
            this.PKDLLInfo.LoadBinarySerialization(reader);
            this.PKType              = reader.ReadOptimizedInt32();
            this.PKVersion           = reader.ReadOptimizedInt32();
            this.Preferences         = reader.ReadString();
            this.SecondaryClassName  = reader.ReadString();
            this.SecondaryConfiguratorName = reader.ReadString();
            this.TTL                 = reader.ReadOptimizedInt32();
            this.Version             = reader.ReadGuid();
            this.VersionNumber       = reader.ReadOptimizedInt32();
            this.WorkingPath         = reader.ReadString();


            // The reader is closed only for a standalone load. When a parent drives the load, the
            // reader stays open for the parent's remaining fields.
            if (!CalledFromParent) 
            { 
                reader.Close(); 
            }
        }
        #endregion
    }
}
