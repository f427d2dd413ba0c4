using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Holds one line's units and free name/value pairs and writes them to XML under a FENMEROLineData
    /// element, and reads them back.
    /// </summary>
    public class FENMEROLineData
    {
        #region Constructor
        public FENMEROLineData()
        {
            this.Units = new FENMEROUnits();
            this.NameValues = new FENMERONameValueDictionary();
        }
        #endregion

        #region Properties
        public FENMEROUnits Units { private set; get; }
        public FENMERONameValueDictionary NameValues { private set; get; }
        public bool EnableLogging { set; get; }
        public string LogMessages { set; get; }
        #endregion

        #region Methods
        public string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            builder.AppendLine(this.Units.GetDisplay());
            builder.AppendLine();
            foreach (KeyValuePair<string, string> nameValue in this.NameValues)
            {
                builder.AppendLine("Name=" + nameValue.Key + " Value=" + nameValue.Value);
            }
            return builder.ToString();
        }

        /// <summary>
        /// Wraps GetSerialization(XmlWriter) in a writer over a StringBuilder; Close must come
        /// before ToString so everything buffered is in the builder.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// Each child element is written only when it has data, so an empty line writes just an
        /// empty FENMEROLineData element, and EnableLogging is written only when true.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Opening FENMEROLineData element
            myXmlTextWriter.WriteStartElement("FENMEROLineData");

            CultureInfo oCI = CultureInfo.InvariantCulture;

            // Units
            if (this.Units.HasData())
            {
                myXmlTextWriter.WriteStartElement("Units");
                this.Units.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.WriteEndElement();
            }

            // NameValues
            if (this.NameValues.HasData())
            {
                myXmlTextWriter.WriteStartElement("NameValues");
                this.NameValues.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.WriteEndElement();
            }

            // Log Messages
            if (!string.IsNullOrWhiteSpace(this.LogMessages))
            {
                myXmlTextWriter.WriteStartElement("LogMessages");
                myXmlTextWriter.WriteString(this.LogMessages);
                myXmlTextWriter.WriteEndElement();
            }

            // Enable Logging
            if (this.EnableLogging)
            {
                myXmlTextWriter.WriteStartElement("EnableLogging");
                // The flag is written as 1, never as "True", because LoadSerialization reads it
                // back with int.Parse.
                myXmlTextWriter.WriteString(Convert.ToInt32(this.EnableLogging).ToString());
                myXmlTextWriter.WriteEndElement();
            }

            // Closing FENMEROLineData Element
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Throws XmlException when the string is not well-formed XML.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement);
        }

        /// <summary>
        /// Child elements with unknown names are skipped. Loading adds to the current units and
        /// name/values and does not clear them first.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element)
                {
                    string text = xmlNode.InnerText;
                    switch (xmlNode.Name)
                    {
                        case "Units":
                            // Passes the Units element itself, because FENMEROUnits.LoadSerialization
                            // looks for a FENMEROUnits child under the node it is given.
                            this.Units.LoadSerialization(xmlNode);
                            break;
                        case "NameValues":
                            // Passes the first child, the FENMERONameValueDictionary element, because
                            // the dictionary reads its NameValue elements from the node it is
                            // given. Whitespace or a comment in that first place would hide the
                            // pairs.
                            this.NameValues.LoadSerialization(xmlNode.ChildNodes[0]);
                            break;
                        case "LogMessages":
                            this.LogMessages = xmlNode.InnerText;
                            break;
                        case "EnableLogging":
                            // Expects the 1 or 0 written by GetSerialization; "true" or an empty
                            // value throws FormatException.
                            this.EnableLogging = Convert.ToBoolean(int.Parse(xmlNode.InnerText));
                            break;
                    }
                }
            }
        }
        #endregion
    }
}
