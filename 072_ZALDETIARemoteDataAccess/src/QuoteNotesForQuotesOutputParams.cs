using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    //************************* Serialization Specification ************************
    ///   The XML schema for this serialization is stored in RemoteDataAccess\Serializables\xsd.
    /// 
    ///   VERSION   DESCRIPTION
    ///   1         Initial version
    ///           
    /// QuoteNotesForQuotesOutputParams class provides a way to serialize and load
    /// data retrieved from database.
    /// </summary>
    public class QuoteNotesForQuotesOutputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "GetQuoteNotesForQuotesOutputParams";
        /// <summary>
        /// Maps a quote ID to its notes text; null until set or loaded, and a null map writes no
        /// element.
        /// </summary>
        public Dictionary<Guid, string> QuoteNotesForQuoteID { get; set; }        

        #region Serialization

        /// <summary>
        /// This method serializes this object in XML format.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();

            StringBuilder sb = new StringBuilder();
            using (System.Xml.XmlWriter myXmlWriter = System.Xml.XmlWriter.Create(sb, settings))
            {
                NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;
                //set the root element 
                myXmlWriter.WriteStartElement(SerializationName);

                if (this.QuoteNotesForQuoteID != null)
                {
                    myXmlWriter.WriteStartElement("QuoteNotesForQuoteID");
                    // Each entry is written as a QuoteValue holding a Key and a Value child.
                    foreach (KeyValuePair<Guid, string> kvp in this.QuoteNotesForQuoteID)
                    {
                        myXmlWriter.WriteStartElement("QuoteValue");

                        myXmlWriter.WriteStartElement("Key");
                        myXmlWriter.WriteString(kvp.Key.ToString());
                        myXmlWriter.WriteEndElement();

                        myXmlWriter.WriteStartElement("Value");
                        myXmlWriter.WriteString(kvp.Value);
                        myXmlWriter.WriteEndElement();

                        myXmlWriter.WriteEndElement();
                    }
                    myXmlWriter.WriteEndElement();
                }
                
                myXmlWriter.WriteEndElement();
            }

            return sb.ToString();
        }


        /// <summary>
        /// This method deserializes this object (it only contains primitive members).
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// This method deserializes this object from an XML node
        /// (it only contains primitive members).
        /// </summary>
        /// <param name="rootNode">
        /// The node to deserialize from.
        /// </param>
        /// <remarks>
        /// Use this method when you want to deserialize only this object from the
        /// XML.  If other information is in the same XML as this object's
        /// serialization and you wish to deserialize that other information too,
        /// then use the LoadSerialization(string xml) method because it handles
        /// deserializing the other info.
        /// </remarks>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            // The non-short-circuit & evaluates both sides, which is harmless here because
            // ChildNodes is never null on an XmlNode.
            if (rootNode.ChildNodes != null & rootNode.ChildNodes.Count > 0)
            {
                foreach(XmlNode childNode in rootNode.ChildNodes)
                {
                    if (childNode.NodeType == XmlNodeType.Element && childNode.Name == "QuoteNotesForQuoteID")
                    {
                        this.QuoteNotesForQuoteID = new Dictionary<Guid, string>();
                        foreach(XmlNode quoteValueNode in childNode.ChildNodes)
                        {
                            // This tests the parent's node type, so only the QuoteValue name check
                            // filters the children.
                            if (childNode.NodeType == XmlNodeType.Element && quoteValueNode.Name == "QuoteValue")
                            {
                                // A QuoteValue with no Key child is added under Guid.Empty, and
                                // one with no Value child gets an empty string.
                                Guid key = Guid.Empty;
                                string val = "";
                                foreach(XmlNode quoteValueChilds in quoteValueNode.ChildNodes)
                                {
                                    // This checks the outer node rather than each child, so every
                                    // child reaches the switch, and only the Key and Value names
                                    // have any effect.
                                    if (childNode.NodeType == XmlNodeType.Element)
                                    {
                                        switch(quoteValueChilds.Name)
                                        {
                                            case "Key":
                                                key = new Guid(quoteValueChilds.InnerText);
                                                break;
                                            case "Value":
                                                val = quoteValueChilds.InnerText;
                                                break;
                                        }
                                    }
                                }
                                // Dictionary.Add throws ArgumentException on a duplicate key, so
                                // two QuoteValues with the same Key, or two with no Key, stop the
                                // load.
                                QuoteNotesForQuoteID.Add(key, val);
                            }
                        }
                    }
                }
            }
        }
        #endregion Serialization
    }
}
