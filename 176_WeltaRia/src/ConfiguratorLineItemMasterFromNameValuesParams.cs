/*
 * Extends the base configurator parameters' XML with a UI flag and a line payload by editing the
 * base output rather than writing it from scratch. GetSerialization parses the base string into an
 * XmlDocument and appends two children to its root. LoadSerialization lets the base read the
 * shared elements, then parses the same string again for the two extra ones, which the base loop
 * skips because it has no case for them.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Xml.Schema;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// Adds a UI flag and a FENMEROLineData payload to the base parameters, and extends the base XML
    /// root with two extra child elements.
    /// </summary>
    public class ConfiguratorLineItemMasterFromNameValuesParams : ConfiguratorLineItemMasterParams
    {
        public ConfiguratorLineItemMasterFromNameValuesParams()
            : base()
        {
            
        }

        /// <summary>
        /// Copies the base values through the base copy constructor, then the two values this type
        /// adds.
        /// </summary>
        public ConfiguratorLineItemMasterFromNameValuesParams(ConfiguratorLineItemMasterFromNameValuesParams input)
            : base(input) 
        {
            this.ShowConfiguratorUI = input.ShowConfiguratorUI;
            this.LineData = input.LineData;
        }

        /// <summary>
        /// Builds from plain base parameters, so ShowConfiguratorUI starts false and LineData
        /// starts null.
        /// </summary>
        public ConfiguratorLineItemMasterFromNameValuesParams(ConfiguratorLineItemMasterParams input)
            : base(input)
        {
            
        }

        public bool ShowConfiguratorUI { get; set; }

        public FENMEROLineData LineData { get; set; }

        

        #region Load/Get Serialization

        public override string GetSerialization()
        {
            string input = base.GetSerialization();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(input);
            XmlNode newNode;

            newNode = doc.CreateElement("ShowConfiguratorUI");
            // The flag is stored as the text "1" for true or "0" for false; loading reverses it
            // with int.Parse then Convert.ToBoolean, so any nonzero number reads as true.
            newNode.InnerText = Convert.ToInt32(this.ShowConfiguratorUI).ToString();
            doc.DocumentElement.AppendChild(newNode);

            if (this.LineData != null)
            {
                newNode = doc.CreateElement("LineData");
                // The element is written only when LineData is set.
                newNode.InnerXml = this.LineData.GetSerialization();
                doc.DocumentElement.AppendChild(newNode);
            }

            // Returning the root's OuterXml leaves out any XML declaration the base writer put in
            // front.
            return doc.DocumentElement.OuterXml;

        }

        public override void LoadSerialization(string XML)
        {
            base.LoadSerialization(XML);
            // The base has already returned on null or empty input; this guard keeps LoadXml from
            // running on it here.
            if (string.IsNullOrEmpty(XML)) return;
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(XML);


            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                {
                    continue;
                }

                switch (node.Name)
                {
                    case "ShowConfiguratorUI":
                        this.ShowConfiguratorUI = Convert.ToBoolean(int.Parse(node.InnerText));
                        break;
                    case "LineData":
                        this.LineData = new FENMEROLineData();
                        // GetSerialization put the nested serialization inside this element as
                        // inner XML, so its first child node is the nested root handed to
                        // FENMEROLineData.
                        this.LineData.LoadSerialization(node.ChildNodes[0]);
                        break;
                }


            }

        }

        #endregion
    }

}
