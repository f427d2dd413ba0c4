using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia {

	/// <summary>
	/// A wrapper class for an XML document.  It is used for parsing XML.
	/// </summary>
    public class DealerXMLInput {
        /// <summary>
        /// The four lists hold the format file's fields in file order, and that order becomes the
        /// order of the output elements.
        /// </summary>
        private XMLFieldList alQuoteFields;
        private XMLFieldList alQuoteHeaderFields;
        private XMLFieldList alLineItemMasterFields;
        private XMLFieldList alLineItemFields;

        /// <summary>
        /// Constructor - initializes the field lists and populates them
        /// with the XML information provided.
        /// </summary>
        /// <param name="sXML">The xml you want to load</param>
        public DealerXMLInput(string sXML) {
            // Defaults
            alQuoteFields = new XMLFieldList();
            alQuoteHeaderFields = new XMLFieldList();
            alLineItemMasterFields = new XMLFieldList();
            alLineItemFields = new XMLFieldList();

            // Runs after the lists are created, so a missing section leaves its list empty rather
            // than null.
            LoadData(sXML);
        }

        /// <summary>
        /// The Quote fields for export
        /// </summary>
        public XMLFieldList QuoteFields {
            get { return alQuoteFields; }
            set { alQuoteFields = value; }
        }

        /// <summary>
        /// The Quote Header fields for export
        /// </summary>
        public XMLFieldList QuoteHeaderFields {
            get { return alQuoteHeaderFields; }
            set { alQuoteHeaderFields = value; }
        }

        /// <summary>
        /// The LineItem Master fields for export
        /// </summary>
        public XMLFieldList LineItemMasterFields {
            get { return alLineItemMasterFields; }
            set { alLineItemMasterFields = value; }
        }

        /// <summary>
        /// The LineItem fields for export
        /// </summary>
        public XMLFieldList LineItemFields {
            get { return alLineItemFields; }
            set { alLineItemFields = value; }
        }

        /// <summary>
        /// It processes and populates this object's array lists with the fields from 
        /// the XML provided.
        /// </summary>
        /// <param name="sXML">the XML</param>
        private void LoadData(string sXML) {
            // if we don't get any XML, just return
            if (sXML != null && sXML.Length > 0) {
                XmlDocument oXML = new XmlDocument();
                // Throws on malformed XML; the caller treats that as a failed export.
                oXML.LoadXml(sXML);
                XmlNode oNode;

                // Process the Quote Fields
                oNode = oXML.DocumentElement.SelectSingleNode("QuoteFields");
                // Every child node is treated as a Field, so comments or whitespace nodes here
                // make LoadSerialization fail.
                if (oNode != null) {
                    // Process the Field nodes
				
                    foreach (XmlNode oChildNode in oNode.ChildNodes) {
                        // add it to the data structure
                        XMLField oData = new XMLField();
                        // Throws NullReferenceException when a child has no Name or Data element.
                        oData.LoadSerialization(oChildNode);
                        alQuoteFields.Add(oData);
                    }
                }


                // Process the Quote Header Fields
                oNode = oXML.DocumentElement.SelectSingleNode("QuoteHeaderFields");
                if (oNode != null) {
                    // Process the Field nodes
                    foreach (XmlNode oChildNode in oNode.ChildNodes) {
                        // add it to the data structure
                        XMLField oData = new XMLField();
                        oData.LoadSerialization(oChildNode);
                        alQuoteHeaderFields.Add(oData);
                    }
                }

                // Process the LineItemMaster Fields
                oNode = oXML.DocumentElement.SelectSingleNode("LineItemMasterFields");
                if (oNode != null) {
                    // Process the Field nodes
                    foreach (XmlNode oChildNode in oNode.ChildNodes) {
                        // add it to the data structure
                        XMLField oData = new XMLField();
                        oData.LoadSerialization(oChildNode);
                        alLineItemMasterFields.Add(oData);
                    }
                }

                // Process the LineItem Fields
                oNode = oXML.DocumentElement.SelectSingleNode("LineItemFields");
                if (oNode != null) {
                    // Process the Field nodes
                    foreach (XmlNode oChildNode in oNode.ChildNodes) {
                        // add it to the data structure
                        XMLField oData = new XMLField();
                        oData.LoadSerialization(oChildNode);
                        alLineItemFields.Add(oData);
                    }
                }
            }
        }
        
        /// <summary>
        /// Reconstitutes this object into XML.
        /// </summary>
        /// <returns></returns>
        public string CreateData() {
            StringBuilder strOutput = new StringBuilder();
			
            // The four section names written here match the ones LoadData reads, so the output can
            // be loaded back.
            XmlWriter oWriter = XmlWriter.Create(strOutput, XmlSettingHelper.GetSettings());

            oWriter.WriteStartElement("QuoteExport");
            oWriter.WriteStartElement("QuoteFields");
            foreach (XMLField field in alQuoteFields) {
                // Each field serializes itself separately and is inserted as raw markup, so it
                // must already be a complete element.
                oWriter.WriteRaw(field.GetSerialization());
            }
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("QuoteHeaderFields");
            foreach (XMLField field in alQuoteHeaderFields) {
                oWriter.WriteRaw(field.GetSerialization());
            }
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("LineItemMasterFields");
            foreach (XMLField field in alLineItemMasterFields) {
                oWriter.WriteRaw(field.GetSerialization());
            }
            oWriter.WriteEndElement();

            oWriter.WriteStartElement("LineItemFields");
            foreach (XMLField field in alLineItemFields) {
                oWriter.WriteRaw(field.GetSerialization());
            }
            oWriter.WriteEndElement();

            oWriter.WriteEndElement();

            // flush the writer
            oWriter.Flush();
            // Close finishes the document, and the builder is only read after that.
            oWriter.Close();
			
            return strOutput.ToString();
        }
    }
}
