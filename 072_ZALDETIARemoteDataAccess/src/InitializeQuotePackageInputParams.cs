using System;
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
    /// InitializeQuotePackageInputParams class provides a way to serialize and load
    /// data retrieved from database.
    /// </summary>
    public class InitializeQuotePackageInputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "InitializeQuotePackageInputParams";

        /// <summary>
        /// Serialization version number
        /// </summary>
        public const int SerializationVersion = 1;

        #region Properties

        /// <summary>
        /// UserID of the current user
        /// </summary>
        public Guid UserID { get; set; }

        /// <summary>
        /// MachineID of the user's current computer
        /// </summary>
        public Guid MachineID { get; set; }

        /// <summary>
        /// QuoteID for the specific quote to load info for
        /// </summary>
        public Guid QuoteID { get; set; }

        /// <summary>
        /// Whether to return just the Quote infos or just the LineItem infos
        /// </summary>
        public bool LoadQuoteInfoOnly { get; set; }

        /// <summary>
        /// List of the Guid and Hash that represents the Attachment to the Agreement
        /// </summary>
        public string AttachmentHashCodeListXML { get; set; }

        /// <summary>
        /// Whether to round the prices before storing
        /// </summary>
        public bool RoundPricesBeforeStoring { get; set; }

        /// <summary>
        /// The precision to use for rounding
        /// </summary>
        public int PercentRoundingPrecision { get; set; }

        /// <summary>
        /// The amount of line items being passed in
        /// </summary>
        public int LineItemCount { get; set; }

        /// <summary>
        /// If there are any line items of Quote.  These have to be explicitly passed in because that 
        /// data is being stored on the computer and could possibly not match up with what is stored on
        /// the server DB
        /// </summary>
        private string LineItemXML { get; set; }

        /// <summary>
        /// The LineItem IDs being passed in
        /// </summary>
        public Guid[] LineItems { get; set; }

        /// <summary>
        /// Serialization of the selected QuotePackage drawing associated with the quote
        /// </summary>
        public string QuoteDrawingSerialization { get; set; }

        /// <summary>
        /// Used for if the Unit Number has changed and the ID has not been updated yet
        /// </summary>
        public string UnitConfigurationSerialization { get; set; }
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

                myXmlWriter.WriteStartElement("UserID");
                myXmlWriter.WriteString(this.UserID.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("MachineID");
                myXmlWriter.WriteString(this.MachineID.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("QuoteID");
                myXmlWriter.WriteString(this.QuoteID.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("LoadQuoteInfoOnly");
                myXmlWriter.WriteString(this.LoadQuoteInfoOnly.ToString());
                myXmlWriter.WriteEndElement();

                //When saving, we only send GUID not all XML. In the BusinessLogic class, we load the XML.
                myXmlWriter.WriteStartElement("AttachmentHashCodeListXML");
                // WriteString treats a null value as empty, so an unset property still writes an
                // empty element.
                myXmlWriter.WriteString(this.AttachmentHashCodeListXML);
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("RoundPricesBeforeStoring");
                myXmlWriter.WriteString(this.RoundPricesBeforeStoring.ToString());
                myXmlWriter.WriteEndElement();
                myXmlWriter.WriteStartElement("PercentRoundingPrecision");
                // This is written with the current culture's integer format, while the loader
                // parses it with int.TryParse, which also uses the current culture.
                myXmlWriter.WriteString(this.PercentRoundingPrecision.ToString());
                myXmlWriter.WriteEndElement();

                // LineItemXML and LineItemCount are written only when LineItems is set, so a null
                // array leaves both elements out and the loader keeps LineItems null.
                if (this.LineItems != null)
                {
                    myXmlWriter.WriteStartElement("LineItemXML");
                    foreach (Guid g in this.LineItems)
                    {
                        myXmlWriter.WriteStartElement("LineItem");
                        myXmlWriter.WriteString(g.ToString());
                        myXmlWriter.WriteEndElement();
                    }
                    myXmlWriter.WriteEndElement();

                    // LineItemCount comes after LineItemXML, so on load the LineItemXML case
                    // stores the raw XML first and the LineItemCount case then builds the array
                    // and fills it.
                    myXmlWriter.WriteStartElement("LineItemCount");
                    myXmlWriter.WriteString(this.LineItemCount.ToString());
                    myXmlWriter.WriteEndElement();
                }

                myXmlWriter.WriteStartElement("QuoteDrawingSerialization");
                myXmlWriter.WriteString(this.QuoteDrawingSerialization);
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("UnitConfigurationSerialization");
                myXmlWriter.WriteString(this.UnitConfigurationSerialization);
                myXmlWriter.WriteEndElement();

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

            NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;
                switch (childNode.Name)
                {
                    case "UserID":
                        UserID = new System.Guid(childNode.InnerText);
                        break;
                    case "MachineID":
                        MachineID = new System.Guid(childNode.InnerText);
                        break;
                    case "QuoteID":
                        QuoteID = new System.Guid(childNode.InnerText);
                        break;
                    case "LoadQuoteInfoOnly":
                        bool loadInfoFlag;
                        // Unparsable text leaves the previous value in place instead of throwing.
                        if (bool.TryParse(childNode.InnerText, out loadInfoFlag))
                            this.LoadQuoteInfoOnly = loadInfoFlag;
                        break;
                    //When saving, we only send GUID not all XML. In the BusinessLogic class, we load the XML.
                    case "AttachmentHashCodeListXML":
                        this.AttachmentHashCodeListXML = childNode.InnerText;
                        break;
                    case "RoundPricesBeforeStoring":
                        bool boolRoundPricesBeforeStoring;
                        if (bool.TryParse(childNode.InnerText, out boolRoundPricesBeforeStoring))
                            this.RoundPricesBeforeStoring = boolRoundPricesBeforeStoring;
                        break;
                    case "PercentRoundingPrecision":
                        int intPercentRoundingPrecision;
                        if (int.TryParse(childNode.InnerText, out intPercentRoundingPrecision))
                            this.PercentRoundingPrecision = intPercentRoundingPrecision;
                        break;
                    case "LineItemCount":
                        int lineCount = 0;
                        // A negative or non-numeric count is skipped, so LineItems stays as it
                        // was.
                        if (!int.TryParse(childNode.InnerText, out lineCount) || lineCount < 0)
                            continue;
                        // The count is capped at the number of LineItem children actually present,
                        // e.g. a count of 5 with 3 children gives an array of 3.
                        XmlNode lineItemsNode = rootNode["LineItemXML"];
                        int availableLineItems = lineItemsNode != null ? lineItemsNode.ChildNodes.Count : 0;
                        if (lineCount > availableLineItems)
                            lineCount = availableLineItems;
                        this.LineItemCount = lineCount;
                        this.LineItems = new Guid[lineCount];
                        // This handles either element order: if LineItemXML came first, its XML is
                        // already stored and is loaded now.
                        if (!string.IsNullOrEmpty(this.LineItemXML))
                        {
                            this.LoadLineItemXML();
                        }
                        break;
                    case "LineItemXML":
                        this.LineItemXML = childNode.OuterXml;
                        // When the count has not been read yet there is no array to fill, so
                        // loading waits for the LineItemCount case.
                        if (this.LineItems == null)
                            continue;
                        this.LoadLineItemXML();
                        break;
                    case "QuoteDrawingSerialization":
                        this.QuoteDrawingSerialization = childNode.InnerText;
                        break;
                    case "UnitConfigurationSerialization":
                        UnitConfigurationSerialization = childNode.InnerText;
                        break;
                }
            }
        }

        /// <summary>
        /// Fills LineItems in document order from the stored LineItemXML and stops at whichever is
        /// smaller, the array length or LineItemCount.
        /// </summary>
        private void LoadLineItemXML()
        {
            XmlDocument xDoc = new XmlDocument();
            // The stored XML keeps the LineItemXML wrapper, so all LineItem children load as a
            // single well-formed document.
            xDoc.LoadXml(LineItemXML);
            int index = 0;
            foreach (XmlNode childNode in xDoc.DocumentElement)
            {
                if (index >= this.LineItems.Length)
                    break;
                // Every child, including whitespace or text nodes, takes an index here and must
                // parse as a Guid.
                this.LineItems[index] = new System.Guid(childNode.InnerText);
                index++;
                if (index >= this.LineItemCount)
                    break;
            }
        }

        #endregion Serialization
    }
}
