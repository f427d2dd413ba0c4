using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Collections.Generic;
using WeltaRia.WebCommon;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Represents a configurator global change
    /// </summary>
    public class GlobalChange : WELLERIABinarySerialization
    {
        //should be incremented on each Serialization change.
        const short m_iBinarySerializeVersion = 2;

        /// <summary>
        /// Initialize <see cref="GlobalChange"/> class data members to default values
        /// </summary>
        public GlobalChange()
		{
            //default values

            this.BrandID               = 0;
            this.MatchUnanswered       = true;
            // A GlobalChange starts as a plain change rather than a preference, so
            // TreatAsPreference is false until PreferenceType is set.
            this.PreferenceType        = ConfiguratorPreferenceType.None;
            // New changes start active; LoadSerialization also falls back to true when the
            // PreferenceIsActive element is absent.
            this.PreferenceIsActive    = true;
		}

        //public properties

        /// <summary>
        /// The global change name
        /// </summary>
        public string Name     
        { 
            get;
            set;
        }      

        /// <summary>
        /// The global change applies only when the existing answer value matches one of the values 
        /// specified in this collection (or is unanswered when MatchUnanswered is true).
        /// If the collection is empty, then any answer will match it.
        /// </summary>
        public List<string> MatchValues
        {
            get;
            set;
        }
        
        /// <summary>
        /// If true, then the global change will also apply when the existing answer value is empty.
        /// By default, this is true.
        /// Note that if the MatchValues collection is non-empty, then this property is ignored.
        /// </summary>
        public bool MatchUnanswered
        { 
            get;
            set;
        }

        /// <summary>
        /// If true, then this global change affects saved preferences in addition to replacement values 
        /// and product selection IDs.  Also, the session will automatically apply this global change to 
        /// each new session.
        /// </summary>
        public bool TreatAsPreference
        { 
            get 
            { 
                // Derived only from PreferenceType and has no setter, so the value written to XML
                // and binary is never read back into this property.
                return this.PreferenceType != ConfiguratorPreferenceType.None; 
            } 
        }

        /// <summary>
        /// Returns the <see cref="ZALDETIA.CommonLibrary.ConfiguratorPreferenceType"/>
        /// </summary>
        public ConfiguratorPreferenceType PreferenceType
        { 
            get;
            set;
        }

        /// <summary>
        /// Set <see cref="PreferenceIsActive"/>. if <value>true</value>, <see cref="GlobalChange"/> is active
        /// </summary>
        public bool PreferenceIsActive
        {
            get;
            set;
        }
       

        /// <summary>
        /// If this global change affects existing answers, then this value is set as the new answer value.
        /// </summary>
        public string ReplacementAnswerValue
        { 
            get;
            set;
        }

        /// <summary>
        /// The generic attribute replacement value.  If this global change is to be applied, then the 
        /// replacement will only happen if and only if the generic attribute name (or ObjectDataProperty name, 
        /// for a backend property object) is identical to this global change's name.
        /// </summary>
        public string ReplacementValue
        { 
            get;
            set;
        }

        /// <summary>
        /// Specifies the answergroup in which replacement takes place
        /// </summary>
        public string GroupBackendName
        { 
            get;
            set;
        }

        /// <summary>
        /// The product brand ID for this global change 
        /// </summary>
        public int BrandID
        { 
            get;
            set;
        }

        /// <summary>
        /// This global change applies only to pages containing this tag (unless no tag is specified).
        /// </summary>
        public string Tag
        { 
            get;
            set;
        }

        /// <summary>
        /// If true, then this global change applies to a product selection replacement when the product 
        /// selection rule is prompt and display (in which case the GroupBackendName is ignored).  In all 
        /// other cases, this value should be set to false (this property precludes the need for a duplicate 
        /// GlobalChangeList collection within each product selection).
        /// </summary>
        public bool IsProductSelection
        { 
            get;
            set;
        }

        /// <summary>
        /// When applying this global change to a session, this value is set to true if any attempts 
        /// to find a match were made, whether successful or not.
        /// </summary>
        public bool TriedToApplyGlobalChange
        { 
            get;
            set;
        }

        //public methods

        /// <summary>
        /// The string representation is simply the global change name.
        /// </summary>
		public override string ToString()
		{
            //return the name for global changes
            return this.Name;
		}

        /// <summary>
        /// Serialize member variables
        /// </summary>
        /// <param name="myXmlTextWriter"><see cref="XmlWriter"/></param>
        /// <remarks>
        /// This Serialization shouldn't be aggregated since is not save as Attribute. XmlSerializer or SerializationWriter should be used instead
        /// </remarks>
        public void GetSerialization(XmlWriter myXmlTextWriter)
		{
            // Invariant culture keeps the BrandID text free of culture-specific digit grouping, so
            // int.Parse on load reads the same number.
            CultureInfo oCultureInfo = CultureInfo.InvariantCulture;

            //write the root
            myXmlTextWriter.WriteStartElement("GlobalChange");

            //write the name
            if (!String.IsNullOrEmpty(this.Name))
            {
                //write it
                myXmlTextWriter.WriteStartElement("Name");
                myXmlTextWriter.WriteString(this.Name);
                myXmlTextWriter.WriteEndElement();
            }

            //write the replacement value
            if (!String.IsNullOrEmpty(this.ReplacementValue))
            {
                //write it
                myXmlTextWriter.WriteStartElement("RVal");
                myXmlTextWriter.WriteString(this.ReplacementValue);
                myXmlTextWriter.WriteEndElement();
            }

            //write the group
            if (!String.IsNullOrEmpty(this.GroupBackendName))
            {
                //write it
                myXmlTextWriter.WriteStartElement("Backend");
                myXmlTextWriter.WriteString(this.GroupBackendName);
                myXmlTextWriter.WriteEndElement();
            }

            //write the tag
            if (!String.IsNullOrEmpty(this.Tag))
            {
                //write it
                myXmlTextWriter.WriteStartElement("Tag");
                myXmlTextWriter.WriteString(this.Tag);
                myXmlTextWriter.WriteEndElement();
            }

            //write whether or not this is a product selection
            if (this.IsProductSelection)
            {
                //write it
                myXmlTextWriter.WriteStartElement("IsProductSelection");
                // The element is written only when true; on load its absence leaves
                // IsProductSelection at whatever value the instance already held.
                myXmlTextWriter.WriteString(this.IsProductSelection.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            //write the brand
            if (this.BrandID > 0)
            {
                //write it
                myXmlTextWriter.WriteStartElement("BrandID");
                myXmlTextWriter.WriteString(this.BrandID.ToString(oCultureInfo));
                myXmlTextWriter.WriteEndElement();
            }

            //write whether it matches unanswered
            myXmlTextWriter.WriteStartElement("MatchUnanswered");
            // Always written, because LoadSerialization resets MatchUnanswered to true and an
            // omitted false would come back as true.
            myXmlTextWriter.WriteString(this.MatchUnanswered.ToString());
            myXmlTextWriter.WriteEndElement();

            //write matched values, if any
            if (this.MatchValues != null)
            {
                //write the root
                myXmlTextWriter.WriteStartElement("MatchValues");

                //write each one
                foreach (string sMatchValue in this.MatchValues)
                {
                    //write it
                    myXmlTextWriter.WriteStartElement("MatchValue");
                    myXmlTextWriter.WriteString(sMatchValue);
                    myXmlTextWriter.WriteEndElement();
                }

                //close root
                myXmlTextWriter.WriteEndElement();
            }

            //write whether it works as a preference
            myXmlTextWriter.WriteStartElement("TreatAsPreference");
            // Written for readers of the XML only; LoadSerialization ignores this element and
            // rebuilds the flag from PreferenceType.
            myXmlTextWriter.WriteString(this.TreatAsPreference.ToString());
            myXmlTextWriter.WriteEndElement();

            //write the replacement answer value
            if (!String.IsNullOrEmpty(this.ReplacementAnswerValue))
            {
                //write it
                myXmlTextWriter.WriteStartElement("ReplacementAnswerValue");
                myXmlTextWriter.WriteString(this.ReplacementAnswerValue);
                myXmlTextWriter.WriteEndElement();
            }

            //write the preference type
            myXmlTextWriter.WriteStartElement("PreferenceType");
            // The enum is written by name, so renaming a ConfiguratorPreferenceType member makes
            // Enum.Parse fail on XML saved earlier.
            myXmlTextWriter.WriteString(this.PreferenceType.ToString());
            myXmlTextWriter.WriteEndElement();

            //write the preference is active flag
            myXmlTextWriter.WriteStartElement("PreferenceIsActive");
            myXmlTextWriter.WriteString(this.PreferenceIsActive.ToString());
            myXmlTextWriter.WriteEndElement();

            //close root
            myXmlTextWriter.WriteEndElement();
		}

        /// <summary>
        /// Serialize the object and return xml in a string
        /// </summary>
        /// <returns>string containing xml of serialization</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;

            // The writer is not in a using block, so an exception from the nested serialization
            // skips Close.
            XmlWriter oWriter = XmlWriter.Create(sb, xmlSettings);
            this.GetSerialization(oWriter);

            oWriter.Flush();
            oWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Load member variables with all serialized data
        /// </summary>
        /// <param name="serialization">string containing xml representation of state</param>
        /// <remarks>
        /// This Serialization shouldn't be aggregated since is not save as Attribute. XmlSerializer or SerializationReader should be used instead
        /// </remarks>
        public void LoadSerialization(string serialization)
        {
            //get the root node
            XmlDocument oXmlDocument = new XmlDocument();
            // The string must hold exactly one GlobalChange root element; LoadXml throws on
            // malformed XML.
            oXmlDocument.LoadXml(serialization);
            XmlNode Root = oXmlDocument.DocumentElement;
            this.LoadSerialization(Root);
        }

        /// <summary>
        /// Load All Global Changes
        /// </summary>
        /// <param name="Root">xml node</param>
        public void LoadSerialization(XmlNode Root)
        {
            //reset the list
            this.MatchValues = null;

            //reset the configurator match
            this.MatchUnanswered = true;

            //grab the invariant culture
            CultureInfo oCultureInfo = CultureInfo.InvariantCulture;

            // Elements that are absent leave the matching property unchanged, except MatchValues,
            // MatchUnanswered, PreferenceType and PreferenceIsActive, which are reset first.
            XmlNode oXmlNode;

            //get the name
            oXmlNode = Root.SelectSingleNode("Name");
            if (oXmlNode != null)
                this.Name = oXmlNode.InnerText;

            //get the replacement value
            oXmlNode = Root.SelectSingleNode("RVal");
            if (oXmlNode != null)
                this.ReplacementValue = oXmlNode.InnerText;

            //get the group
            oXmlNode = Root.SelectSingleNode("Backend");
            if (oXmlNode != null)
                this.GroupBackendName = oXmlNode.InnerText;

            //get the brand id
            oXmlNode = Root.SelectSingleNode("BrandID");
            // int.Parse uses the current culture here, even though the writer formats BrandID with
            // the invariant culture.
            if (oXmlNode != null)
                this.BrandID = int.Parse(oXmlNode.InnerText);

            //get the tag
            oXmlNode = Root.SelectSingleNode("Tag");
            if (oXmlNode != null)
                this.Tag = oXmlNode.InnerText;

            //get whether it's a product selection replacement
            oXmlNode = Root.SelectSingleNode("IsProductSelection");
            if (oXmlNode != null)
                this.IsProductSelection = bool.Parse(oXmlNode.InnerText);

            //get whether it matches unanswered
            oXmlNode = Root.SelectSingleNode("MatchUnanswered");
            if (oXmlNode != null)
                this.MatchUnanswered = bool.Parse(oXmlNode.InnerText);

            //get the match values
            oXmlNode = Root.SelectSingleNode("MatchValues");
            // Non-element children such as whitespace or comments are skipped, so only MatchValue
            // elements add entries.
            if (oXmlNode != null)
            {
                //create the list
                this.MatchValues = new List<string>();

                //get the list
                foreach (XmlNode oXmlMatchNode in oXmlNode.ChildNodes)
                {
                    //add only elements to the list
                    if (oXmlMatchNode is XmlElement)
                        this.MatchValues.Add(oXmlMatchNode.InnerText);
                }
            }

            //get the replacement answer value
            oXmlNode = Root.SelectSingleNode("ReplacementAnswerValue");
            if (oXmlNode != null)
                this.ReplacementAnswerValue = oXmlNode.InnerText;
            //get the preference type, defaulting to none if the element isn't found,
            //which should only happen when a global change is loaded from the DB before the global change control
            //is instantiated and loaded in a user session
            this.PreferenceType = ConfiguratorPreferenceType.None;
            oXmlNode = Root.SelectSingleNode("PreferenceType");
            if (oXmlNode != null)
                this.PreferenceType = (ConfiguratorPreferenceType)Enum.Parse(typeof(ConfiguratorPreferenceType), oXmlNode.InnerText);

            // Reset before the lookup so an instance that is being reloaded does not keep an old
            // inactive flag.
            this.PreferenceIsActive = true;
            oXmlNode = Root.SelectSingleNode("PreferenceIsActive");
            if (oXmlNode != null)
                this.PreferenceIsActive = bool.Parse(oXmlNode.InnerText);
        }


        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The read order in LoadBinarySerialization must match this write order exactly; any
            // change to the order or to the field types needs the version constant raised.
            writer.WriteOptimized(m_iBinarySerializeVersion);   //Save the Version

            //Header block
            writer.Write(this.Name);
            writer.Write(this.ReplacementValue);
            writer.Write(this.GroupBackendName);
            writer.Write(this.MatchUnanswered);
            writer.WriteOptimized(this.BrandID);
            writer.WriteOptimized(this.Tag);
            writer.Write(this.IsProductSelection);
            // A count of -1 marks a null list so that null and empty stay distinct after a round
            // trip.
            if (this.MatchValues == null)
                writer.WriteOptimized(-1);
            else
            {
                writer.WriteOptimized(this.MatchValues.Count);
                foreach (string sMatchValue in this.MatchValues)
                    writer.Write(sMatchValue);
            }
            // This value is still written so that the binary layout stays the same; the reader
            // reads it and discards it.
            writer.Write(this.TreatAsPreference);   //TreatAsPreference is derived from PreferenceType, but serialize it anyway to test
                                                    //for back compatability
            writer.Write(this.ReplacementAnswerValue);
            // Both values are stored as strings, so the reader must parse them with Enum.Parse and
            // bool.Parse.
            writer.Write(this.PreferenceType.ToString());
            writer.Write(this.PreferenceIsActive.ToString());

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersionFound = reader.ReadOptimizedInt16();
            
            // Binary data of any other version is rejected with no conversion path, so raising the
            // version makes all older saved data unreadable.
            if (iVersionFound != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            //Header block
            this.Name = reader.ReadString();
            this.ReplacementValue = reader.ReadString();
            this.GroupBackendName = reader.ReadString();
            this.MatchUnanswered = reader.ReadBoolean();
            this.BrandID = reader.ReadOptimizedInt32();
            this.Tag = reader.ReadOptimizedString();
            this.IsProductSelection = reader.ReadBoolean();
            int iMatchValuesCount = reader.ReadOptimizedInt32();
            if (iMatchValuesCount < 0)
                this.MatchValues = null;
            else
            {
                this.MatchValues = new List<string>(iMatchValuesCount);
                for (int iLoop = 0; iLoop < iMatchValuesCount; iLoop++)
                    this.MatchValues.Add(reader.ReadString());
            }
            // This boolean must still be consumed to keep the reader in step with the fields that
            // follow.
            reader.ReadBoolean();    //TreatAsPreference -- don't need this because it's determined by PreferenceType below
            this.ReplacementAnswerValue = reader.ReadString();
            //read the preference type as a string
            this.PreferenceType = (ConfiguratorPreferenceType)Enum.Parse(typeof(ConfiguratorPreferenceType), reader.ReadString());
            this.PreferenceIsActive = bool.Parse(reader.ReadString());

            // Only the outermost call closes the reader; a parent that is still reading further
            // fields passes true.
            if (CalledFromParent == false)
                reader.Close();
        }
    }
}
