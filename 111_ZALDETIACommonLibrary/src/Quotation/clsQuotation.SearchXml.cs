/*
 * Turns one quotation into a flat XML string rooted at a single quote element, built in one pass
 * by GetSearchXML with an XmlWriter over a StringBuilder. Most values become a child element that
 * holds its data in a Value attribute. Some elements are always written, and their attribute is
 * left off when the value is null. Others are left out entirely when the value is empty or is a
 * sentinel such as DateTime.MinValue or Guid.Empty. The data comes from the partial class's own
 * properties, its client, shipping and billing info, its touch-quote data and its line items, plus
 * PIT.gUserID. The vendor section merges vendor quotes that are already saved with per-vendor
 * counts tallied from line items that have no quote id yet.
 */
using ZALDETIA.CommonLibrary.Scheduling;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Schema;
using System.Xml.Serialization;
using System.Xml.XPath;

namespace ZALDETIA.CommonLibrary.Quotation {
    /// <summary>
    /// A client-side place holder object for lot/owner details
    /// </summary>
    public partial class clsQuotation : WELLERIABinarySerialization {

        /// <summary>
        /// Builds the whole document in a fixed order: identity fields, contact, lot/block/model,
        /// addresses, job details, dates, shipping, billing, vendors, then optional nested
        /// sections. A consumer that looks up elements by name is unaffected by this order, but one
        /// that depends on position is not. The flag only changes which name goes into the
        /// contactname element.
        /// </summary>
        public string GetSearchXML(bool useQuoteContactNameForContact)
        {
            // The writer sends its output into this builder, so the method's result is read from
            // it after the writer is flushed and closed at the end.
            StringBuilder result = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(result, XmlSettingHelper.GetSettings());

            // Root element. Every element below is its child until the matching WriteEndElement
            // just before Flush.
            writer.WriteStartElement("quote");

            writer.WriteStartElement("id");
            // The id is written with its default ToString format, with no culture or format
            // argument.
            writer.WriteAttributeString("Value", QuotationID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ponumber");
            writer.WriteAttributeString("Value", PONumber);
            writer.WriteEndElement();

            writer.WriteStartElement("dealerponumber");
            writer.WriteAttributeString("Value", DealerPONumber);
            writer.WriteEndElement();

            writer.WriteStartElement("IntegrationID");
            writer.WriteAttributeString("Value", IntegrationID);
            writer.WriteEndElement();

            writer.WriteStartElement("quotenumber");
            writer.WriteAttributeString("Value", UserQuoteNumber);
            writer.WriteEndElement();

            writer.WriteStartElement("status");
            // Status is written as its numeric value rather than its enum name. For example, a
            // member whose underlying value is 3 produces Value="3", so readers must map numbers
            // back to statuses.
            writer.WriteAttributeString("Value", Convert.ToInt32(status).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("manufacturingstatus");
            writer.WriteAttributeString("Value", Convert.ToInt32(ManufacturingStatus).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("childtype");
            // Same rule as status: the enum is cast to int so the number is written, not the name.
            writer.WriteAttributeString("Value", ((int)ChildType).ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("clientid");
            writer.WriteAttributeString("Value", ClientID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("contactname");

            // When the flag is set, the client's ContactName is used whatever the bill and ship
            // names hold.
            if (useQuoteContactNameForContact)
            {
                writer.WriteAttributeString("Value", clientinfo.ContactName);
            }
            else
            {
                // Without the flag, the first non-empty name wins in the order BillName, ShipName,
                // ContactName. For example, an empty BillName with ShipName set gives the ship
                // name, even if ContactName is also set.
                if (clientinfo.BillName.Length > 0)
                {
                    writer.WriteAttributeString("Value", clientinfo.BillName);
                }
                else if (clientinfo.ShipName.Length > 0)
                {
                    writer.WriteAttributeString("Value", clientinfo.ShipName);
                }
                else
                {
                    writer.WriteAttributeString("Value", clientinfo.ContactName);
                }
            }

            // The contactname element is always written. Only its Value attribute depends on the
            // branch above.
            writer.WriteEndElement();

            // contactid is left out completely when there is no client info, unlike the elements
            // around it, which stay present even when empty.
            if (clientinfo != null)
            {
                writer.WriteStartElement("contactid");
                writer.WriteAttributeString("Value", clientinfo.ClientID.ToString());
                writer.WriteEndElement();
            }

            writer.WriteStartElement("clientintegrationid");
            // The two client integration ids follow the pattern "element always present, attribute
            // only when non-null", so an empty element means the id was null.
            if (m_sClientIntegrationID != null)
            {
                writer.WriteAttributeString("Value", m_sClientIntegrationID);
            }
            writer.WriteEndElement();

            writer.WriteStartElement("clientintegrationid2");
            if (m_sClientIntegrationID2 != null)
            {
                writer.WriteAttributeString("Value", m_sClientIntegrationID2);
            }
            writer.WriteEndElement();

            writer.WriteStartElement("lot");
            // ExtraFields slots 0, 1 and 2 map to lot, block and model in that order. Changing the
            // slot order changes which element each value lands in.
            if (ExtraFields[0] != null)
            {
                writer.WriteAttributeString("Value", ExtraFields[0].ToString());
            }
            writer.WriteEndElement();

            writer.WriteStartElement("block");
            if (ExtraFields[1] != null)
            {
                writer.WriteAttributeString("Value", ExtraFields[1].ToString());
            }
            writer.WriteEndElement();

            writer.WriteStartElement("model");
            if (ExtraFields[2] != null)
            {
                writer.WriteAttributeString("Value", ExtraFields[2].ToString());
            }
            writer.WriteEndElement();

            writer.WriteStartElement("quoteaddress");
            // Both client info and its first ship address line must be non-null before the
            // attribute is written. Otherwise quoteaddress is written as an empty element.
            if(clientinfo != null && clientinfo.ShipAddr1 != null)
            {
                writer.WriteAttributeString("Value", clientinfo.ShipAddr1);
            }
            
            writer.WriteEndElement();

            // salesrepcode is the first element that is left out entirely when empty, rather than
            // written without an attribute.
            if (SalesRepCode.Length > 0)
            {
                writer.WriteStartElement("salesrepcode");
                writer.WriteAttributeString("Value", SalesRepCode);
                writer.WriteEndElement();
            }

            writer.WriteStartElement("quoteaddressname");

            // Writes the ship name into quoteaddressname under the same null checks as
            // quoteaddress.
            if (clientinfo != null && clientinfo.ShipName != null)
            {
                writer.WriteAttributeString("Value", clientinfo.ShipName);
            }

            writer.WriteEndElement();

            writer.WriteStartElement("teammember");
            // teammember is always present, and its attribute is written only when TeamMember is
            // non-null.
            if (TeamMember != null)
            {
                writer.WriteAttributeString("Value", TeamMember);
            }

            writer.WriteEndElement();

            // Writes one wbcproductcategory element per category, so the same element name can
            // repeat. Nothing is written when the list is null or empty.
            if (TouchQuote != null && TouchQuote.ProductCategories != null && TouchQuote.ProductCategories.Count > 0)
            {
                foreach (TouchQuoteProductCategory pcat in TouchQuote.ProductCategories)
                {
                    writer.WriteStartElement("wbcproductcategory");
                    writer.WriteAttributeString("Value", pcat.Category.ToString());
                    writer.WriteEndElement();
                }
            }
            
            // FollowupDate is nullable. Both null and DateTime.MinValue count as "not set", and in
            // either case the element is left out.
            if(TouchQuote.FollowupDate != null && TouchQuote.FollowupDate != DateTime.MinValue)
            {
                writer.WriteStartElement("followupdate");
                // The fixed pattern with the invariant culture makes the text independent of the
                // thread's culture settings, so every machine writes the same 24-hour, year-first
                // form.
                writer.WriteAttributeString("Value", TouchQuote.FollowupDate.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            // Same nullable-and-MinValue test as the follow-up date, applied to YearBuilt. The
            // element name is written exactly as given here.
            if (TouchQuote.YearBuilt != null && TouchQuote.YearBuilt != DateTime.MinValue)
            {
                writer.WriteStartElement("yearbuild");
                writer.WriteAttributeString("Value", TouchQuote.YearBuilt.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            // SiteMeasurementDate is not nullable here, so MinValue alone serves as the "not set"
            // sentinel.
            if (SiteMeasurementDate != DateTime.MinValue)
            {
                writer.WriteStartElement("sitemeasurementdate");
                writer.WriteAttributeString("Value", SiteMeasurementDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(TouchQuote.QuoteType.ToString()))
            {
                writer.WriteStartElement("tabletquotetype");
                // Like the other enums, the quote type is written as its integer value.
                writer.WriteAttributeString("Value", ((int)TouchQuote.QuoteType).ToString());
                writer.WriteEndElement();
            }

            // From here through jobemail, each job field gets its own element only when it is
            // non-null and non-empty. An absent element therefore means null or empty, never a
            // blank value.
            if(!string.IsNullOrEmpty(clientinfo.JobName))
            {
                writer.WriteStartElement("jobname");
                writer.WriteAttributeString("Value", clientinfo.JobName);
                writer.WriteEndElement();
            }

            // The touch-quote notes and special considerations go out under integration-prefixed
            // element names, placed between the job name and the remaining job fields.
            if (!string.IsNullOrEmpty(TouchQuote.Notes))
            {
                writer.WriteStartElement("integrationnotes");
                writer.WriteAttributeString("Value", TouchQuote.Notes);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(TouchQuote.SpecialConsiderations))
            {
                writer.WriteStartElement("integrationspecialconsiderations");
                writer.WriteAttributeString("Value", TouchQuote.SpecialConsiderations);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobName2))
            {
                writer.WriteStartElement("jobname2");
                writer.WriteAttributeString("Value", clientinfo.JobName2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobAddress))
            {
                writer.WriteStartElement("jobaddress");
                writer.WriteAttributeString("Value", clientinfo.JobAddress);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobAddress2))
            {
                writer.WriteStartElement("jobaddress2");
                writer.WriteAttributeString("Value", clientinfo.JobAddress2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobCity))
            {
                writer.WriteStartElement("jobcity");
                writer.WriteAttributeString("Value", clientinfo.JobCity);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobState))
            {
                writer.WriteStartElement("jobstate");
                writer.WriteAttributeString("Value", clientinfo.JobState);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobZip))
            {
                writer.WriteStartElement("jobzip");
                writer.WriteAttributeString("Value", clientinfo.JobZip);
                writer.WriteEndElement();
            }

            // The phone, business phone, mobile and fax fields each come in up to two variants,
            // each mapped one-to-one to its own element.
            if (!string.IsNullOrEmpty(clientinfo.JobPhone))
            {
                writer.WriteStartElement("jobphone");
                writer.WriteAttributeString("Value", clientinfo.JobPhone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobBusinessPhone))
            {
                writer.WriteStartElement("jobbusinessphone");
                writer.WriteAttributeString("Value", clientinfo.JobBusinessPhone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobBusinessPhone2))
            {
                writer.WriteStartElement("jobbusinessphone2");
                writer.WriteAttributeString("Value", clientinfo.JobBusinessPhone2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobMobilePhone))
            {
                writer.WriteStartElement("jobmobilephone");
                writer.WriteAttributeString("Value", clientinfo.JobMobilePhone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobMobilePhone2))
            {
                writer.WriteStartElement("jobmobilephone2");
                writer.WriteAttributeString("Value", clientinfo.JobMobilePhone2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobFax))
            {
                writer.WriteStartElement("jobfax");
                writer.WriteAttributeString("Value", clientinfo.JobFax);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(clientinfo.JobEmail))
            {
                writer.WriteStartElement("jobemail");
                writer.WriteAttributeString("Value", clientinfo.JobEmail);
                writer.WriteEndElement();
            }


            // creationdate is always written with its attribute, even if CreationDate is
            // DateTime.MinValue, unlike the other dates.
            writer.WriteStartElement("creationdate");
            writer.WriteAttributeString("Value", CreationDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            writer.WriteEndElement();


            writer.WriteStartElement("lastupdated");
            // lastupdated is always present as an element. Its Value attribute is left off while
            // LastServerUpdate is still DateTime.MinValue.
            if (LastServerUpdate != DateTime.MinValue)
            {
                writer.WriteAttributeString("Value", LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            }
            writer.WriteEndElement();


            writer.WriteStartElement("projectname");
            // projectname and quotename follow the same pattern: element always present, attribute
            // only when non-null.
            if (ProjectName != null)
            {
                writer.WriteAttributeString("Value", ProjectName);
            }
            writer.WriteEndElement();

            writer.WriteStartElement("userid");
            {
                // The user id comes from PIT.gUserID rather than from the quotation, so the same
                // quote yields a different userid value if that value differs when this runs.
                writer.WriteAttributeString("Value", PIT.gUserID.ToString());
            }
            writer.WriteEndElement();

            writer.WriteStartElement("quotename");
            if (QuotationName != null)
            {
                writer.WriteAttributeString("Value", QuotationName);
            }
            writer.WriteEndElement();

            // Only positive workflow queue statuses are written, formatted with the invariant
            // culture. Zero or negative values leave the element out.
            if (WorkflowQueueQuoteStatus > 0)
            {
                writer.WriteStartElement("workflowqueuestatus");
                writer.WriteAttributeString("Value", WorkflowQueueQuoteStatus.ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            // Shipping fields use the qsa prefix, each written only when non-empty. The first
            // address line is named qsaaddress without a digit, while billing uses qbaaddress1.
            if (!string.IsNullOrEmpty(quoteShippingInfo.Lot))
            {
                writer.WriteStartElement("qsalot");
                writer.WriteAttributeString("Value", quoteShippingInfo.Lot);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Address1))
            {
                writer.WriteStartElement("qsaaddress");
                writer.WriteAttributeString("Value", quoteShippingInfo.Address1);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Name))
            {
                writer.WriteStartElement("qsaname");
                writer.WriteAttributeString("Value", quoteShippingInfo.Name);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Address2))
            {
                writer.WriteStartElement("qsaaddress2");
                writer.WriteAttributeString("Value", quoteShippingInfo.Address2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Address3))
            {
                writer.WriteStartElement("qsaaddress3");
                writer.WriteAttributeString("Value", quoteShippingInfo.Address3);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.City))
            {
                writer.WriteStartElement("qsacity");
                writer.WriteAttributeString("Value", quoteShippingInfo.City);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.County))
            {
                writer.WriteStartElement("qsacounty");
                writer.WriteAttributeString("Value", quoteShippingInfo.County);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.State))
            {
                writer.WriteStartElement("qsastate");
                writer.WriteAttributeString("Value", quoteShippingInfo.State);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.PostalCode))
            {
                writer.WriteStartElement("qsapostalcode");
                writer.WriteAttributeString("Value", quoteShippingInfo.PostalCode);
                writer.WriteEndElement();
            }

            // Country, contact numbers, email and the three custom fields continue the same
            // non-empty rule for the shipping block.
            if (!string.IsNullOrEmpty(quoteShippingInfo.Country))
            {
                writer.WriteStartElement("qsacountry");
                writer.WriteAttributeString("Value", quoteShippingInfo.Country);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Fax))
            {
                writer.WriteStartElement("qsafax");
                writer.WriteAttributeString("Value", quoteShippingInfo.Fax);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Phone))
            {
                writer.WriteStartElement("qsaphone");
                writer.WriteAttributeString("Value", quoteShippingInfo.Phone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.MobilePhone))
            {
                writer.WriteStartElement("qsamobilephone");
                writer.WriteAttributeString("Value", quoteShippingInfo.MobilePhone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.Email))
            {
                writer.WriteStartElement("qsaemail");
                writer.WriteAttributeString("Value", quoteShippingInfo.Email);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.CustomField1))
            {
                writer.WriteStartElement("qsacustomfield1");
                writer.WriteAttributeString("Value", quoteShippingInfo.CustomField1);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.CustomField2))
            {
                writer.WriteStartElement("qsacustomfield2");
                writer.WriteAttributeString("Value", quoteShippingInfo.CustomField2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(quoteShippingInfo.CustomField3))
            {
                writer.WriteStartElement("qsacustomfield3");
                writer.WriteAttributeString("Value", quoteShippingInfo.CustomField3);
                writer.WriteEndElement();
            }

            // Billing fields mirror shipping with the qba prefix, again written one element per
            // non-empty value.
            if (!string.IsNullOrEmpty(QuoteBillingInfo.Name))
            {
                writer.WriteStartElement("qbaname");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Name);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Address1))
            {
                writer.WriteStartElement("qbaaddress1");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Address1);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Address2))
            {
                writer.WriteStartElement("qbaaddress2");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Address2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Address3))
            {
                writer.WriteStartElement("qbaaddress3");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Address3);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.City))
            {
                writer.WriteStartElement("qbacity");
                writer.WriteAttributeString("Value", QuoteBillingInfo.City);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.County))
            {
                writer.WriteStartElement("qbacounty");
                writer.WriteAttributeString("Value", QuoteBillingInfo.County);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.State))
            {
                writer.WriteStartElement("qbastate");
                writer.WriteAttributeString("Value", QuoteBillingInfo.State);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.PostalCode))
            {
                writer.WriteStartElement("qbapostalcode");
                writer.WriteAttributeString("Value", QuoteBillingInfo.PostalCode);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Country))
            {
                writer.WriteStartElement("qbacountry");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Country);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Fax))
            {
                writer.WriteStartElement("qbafax");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Fax);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Phone))
            {
                writer.WriteStartElement("qbaphone");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Phone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.MobilePhone))
            {
                writer.WriteStartElement("qbamobilephone");
                writer.WriteAttributeString("Value", QuoteBillingInfo.MobilePhone);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.Email))
            {
                writer.WriteStartElement("qbaemail");
                writer.WriteAttributeString("Value", QuoteBillingInfo.Email);
                writer.WriteEndElement();
            }

            // The three billing custom fields close the billing block, under the same rule as
            // their shipping counterparts.
            if (!string.IsNullOrEmpty(QuoteBillingInfo.CustomField1))
            {
                writer.WriteStartElement("qbacustomfield1");
                writer.WriteAttributeString("Value", QuoteBillingInfo.CustomField1);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.CustomField2))
            {
                writer.WriteStartElement("qbacustomfield2");
                writer.WriteAttributeString("Value", QuoteBillingInfo.CustomField2);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(QuoteBillingInfo.CustomField3))
            {
                writer.WriteStartElement("qbacustomfield3");
                writer.WriteAttributeString("Value", QuoteBillingInfo.CustomField3);
                writer.WriteEndElement();
            }

            // Dealer Vendors
            foreach (DealerVendorQuote dealerVendor in DealerVendors)
            {
                // Vendor quotes already in DealerVendors carry their data in four attributes on
                // one vendorquote element, rather than the usual single Value attribute.
                writer.WriteStartElement("vendorquote");
                writer.WriteAttributeString("vendorid", dealerVendor.VendorID.ToString());
                writer.WriteAttributeString("quoteid", dealerVendor.QuoteID.ToString());
                writer.WriteAttributeString("quotenumber", dealerVendor.QuoteNumber);
                writer.WriteAttributeString("lineitemcount", dealerVendor.LineItemCount.ToString());
                writer.WriteEndElement();
            }

            // Maps vendor id to the number of line items whose dealer vendor has no quote id yet.
            // It is used to report vendors that have line items but no saved vendor quote.
            Dictionary<int, int> unsavedDealerVendors = new Dictionary<int, int>();
            foreach (clsLineItemMaster lineItemMaster in LineItemMasters)
            {
                DealerVendorBase dealerVendor = lineItemMaster.DealerVendor;
                // Only line items with a dealer vendor whose QuoteID is still Guid.Empty are
                // counted. Vendors with a quote id are assumed to be covered by DealerVendors
                // above.
                if (dealerVendor != null && dealerVendor.QuoteID == Guid.Empty)
                {
                    int lineItemCount = 0;
                    // Dictionary.Add throws on a key that is already present, so an existing count
                    // is removed, incremented and added back. For example, line items for vendors
                    // 7, 7 and 12 give counts 7→2 and 12→1.
                    if (unsavedDealerVendors.TryGetValue(dealerVendor.VendorID, out lineItemCount))
                    {
                        unsavedDealerVendors.Remove(dealerVendor.VendorID);
                        lineItemCount++;
                    }
                    else
                    {
                        lineItemCount = 1;
                    }
                    unsavedDealerVendors.Add(dealerVendor.VendorID, lineItemCount);
                }
            }

            // Writes one vendorquote per tallied vendor, in the dictionary's enumeration order,
            // which the Dictionary type does not specify.
            foreach (KeyValuePair<int, int> keyValue in unsavedDealerVendors)
            {
                writer.WriteStartElement("vendorquote");
                writer.WriteAttributeString("vendorid", keyValue.Key.ToString());
                // These entries are told apart from saved vendor quotes by an empty-Guid quoteid
                // and a quotenumber of "-1". Readers that merge both kinds must check for these
                // markers.
                writer.WriteAttributeString("quoteid", Guid.Empty.ToString());
                writer.WriteAttributeString("quotenumber", "-1");
                writer.WriteAttributeString("lineitemcount", keyValue.Value.ToString());
                writer.WriteEndElement();
            }

            if (TwoStepCompanyID != Guid.Empty)
            {
                // Unlike the other fields, the company id is written as element text through
                // WriteElementString, not as a Value attribute. It is left out when the id is
                // Guid.Empty.
                writer.WriteElementString("twostepcompanyid", TwoStepCompanyID.ToString());
            }

            if (OrderVerificationFields != null)
            {
                // Nests incidentnumber inside customorderverificationfields. The two
                // WriteEndElement calls close the inner element first and then the outer one.
                writer.WriteStartElement("customorderverificationfields");
                writer.WriteStartElement("incidentnumber");
                writer.WriteAttributeString("Value", OrderVerificationFields.IncidentNumber);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            // The opportunity section is skipped when the ID is null or the "-1" marker. Otherwise
            // its id is nested one level down, like the incident number above.
            if (Opportunity != null && Opportunity.ID != null && Opportunity.ID != "-1")
            {
                writer.WriteStartElement("opportunity");
                writer.WriteStartElement("id");
                writer.WriteAttributeString("Value", Opportunity.ID);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            // Closes the root quote element opened at the start, so the document is well formed
            // before flushing.
            writer.WriteEndElement();

            // The writer may hold output in a buffer. Flushing and closing it before reading the
            // builder makes sure the closing tags are included in the returned string.
            writer.Flush();
            writer.Close();
            return result.ToString();
        }
    }
}
