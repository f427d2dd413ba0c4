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
    /// QuoteNotesForQuotesInputParams class provides a way to serialize and load
    /// data retrieved from database.
    /// </summary>
    public class QuoteNotesForQuotesInputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "GetQuoteNotesForQuotesInputParams";

        #region Properties
        /// <summary>
        /// QuoteIDs stays null until set or loaded; a null list writes no QuoteIDs element at all.
        /// </summary>
        public List<Guid> QuoteIDs { get; set; }
        #endregion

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

                // An empty list still writes an empty QuoteIDs element, which loads back as an
                // empty list rather than null.
                if (this.QuoteIDs != null)
                {
                    myXmlWriter.WriteStartElement("QuoteIDs");
                    foreach (Guid g in this.QuoteIDs)
                    {
                        myXmlWriter.WriteStartElement("QuoteID");
                        myXmlWriter.WriteString(g.ToString());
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

            if (rootNode.ChildNodes != null && rootNode.ChildNodes.Count > 0)
            {
                foreach(XmlNode childNode in rootNode.ChildNodes)
                {
                    if (childNode.NodeType == XmlNodeType.Element && childNode.Name == "QuoteIDs")
                    {
                        // Each QuoteIDs element replaces the list, so if there are several only
                        // the last one is kept.
                        this.QuoteIDs = new List<Guid>();
                        foreach(XmlNode  quoteID in childNode.ChildNodes)
                        {
                            // The node-type test looks at the parent, which is always an element
                            // here; the name test alone filters out non-QuoteID children.
                            if (childNode.NodeType == XmlNodeType.Element && quoteID.Name == "QuoteID")
                            {
                                // A QuoteID with empty or malformed text throws FormatException
                                // and ends the load.
                                Guid fID = new Guid(quoteID.InnerText);
                                QuoteIDs.Add(fID);
                            }
                        }
                    }
                }
            }
        }
        #endregion Serialization
    }
}
