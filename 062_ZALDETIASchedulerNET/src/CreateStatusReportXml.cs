/*
 * Builds a status report as XML from the first table of a DataSet of work-order rows and a list of
 * client addresses, and can save it to a file. PackageQuote calls GetXML and writes the returned
 * text, replacing any existing file at the path. GetXML writes the four date-range bounds, then
 * one WorkOrder element per row, holding customer details from the matching ClientAddress and
 * values read from the row's columns. Null columns become empty text, or 0 and Unknown for
 * quantities and status, so every WorkOrder carries the same set of elements.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;
using System.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1053:StaticHolderTypesShouldNotHaveDefaultConstructors")]
    public class CreateStatusReportXML
    {
        public CreateStatusReportXML()
        {

        }

        /// <summary>
        /// FileMode.Create makes a new file or truncates an existing one, and StreamWriter writes
        /// the text with its default UTF-8 encoding. Flushing the writer before closing both
        /// streams ensures all buffered text reaches the file.
        /// </summary>
        public void PackageQuote(String Path, DataSet results, DateTime OrderStart, DateTime OrderEnd, DateTime CreateStart, DateTime CreateEnd, List<ClientAddress> oClients)
        {
            StringBuilder buf = this.GetXML(results, OrderStart, OrderEnd, CreateStart, CreateEnd, oClients);

            FileInfo fi = new FileInfo(Path);

            Stream sm = fi.Open(FileMode.Create, FileAccess.Write);

            StreamWriter sw = new StreamWriter(sm);
            sw.Write(buf.ToString());
            sw.Flush();
            sw.Close();
            sm.Close();
        }

        /// <summary>
        /// Returns the builder rather than a string, so callers call ToString themselves. results
        /// must contain at least one table. Each row must have every column read below; ShipDate,
        /// Orderdate and CreationDate are the only ones checked for existence first.
        /// </summary>
        public StringBuilder GetXML(DataSet results, DateTime OrderStart, DateTime OrderEnd, DateTime CreateStart, DateTime CreateEnd, List<ClientAddress> oClients)
        {
            StringBuilder buf = new StringBuilder();

            using (XmlWriter xml = XmlWriter.Create(buf, XmlSettingHelper.GetSettings()))
            {
                String cStringValue;
                // ca holds the client of the previous row and is reused while consecutive rows
                // share a ClientID, so rows sorted by client need only one search of oClients per
                // client.
                ClientAddress ca = new ClientAddress();

                xml.WriteStartDocument();
                xml.WriteStartElement("StatusReport");

                // A failure to write the culture attribute is ignored so the report is still
                // produced. The attribute records which culture formatted the short dates below.
                try
                {
                    xml.WriteAttributeString("CultureInfo", System.Globalization.CultureInfo.CurrentCulture.Name);
                }
                catch
                {
                }

                // DateTime.MinValue means no bound was given and becomes an empty element. Other
                // values are written as short dates in the current culture, without the time.
                if (OrderStart != DateTime.MinValue)
                    cStringValue = OrderStart.ToShortDateString();
                else
                    cStringValue = String.Empty;

                xml.WriteStartElement("OrderDateStart");
                xml.WriteString(cStringValue);
                xml.WriteEndElement();

                if (OrderEnd != DateTime.MinValue)
                    cStringValue = OrderEnd.ToShortDateString();
                else
                    cStringValue = String.Empty;

                xml.WriteStartElement("OrderDateEnd");
                xml.WriteString(cStringValue);
                xml.WriteEndElement();

                if (CreateStart != DateTime.MinValue)
                    cStringValue = CreateStart.ToShortDateString();
                else
                    cStringValue = String.Empty;

                xml.WriteStartElement("CreateDateStart");
                xml.WriteString(cStringValue);
                xml.WriteEndElement();

                if (CreateEnd != DateTime.MinValue)
                    cStringValue = CreateEnd.ToShortDateString();
                else
                    cStringValue = String.Empty;

                xml.WriteStartElement("CreateDateEnd");
                xml.WriteString(cStringValue);
                xml.WriteEndElement();

                xml.WriteStartElement("WorkOrders");

                // Only the first table is read, giving one WorkOrder per row in the table's order.
                foreach (DataRow rsResults in results.Tables[0].Rows)
                {
                    xml.WriteStartElement("WorkOrder");

                    // ClientID is unboxed directly to Guid, so a null or non-Guid value throws.
                    Guid gClientID = (Guid)rsResults["ClientID"];

                    // The search runs only when the client changes. If no entry in oClients
                    // matches, ca stays the fresh ClientAddress created here and the customer
                    // elements are written from it.
                    if (ca.ClientID != gClientID)
                    {
                        ca = new ClientAddress();

                        for (Int32 i = 0; i < oClients.Count; i++)
                        {
                            ClientAddress found = (ClientAddress)oClients[i];

                            if(found.ClientID == gClientID)
                            {
                                ca = found;
                                break;
                            }
                        }
                    }

                    // Customer fields are written straight from ca; a null field gives an empty
                    // element.
                    xml.WriteStartElement("CustomerNumber");
                    xml.WriteString(ca.IntegrationID);
                    xml.WriteEndElement();

                    xml.WriteStartElement("CustomerName");
                    xml.WriteString(ca.ClientName);
                    xml.WriteEndElement();

                    xml.WriteStartElement("Address1");
                    xml.WriteString(ca.Address1);
                    xml.WriteEndElement();

                    xml.WriteStartElement("Address2");
                    xml.WriteString(ca.Address2);
                    xml.WriteEndElement();

                    xml.WriteStartElement("Address3");
                    xml.WriteString(ca.Address3);
                    xml.WriteEndElement();

                    xml.WriteStartElement("City");
                    xml.WriteString(ca.City);
                    xml.WriteEndElement();

                    xml.WriteStartElement("State");
                    xml.WriteString(ca.State);
                    xml.WriteEndElement();

                    xml.WriteStartElement("Zip");
                    xml.WriteString(ca.Zip);
                    xml.WriteEndElement();

                    xml.WriteStartElement("CustomerPhone");
                    xml.WriteString(ca.Phone);
                    xml.WriteEndElement();

                    xml.WriteStartElement("CustomerFax");
                    xml.WriteString(ca.Fax);
                    xml.WriteEndElement();

                    // Each nullable column follows one pattern: DBNull gives an empty string, and
                    // anything else is converted with Convert.ToString.
                    if (rsResults["workorder"] != DBNull.Value)
                        cStringValue = Convert.ToString(rsResults["workorder"]);
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("WorkOrderNumber");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    if (rsResults["QuoteNumber"] != DBNull.Value)
                        cStringValue = Convert.ToString(rsResults["QuoteNumber"]);
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("QuoteNumber");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // Both numbers are needed: MasterNumber 12 and Linenumber 3 give the text 12 -
                    // 3, while a null in either gives an empty element. Both columns are unboxed
                    // as Int32, so they must hold exactly that type.
                    if (rsResults["MasterNumber"] != DBNull.Value && rsResults["Linenumber"] != DBNull.Value)
                    {
                        cStringValue = (Int32)rsResults["MasterNumber"] + " - " + (Int32)rsResults["Linenumber"];
                    }
                    else
                        cStringValue = String.Empty;


                    xml.WriteStartElement("Linenumber");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // This column is checked for existence as well as for null, so a result set
                    // without it still yields an empty ShipDate element.
                    if (rsResults.Table.Columns.Contains("ShipDate") && rsResults["ShipDate"] != DBNull.Value)
                    {
                        DateTime tShipDate = (DateTime)rsResults["ShipDate"];

                        cStringValue = tShipDate.ToShortDateString();
                    }
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("ShipDate");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    if (rsResults.Table.Columns.Contains("Orderdate") && rsResults["Orderdate"] != DBNull.Value)
                    {
                        DateTime OrderDate = (DateTime)rsResults["Orderdate"];
                        cStringValue = OrderDate.ToShortDateString();
                    }
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("Orderdate");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    if (rsResults.Table.Columns.Contains("CreationDate") && rsResults["CreationDate"] != DBNull.Value)
                        cStringValue = ((DateTime)rsResults["CreationDate"]).ToShortDateString();
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("CreationDate");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    if (rsResults["ProjectName"] != DBNull.Value)
                        cStringValue = Convert.ToString(rsResults["ProjectName"]);
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("ProjectName");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    if (rsResults["QuoteName"] != DBNull.Value)
                        cStringValue = Convert.ToString(rsResults["QuoteName"]);
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("QuoteName");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // Quantity is converted to double and formatted in the current culture, so 5
                    // gives 5, and 2.5 gives 2.5 or 2,5 depending on the culture. A null is
                    // reported as 0 rather than left empty.
                    if (rsResults["Quantity"] != DBNull.Value)
                    {
                        double dQuantity = Convert.ToDouble(rsResults["Quantity"]);
                        cStringValue = dQuantity.ToString();
                    }
                    else
                        cStringValue = "0";

                    xml.WriteStartElement("Quantity");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // QTYShipped follows the same rule as Quantity, with 0 for null.
                    if (rsResults["QTYShipped"] != DBNull.Value)
                        cStringValue = Convert.ToDouble(rsResults["QTYShipped"]).ToString();
                    else
                        cStringValue = "0";

                    xml.WriteStartElement("QTYShipped");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // The column holds bytes that Zip.UnZipData turns into the text written as
                    // Description; a null gives an empty description.
                    if (rsResults["DescriptionComp"] != DBNull.Value)
                        cStringValue = Zip.UnZipData((Byte[])rsResults["DescriptionComp"]);
                    else
                        cStringValue = "";

                    xml.WriteStartElement("Description");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // The stored integer is cast to QuoteStatus and written by name. A number with
                    // no matching member is written as its digits, and a null becomes Unknown.
                    if (rsResults["Status"] != DBNull.Value)
                        cStringValue = ((QuoteStatus)(Int32)rsResults["Status"]).ToString();
                    else
                        cStringValue = "Unknown";

                    xml.WriteStartElement("Status");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    if (rsResults["PONumber"] != DBNull.Value)
                        cStringValue = Convert.ToString(rsResults["PONumber"]);
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("PONumber");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // ManufacturingStatus is read with Convert.ToInt32, so any numeric column type
                    // works. It is then written by its ScheduledStatus name under WorkOrderStatus.
                    if (rsResults["ManufacturingStatus"] != DBNull.Value)
                        cStringValue = ((ScheduledStatus)Convert.ToInt32(rsResults["ManufacturingStatus"])).ToString();
                    else
                        cStringValue = String.Empty;

                    xml.WriteStartElement("WorkOrderStatus");
                    xml.WriteString(cStringValue);
                    xml.WriteEndElement();

                    // Closes this row's WorkOrder element.
                    xml.WriteEndElement();
                }

                // Closes WorkOrders; the next call closes StatusReport.
                xml.WriteEndElement();

                xml.WriteEndElement();
                xml.Flush();
                xml.Close();
            }

            return buf;
        }
    }
}
