/*
 * Describes one configurator entry that can be picked: a display name, configurator ID, brand ID,
 * class to load, an OCT value and a null-choice flag. The entry round-trips through a small XML
 * element. GetSerialization writes each field as a child element whose Value attribute holds the
 * text. LoadSerialization reads those elements back by name, so the element names and value
 * formats used on the two sides must stay in step.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using System.Runtime.Serialization.Formatters.Binary;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Because this is a struct, it is copied on assignment. LoadSerialization changes only the
    /// instance it is called on, so calling it on a copy, such as a value read through a List
    /// indexer, leaves the stored entry unchanged.
    /// </summary>
    public struct ConfiguratorChoice
    {
        public string DisplayName;
        public Guid ConfiguratorID;
        public Int32 BrandID;
        public ConfiguratorClasses ClassToLoad;
        public OtherConfigurationTechnologies OCT;
        public bool IsNullChoice;

        /// <summary>
        /// Shorthand for a regular, non-null choice.
        /// </summary>
        public ConfiguratorChoice(string name)
            : this(name, false)
        {
        }

        public ConfiguratorChoice(string name, bool isNullChoice)
        {
            DisplayName = name;
            ConfiguratorID = Guid.Empty;
            BrandID = 0;
            ClassToLoad = ConfiguratorClasses.Primary;
            OCT = OtherConfigurationTechnologies.None;
            IsNullChoice = isNullChoice;
        }

        public override string ToString()
        {
            return DisplayName;
        }

        public string GetSerialization()
        {
            StringBuilder oSB = new StringBuilder();
            // Flush before reading the builder moves any text the writer still holds into oSB;
            // without it the returned string can be cut short.
            XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("ConfiguratorChoice");
            this.WriteSerializedProperties(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return oSB.ToString();
        }

        private void WriteSerializedProperties(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("DisplayName");
            myXmlTextWriter.WriteAttributeString("Value", this.DisplayName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ConfiguratorID");
            myXmlTextWriter.WriteAttributeString("Value", this.ConfiguratorID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("BrandID");
            // Invariant culture is used here and again in LoadSerialization, so the number and
            // boolean text does not depend on the machine's culture settings. IsNullChoice comes
            // out as "True" or "False", which Convert.ToBoolean reads back.
            myXmlTextWriter.WriteAttributeString("Value", this.BrandID.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ClassToLoad");
            // Enums are stored by member name, such as "Primary", and parsed back with Enum.Parse.
            // Renaming a member therefore makes older serializations fail to load.
            myXmlTextWriter.WriteAttributeString("Value", ClassToLoad.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("OCT");
            myXmlTextWriter.WriteAttributeString("Value", this.OCT.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IsNullChoice");
            myXmlTextWriter.WriteAttributeString("Value", this.IsNullChoice.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Child elements may come in any order. Each element's first attribute is taken as its
        /// value, whatever that attribute is named. Text and comment nodes are skipped, unknown
        /// element names are ignored, and a missing element leaves the current field value. A
        /// malformed GUID, number, boolean or enum name makes the matching parse call throw.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode childNode in node.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    string value = childNode.Attributes[0].Value;

                    switch (childNode.Name)
                    {
                        case "DisplayName":
                            this.DisplayName = value;
                            break;
                        case "ConfiguratorID":
                            this.ConfiguratorID = new Guid(value);
                            break;
                        case "BrandID":
                            this.BrandID = Convert.ToInt32(value, CultureInfo.InvariantCulture);
                            break;
                        case "ClassToLoad":
                            this.ClassToLoad = (ConfiguratorClasses)Enum.Parse(typeof(ConfiguratorClasses), value);
                            break;
                        case "OCT":
                            this.OCT = (OtherConfigurationTechnologies)Enum.Parse(typeof(OtherConfigurationTechnologies), value);
                            break;
                        case "IsNullChoice":
                            this.IsNullChoice = Convert.ToBoolean(value, CultureInfo.InvariantCulture);
                            break;
                    }
                }
            }
        }
    }
}
