/*
 * Records how long one timed operation took and how many records it covered, along with the
 * configurator type, user type and whether the operation was local. These values are saved as XML.
 * Each field is written only when it differs from its constructor default. LocalOperation defaults
 * to true, so it is written only when false. On load, missing elements leave the current values.
 * TimedInfoList writes its items directly under a TimedInfoList root and reads them back by
 * appending one item per child node.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.AutoloaderLib
{
    public class TimedInfo
    {
        private TimedInfoOperation m_eOperation;
        private double m_dDuration;
        private int m_iNumberRecords;
        private ConfiguratorTypes m_oConfiguratorType;
        private UserTypes m_eUserType;
        private bool m_bLocalOperation;

        public TimedInfoOperation Operation
        {
            get { return this.m_eOperation; }
            set { this.m_eOperation = value; }
        }

        public double Duration
        {
            get { return this.m_dDuration; }
            set { this.m_dDuration = value; }
        }

        public int NumberRecords
        {
            get { return this.m_iNumberRecords; }
            set { this.m_iNumberRecords = value; }
        }

        public ConfiguratorTypes ConfiguratorType
        {
            get { return this.m_oConfiguratorType; }
            set { this.m_oConfiguratorType = value; }
        }

        public UserTypes UserType
        {
            get { return this.m_eUserType; }
            set { this.m_eUserType = value; }
        }

        public bool LocalOperation
        {
            get { return this.m_bLocalOperation; }
            set { this.m_bLocalOperation = value; }
        }

        public bool NewConfiguratorUsed { get; set; }

        /// <summary>
        /// These defaults are the values GetSerialization omits: None, 0, ErrorCode, Internal, true
        /// and false. A changed default here needs the matching check there, or the round trip will
        /// change values.
        /// </summary>
        public TimedInfo()
        {
            this.Operation = TimedInfoOperation.None;
            this.Duration = 0;
            this.NumberRecords = 0;
            this.ConfiguratorType = ConfiguratorTypes.ErrorCode;
            this.UserType = UserTypes.Internal;
            this.LocalOperation = true;
            this.NewConfiguratorUsed = false;
        }

        public TimedInfo Clone()
        {
            TimedInfo oData = new TimedInfo()
            {
                Operation = this.Operation,
                Duration = this.Duration,
                NumberRecords = this.NumberRecords,
                ConfiguratorType = this.ConfiguratorType,
                UserType = this.UserType,
                LocalOperation = this.LocalOperation,
                NewConfiguratorUsed = this.NewConfiguratorUsed
            };
            return oData;
        }


        /// <summary>
        /// Writes one TimedInfo element into the caller's open writer. Enums go out as integers and
        /// numbers use the invariant culture. For example, Duration 2.5 with NumberRecords 40 and
        /// every other value at its default writes only &lt;Duration&gt;2.5&lt;/Duration&gt; and
        /// &lt;NumberRecords&gt;40&lt;/NumberRecords&gt;.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("TimedInfo");

            if (this.Operation != TimedInfoOperation.None)
            {
                oWriter.WriteStartElement("Operation");
                oWriter.WriteString(((int)this.Operation).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Only a positive duration is written; zero or negative reloads as 0.
            if (this.Duration > 0)
            {
                oWriter.WriteStartElement("Duration");
                oWriter.WriteString(this.Duration.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.NumberRecords > 0)
            {
                oWriter.WriteStartElement("NumberRecords");
                oWriter.WriteString(this.NumberRecords.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // ErrorCode is the default configurator type and is omitted. Any other member is
            // written as its integer value.
            if (this.ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {
                oWriter.WriteStartElement("ConfiguratorType");
                oWriter.WriteString(((int)this.ConfiguratorType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (this.UserType != UserTypes.Internal)
            {
                oWriter.WriteStartElement("UserType");
                oWriter.WriteString(((int)this.UserType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // The check is inverted compared with the other booleans: since the default is true,
            // only false is written, as "False". An absent element reloads as true.
            if (!this.LocalOperation)
            {
                oWriter.WriteStartElement("LocalOperation");
                oWriter.WriteString(this.LocalOperation.ToString());
                oWriter.WriteEndElement();
            }
            if (this.NewConfiguratorUsed)
            {
                oWriter.WriteStartElement("NewConfiguratorUsed");
                oWriter.WriteString(this.NewConfiguratorUsed.ToString());
                oWriter.WriteEndElement();
            }
            
            oWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serialization);

            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Each value is looked up by element name among node's direct children, so order is
        /// irrelevant. Enum integers are cast without checking that they are defined. A parse
        /// failure throws after the earlier properties have already been assigned.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            XmlNode oNode;

            oNode = node.SelectSingleNode("Operation");
            if (oNode != null)
            {
                this.Operation = (TimedInfoOperation)Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("Duration");
            if (oNode != null)
            {
                this.Duration = Convert.ToDouble(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("NumberRecords");
            if (oNode != null)
            {
                this.NumberRecords = Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("ConfiguratorType");
            if (oNode != null)
            {
                this.ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("UserType");
            if (oNode != null)
            {
                this.UserType = (UserTypes)Convert.ToInt32(oNode.InnerText, CultureInfo.InvariantCulture);
            }
            oNode = node.SelectSingleNode("LocalOperation");
            if (oNode != null)
            {
                // Convert.ToBoolean accepts "True" or "False" in any case, so the written "False"
                // turns the default true back into false.
                this.LocalOperation = Convert.ToBoolean(oNode.InnerText);
            }
            oNode = node.SelectSingleNode("NewConfiguratorUsed");
            if (oNode != null)
            {
                this.NewConfiguratorUsed = Convert.ToBoolean(oNode.InnerText);
            }
        }
    }
    public class TimedInfoList : List<TimedInfo>
    {

        /// <summary>
        /// Adds the same TimedInfo references to a new list, so only the list membership is
        /// independent, not the items.
        /// </summary>
        public TimedInfoList Clone()
        {
            TimedInfoList Clone = new TimedInfoList();

            foreach (TimedInfo oData in this)
            {
                Clone.Add(oData);
            }
            return Clone;
        }

        /// <summary>
        /// Writes a TimedInfoList root holding one TimedInfo element per item, in list order, into
        /// the caller's writer.
        /// </summary>
        public void GetSerialization(System.Xml.XmlWriter oWriter)
        {
            oWriter.WriteStartElement("TimedInfoList");

            foreach (TimedInfo oData in this)
            {
                oData.GetSerialization(oWriter);
            }
            
            oWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the text and turns each child node of the root into a new TimedInfo, appended
        /// after any existing items. The root name is not checked, and the items are expected
        /// directly under it, as GetSerialization writes them.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXML);

            XmlNode oParentNode = oDoc.DocumentElement;
            foreach (XmlNode oNode in oParentNode.ChildNodes)
            {
                TimedInfo oData = new TimedInfo();
                oData.LoadSerialization(oNode);
                this.Add(oData);
            }
        }

    }
}
