using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia {
    /// <summary>
    /// Holds the output to the XML.
    /// </summary>
    public class DealerXMLOutput {
        /// <summary>
        /// QuoteHeaderFields is never filled by the exporter; header values are added to
        /// QuoteFields instead.
        /// </summary>
        private XMLFieldList alQuoteFields;
        private XMLFieldList alQuoteHeaderFields;
        private LineItemMasterDataList oLineItemMasterData;

        // Constructor
        public DealerXMLOutput() {
            //Initialize ArrayLists
            alQuoteFields = new XMLFieldList();
            alQuoteHeaderFields = new XMLFieldList();
            oLineItemMasterData = new LineItemMasterDataList();
        }


        public XMLFieldList QuoteFields {
            get { return alQuoteFields; }
            set { alQuoteFields = value; }
        }

        public XMLFieldList QuoteHeaderFields {
            get { return alQuoteHeaderFields; }
            set { alQuoteHeaderFields = value; }
        }

        public LineItemMasterDataList LineItemMasterData {
            get { return oLineItemMasterData; }
            set { oLineItemMasterData = value; }
        }

        public string GetXML() {
            StringBuilder strOutput = new StringBuilder();

            // The writer settings come from XmlSettingHelper and decide the indentation and XML
            // declaration.
            XmlWriter oWriter = XmlWriter.Create(strOutput, XmlSettingHelper.GetSettings());

            // write the starting elements
            oWriter.WriteStartElement("Quote");

            // write all the quote fields
            foreach (XMLField field in alQuoteFields) {
                // write the field name
                oWriter.WriteStartElement(field.Name);
                
                // write the data, raw or plain depending on the RawOutput flag
                if (field.RawOutput) oWriter.WriteRaw(field.Data);
                else oWriter.WriteString(field.Data);
                
                // end the element
                oWriter.WriteEndElement();
            }

            // write all the quote header fields
            foreach (XMLField field in alQuoteHeaderFields) {
                // write the field name
                oWriter.WriteStartElement(field.Name);

                // write the data, raw or plain depending on the RawOutput flag
                if (field.RawOutput) oWriter.WriteRaw(field.Data);
                else oWriter.WriteString(field.Data);

                // end the element
                oWriter.WriteEndElement();
            }

            // start the line items masters tag
            oWriter.WriteStartElement("LineItemMasters");

            // Masters are written as one flat list in the order they were added, parents before
            // their nested masters.
            foreach (LineItemMasterData oData in oLineItemMasterData) {
                // start the line item master element
                oWriter.WriteStartElement("LineItemMaster");
                
                // Raw fields such as unit configuration and the line item DXF are inserted as they
                // are, so the markup must be well-formed.
                foreach (XMLField field in oData.Fields) {
                    // write the field name
                    oWriter.WriteStartElement(field.Name);

                    // write the data, raw or plain depending on the RawOutput flag
                    if (field.RawOutput) oWriter.WriteRaw(field.Data);
                    else oWriter.WriteString(field.Data);
                    
                    // end the element
                    oWriter.WriteEndElement();
                }
                // start the line items tag
                oWriter.WriteStartElement("LineItems");

                // loop through all the line items
                foreach (XMLFieldList LineItem in oData.LineItems) {
                    // start the line item element
                    oWriter.WriteStartElement("LineItem");

                    // Each list of fields becomes one LineItem element, holding one child element
                    // per field.
                    foreach (XMLField field in LineItem) {
                        // write the field name
                        oWriter.WriteStartElement(field.Name);

                        // write the data, raw or plain depending on the RawOutput flag
                        if (field.RawOutput) oWriter.WriteRaw(field.Data);
                        else oWriter.WriteString(field.Data);

                        // end the element
                        oWriter.WriteEndElement();
                    }
                    // end the line item element
                    oWriter.WriteEndElement();
                }

                // end the line items tag
                oWriter.WriteEndElement();

                // end the line item master element
                oWriter.WriteEndElement();
            }


            // end the line items master tag
            oWriter.WriteEndElement();
            
            
            // write the closing element
            oWriter.WriteEndElement();

            // flush the writer
            oWriter.Flush();
            oWriter.Close();

            // Complete only after Close, which finishes writing the open elements.
            return strOutput.ToString();
        }
    }
}
