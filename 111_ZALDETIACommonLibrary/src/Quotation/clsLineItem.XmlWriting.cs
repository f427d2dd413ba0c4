/*
 * Writes one line item as a `lineitem` XML element through a writer the caller supplies, and can
 * recurse into its child line items. Most fields are written only when they differ from a
 * comparison line item, so the normal output is a delta against that baseline.
 * SerializeEmptyFields turns this off and writes every field. ForExport blanks or zeroes cost and
 * two-step figures and writes text forms in place of binary blobs. IncludeCustomerPricing decides
 * whether markups and customer prices carry real values, and forHashing drops identifiers and
 * volatile dates and adds ship dates of managed-accessory descendants. Numbers and dates pass
 * through the invariant culture and fixed formats, so the text does not depend on the machine's
 * regional settings.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Schema;
using System.Xml.Xsl;
using System.IO;
using ZALDETIA.CommonLibrary;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.Serialization.Formatters.Binary;
using System.Data.SQLite;
using ZALDETIA.CommonLibrary.NameValue;
using System.Globalization;
using System.Linq;
using System.Runtime.Caching;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using System.Collections.Concurrent;
using System.Data.Common;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {
        #region Serialization Functions
        
        /// <summary>
        /// Opens and closes the `lineitem` element itself and closes every nested element before
        /// returning, so the writer must be at a point where an element may start, and it is left
        /// balanced. ExcludedFields is matched with List.Contains, which is exact and
        /// case-sensitive, so the names must be spelled exactly as checked below:
        /// "OriginalLineItemID", "CustomerListPriceService", "lastmodified", "orderdate" and
        /// "serializeddrawingprimes". For example, passing "LastModified" excludes nothing. LIUDC
        /// is read only for drawing bytes and is otherwise passed on, and IncludeHistoryEntry is
        /// only forwarded to the child lines.
        /// </summary>
        private void GetSerial(bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, List<String> ExcludedFields, bool IncludeDrawings, LineItemUnitDrawingComparison LIUDC, bool IncludeLines, bool IncludeHistoryEntry, XmlWriter myXmlTextWriter, clsLineItem oCompareLineItem)
        {
                // Hashing forces every conditional field out whatever the baseline holds. Without
                // this, hashing the same item against two different comparison items would produce
                // two different texts and so two different hashes.
                if (forHashing)
		            SerializeEmptyFields = true;
                // A null exclusion list becomes an empty one, so the many Contains checks below
                // need no null guard and exclude nothing.
                if (ExcludedFields == null)
			        ExcludedFields = new List<String>(0);
                // With no baseline, a freshly constructed line item serves as one. A field that
                // still holds the value a new item starts with is then left out, and only changed
                // fields reach the XML.
                if (oCompareLineItem == null)
			        oCompareLineItem = new clsLineItem();

                                    // The root element for this line, closed by the final
                                    // WriteEndElement at the bottom of the method; every child
                                    // element, child line and raw fragment below lands inside it.
                                    myXmlTextWriter.WriteStartElement("lineitem");
                                    // bool.ToString gives "True", so the attribute reads
                                    // NewDateFormat="True" and marks the element as written with
                                    // the invariant date formats used throughout the method.
                                    myXmlTextWriter.WriteAttributeString("NewDateFormat", true.ToString());

                                    // Despite its name, this invariant culture also formats every
                                    // float and double below, so 1234.5 is always written
                                    // "1234.5", never "1234,5", and with no grouping separators.
                                    IFormatProvider czDateCulture = CultureInfo.InvariantCulture;

                                    // The database identifier is left out of hashed text, so two
                                    // lines with equal content but different IDs produce the same
                                    // hashed output.
                                    if (!forHashing)
                                    {
                                        myXmlTextWriter.WriteStartElement("id");
                                        myXmlTextWriter.WriteAttributeString("Value", this.LineItemID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // WriteRaw copies the stored bill-of-materials string
                                    // unescaped, so it must already be well-formed XML content or
                                    // the whole document becomes malformed; a null or empty string
                                    // writes no element at all.
                                    if (!forHashing && m_sBOMXML != null && m_sBOMXML.Length > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("BOMXML");
                                        myXmlTextWriter.WriteRaw(m_sBOMXML);
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // The stored hash is skipped when hashing, which keeps an
                                    // earlier hash from feeding into the text of its own
                                    // recomputation.
                                    if (m_oLineItemHashCode.HasData && !forHashing)
                                    {
                                        myXmlTextWriter.WriteStartElement("LineItemHashCode");
                                        myXmlTextWriter.WriteString(m_oLineItemHashCode.GetSerialization());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Left out both when hashing and when the caller excludes it
                                    // by its exact name.
                                    if (!forHashing && !ExcludedFields.Contains("OriginalLineItemID"))
                                    {
                                        myXmlTextWriter.WriteStartElement("OriginalLineItemID");
                                        myXmlTextWriter.WriteAttributeString("Value", OriginalLineItemID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Line number, comment, PO number and project name are written
                                    // in every mode, including hashing, without any baseline
                                    // comparison.
                                    myXmlTextWriter.WriteStartElement("linenumber");
                                    myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Number));
                                    myXmlTextWriter.WriteEndElement();

                                    // WriteString escapes markup characters, so a comment "A&B" is
                                    // stored as "A&amp;B", and a null comment yields an empty
                                    // element.
                                    myXmlTextWriter.WriteStartElement("Comment");
                                    myXmlTextWriter.WriteString(Comment);
                                    myXmlTextWriter.WriteEndElement();

                                    myXmlTextWriter.WriteStartElement("ponumber");
                                    myXmlTextWriter.WriteString(PONumber);
                                    myXmlTextWriter.WriteEndElement();

                                    // This is the pattern used by most of the fields that follow.
                                    // C# string inequality is an ordinal value comparison, so
                                    // "abc" against a baseline "ABC" counts as a change and is
                                    // written.
                                    if (SerializeEmptyFields || oCompareLineItem.CPRNumber != CPRNumber)
                                    {
                                        myXmlTextWriter.WriteStartElement("cprnumber");
                                        myXmlTextWriter.WriteString(CPRNumber);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The comparison uses the full DateTime, but only the date
                                    // part is written as four-digit year, month and day joined by
                                    // hyphens. Two values that differ only by time of day still
                                    // produce an element, and its text matches the baseline's
                                    // date.
                                    if (SerializeEmptyFields || oCompareLineItem.CustomerDeliveryDate != CustomerDeliveryDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("CustomerDeliveryDate");
                                        myXmlTextWriter.WriteString(CustomerDeliveryDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    myXmlTextWriter.WriteStartElement("projectname");
                                    myXmlTextWriter.WriteString(ProjectName);
                                    myXmlTextWriter.WriteEndElement();

                                    // The original number is skipped in hashed text, like the id
                                    // above.
                                    if (!forHashing)
                                    {
                                        myXmlTextWriter.WriteStartElement("orignumber");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(OrigNumber));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // Both client SKU fields are written by the shared
                                    // XmlUtilities helper instead of inline calls; the final false
                                    // argument is passed through unchanged.
                                    if (SerializeEmptyFields || oCompareLineItem.ClientSKUID != ClientSKUID)
                                    {
                                        XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "ClientSKUID", this.ClientSKUID, false);
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.ClientSKUVersion != ClientSKUVersion)
                                    {
                                        XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "ClientSKUVersion", this.ClientSKUVersion, false);
                                    }
                                    // The nested client SKU object is written only for internal,
                                    // unhashed output and only when one is attached; export and
                                    // hash text never contain it.
                                    if (!ForExport && !forHashing && ClientSKU != null)
                                    {
                                        ClientSKU.WriteSerialization("ClientSKU", myXmlTextWriter);
                                    }

                                    // The name goes into a Value attribute, so quotes and angle
                                    // brackets in it are escaped by the writer.
                                    if (SerializeEmptyFields || oCompareLineItem.LineItemName != this.LineItemName)
                                    {
                                        myXmlTextWriter.WriteStartElement("lineitemname");
                                        myXmlTextWriter.WriteAttributeString("Value", this.LineItemName);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Written from the backing field as "True" or "False", with no
                                    // baseline check.
                                    myXmlTextWriter.WriteStartElement("ShowInPOView");
                                    myXmlTextWriter.WriteString(m_bShowInPOView.ToString());
                                    myXmlTextWriter.WriteEndElement();

                                    // The drawing hash code and its check digit are always
                                    // written, hashing included. The drawing-bytes block further
                                    // down relies on them when it omits the bytes themselves.
                                    myXmlTextWriter.WriteStartElement("UnitDrawingHashCode");
                                    myXmlTextWriter.WriteString(m_sUnitDrawingHashCode);
                                    myXmlTextWriter.WriteEndElement();

                                    myXmlTextWriter.WriteStartElement("UnitDrawingHashCheckDigit");
                                    myXmlTextWriter.WriteString(m_iUnitDrawingHashCheckDigit.ToString());
                                    myXmlTextWriter.WriteEndElement();

                                    // Convert.ToInt32 writes the enum's numeric value, so a member
                                    // with underlying value 2 is stored as "2". Renaming enum
                                    // members leaves the output unchanged, but renumbering them
                                    // changes what stored values mean.
                                    if (SerializeEmptyFields || oCompareLineItem.StopType != StopType)
                                    {
                                        myXmlTextWriter.WriteStartElement("stoptype");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.StopType).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Stored as the numeric value of the enum, like stoptype
                                    // above.
                                    if (SerializeEmptyFields || oCompareLineItem.ConfigurationStatus != this.ConfigurationStatus)
                                    {
                                        myXmlTextWriter.WriteStartElement("configurationstatus");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.ConfigurationStatus).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The check goes through the Warehouse property, but the text
                                    // comes from the sWarehouse field.
                                    if (SerializeEmptyFields || oCompareLineItem.Warehouse != this.Warehouse)
                                    {
                                        myXmlTextWriter.WriteStartElement("warehouse");
                                        myXmlTextWriter.WriteAttributeString("Value", this.sWarehouse);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Written on every call, with no baseline check.
                                    myXmlTextWriter.WriteStartElement("marginpreferencesset");
                                    myXmlTextWriter.WriteAttributeString("Value", this.MarginPreferencesSet.ToString());
                                    myXmlTextWriter.WriteEndElement();

                                    // Unlike the float fields further down, Convert.ToString here
                                    // is given no culture, so the current culture formats the
                                    // value.
                                    if (SerializeEmptyFields || oCompareLineItem.LeadTime != this.LeadTime)
                                    {
                                        myXmlTextWriter.WriteStartElement("leadtime");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(this.LeadTime));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PurchasingLeadTime != this.PurchasingLeadTime)
                                    {
                                        myXmlTextWriter.WriteStartElement("purchasingleadtime");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(this.PurchasingLeadTime));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Same shape as the lead times: baseline check, then
                                    // Convert.ToString with no culture argument.
                                    if (SerializeEmptyFields || oCompareLineItem.PurchasingStatus != this.PurchasingStatus)
                                    {
                                        myXmlTextWriter.WriteStartElement("purchasingstatus");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(PurchasingStatus));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Convert.ToInt32 on a bool gives 1 or 0, so a cancelled line
                                    // writes Value="1". The lock flags below use "True"/"False"
                                    // instead, so each element keeps its own boolean spelling.
                                    if (SerializeEmptyFields || oCompareLineItem.canceled != this.canceled)
                                    {
                                        myXmlTextWriter.WriteStartElement("canceled");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.canceled).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Encoded as 1 or 0, like canceled.
                                    if (SerializeEmptyFields || oCompareLineItem.VendorIndependentCanceled != this.VendorIndependentCanceled)
                                    {
                                        myXmlTextWriter.WriteStartElement("VendorIndependentCanceled");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.VendorIndependentCanceled).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // float.Epsilon is about 1.4e-45, so any real difference
                                    // counts. A baseline of 0 against a volume of 0.25 gives 0.25
                                    // and the element is written as "0.25". If either side is NaN
                                    // the difference is NaN, the comparison is false, and the
                                    // field is left out unless empty fields are forced.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ShippingVolume - this.ShippingVolume) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("shippingvolume");
                                        myXmlTextWriter.WriteAttributeString("Value", ShippingVolume.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Dealer Quote Price
                                    if (SerializeEmptyFields || (Math.Abs(oCompareLineItem.DealerQuotePrice - this.DealerQuotePrice) >= float.Epsilon))
                                    {
                                        // Rounding happens only on output: 12.345678 is written
                                        // "12.3457". The check above uses the unrounded values, so
                                        // a change in the fifth decimal still writes an element
                                        // whose text may equal the baseline's rounded value.
                                        myXmlTextWriter.WriteStartElement("DealerQuotePrice");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(DealerQuotePrice, 4), czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Customer List Price
                                    if (SerializeEmptyFields || (Math.Abs(oCompareLineItem.CustomerListPriceService - this.CustomerListPriceService) >= float.Epsilon))
                                    {
                                        // The exclusion is checked only after the change test, so
                                        // an excluded price is dropped even when it differs from
                                        // the baseline.
                                        if (!ExcludedFields.Contains("CustomerListPriceService"))
                                        {
                                            myXmlTextWriter.WriteStartElement("CustomerListPriceService");
                                            myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(CustomerListPriceService, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }
                                    // Dealer Quote Price Locked

                                    if (SerializeEmptyFields || oCompareLineItem.DealerQuotePriceLocked != this.DealerQuotePriceLocked)
                                    {
                                        // bool.ToString writes "True" or "False" here, unlike the
                                        // 1/0 encoding used for canceled.
                                        myXmlTextWriter.WriteStartElement("DealerQuotePriceLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", this.DealerQuotePriceLocked.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Customer List Price Locked

                                    if (SerializeEmptyFields || oCompareLineItem.CustomerListPriceLocked != this.CustomerListPriceLocked)
                                    {
                                        // Same True/False encoding as the dealer quote lock above.
                                        myXmlTextWriter.WriteStartElement("CustomerListPriceLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", this.CustomerListPriceLocked.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Dealer Price Locked

                                    if (SerializeEmptyFields || oCompareLineItem.DealerPriceLocked != this.DealerPriceLocked)
                                    {
                                        // Same True/False encoding as the other lock flags.
                                        myXmlTextWriter.WriteStartElement("DealerPriceLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", this.DealerPriceLocked.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Customer Price Locked

                                    if (SerializeEmptyFields || oCompareLineItem.CustomerPriceLocked != this.CustomerPriceLocked)
                                    {
                                        // Same True/False encoding as the other lock flags.
                                        myXmlTextWriter.WriteStartElement("CustomerPriceLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", this.CustomerPriceLocked.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Manufacturer's Cost Locked

                                    if (SerializeEmptyFields || oCompareLineItem.ManufacturerPricingLocked != this.ManufacturerPricingLocked)
                                    {
                                        // Same True/False encoding as the other lock flags.
                                        myXmlTextWriter.WriteStartElement("ManufacturerPricingLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ManufacturerPricingLocked.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ManufacturingStatus != this.ManufacturingStatus)
                                    {
                                        // Convert.ToString with no culture, as for the other
                                        // status values.
                                        myXmlTextWriter.WriteStartElement("manufacturingstatus");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(ManufacturingStatus));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.IsRemake != this.IsRemake)
                                    {
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("IsRemake");
                                        myXmlTextWriter.WriteAttributeString("Value", this.IsRemake.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.OriginalOrderNumber != this.OriginalOrderNumber)
                                    {
                                        // A string compared ordinally and written as an attribute,
                                        // so the writer escapes special characters.
                                        myXmlTextWriter.WriteStartElement("OriginalOrderNumber");
                                        myXmlTextWriter.WriteAttributeString("Value", this.OriginalOrderNumber);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ExpectedReleaseToManufacturingDate != this.ExpectedReleaseToManufacturingDate)
                                    {
                                        // Written as four-digit year, month and day only; any time
                                        // of day stored in the value is dropped from the text.
                                        myXmlTextWriter.WriteStartElement("expectedreleasetomanufacturingdate");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ExpectedReleaseToManufacturingDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }



                                    if (SerializeEmptyFields || oCompareLineItem.ReleasedToManufacturingDate != this.ReleasedToManufacturingDate)
                                    {
                                        // Same date-only format as the expected release date
                                        // above.
                                        myXmlTextWriter.WriteStartElement("releasedtomanufacturingdate");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ReleasedToManufacturingDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ShippingMethodID != this.ShippingMethodID)
                                    {
                                        // The check uses the ShippingMethodID property, while the
                                        // text comes from the gShippingMethodID field through its
                                        // own ToString.
                                        myXmlTextWriter.WriteStartElement("shippingmethodid");
                                        myXmlTextWriter.WriteAttributeString("Value", gShippingMethodID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ShippingZoneID != this.ShippingZoneID)
                                    {
                                        // Compared through the property and written from the
                                        // gShippingZoneID field, like the shipping method.
                                        myXmlTextWriter.WriteStartElement("shippingzoneid");
                                        myXmlTextWriter.WriteAttributeString("Value", gShippingZoneID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.RushOrder != this.RushOrder)
                                    {
                                        // Compared through RushOrder and written from the
                                        // bRushOrder field as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("rushorder");
                                        myXmlTextWriter.WriteAttributeString("Value", bRushOrder.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.StartByDate != StartByDate)
                                    {
                                        // Start-by, expected purchase, purchase and ship dates all
                                        // use the date-only format and each has its own baseline
                                        // check.
                                        myXmlTextWriter.WriteStartElement("startbydate");
                                        myXmlTextWriter.WriteAttributeString("Value", StartByDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.ExpectedPurchaseDate != ExpectedPurchaseDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("expectedpurchasedate");
                                        myXmlTextWriter.WriteAttributeString("Value", ExpectedPurchaseDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.PurchaseDate != PurchaseDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("purchasedate");
                                        myXmlTextWriter.WriteAttributeString("Value", PurchaseDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.ShipDate != ShipDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("shipdate");
                                        myXmlTextWriter.WriteAttributeString("Value", ShipDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // Don't serialize the invoiced date when hashing.
                                    if (!forHashing)
                                    {

                                        // Unlike the date-only fields above, this keeps the time
                                        // to the second on a 24-hour clock, so three in the
                                        // afternoon appears as hour 15.
                                        if (SerializeEmptyFields || oCompareLineItem.DateInvoiced != DateInvoiced)
                                        {
                                            myXmlTextWriter.WriteStartElement("dateinvoiced");
                                            myXmlTextWriter.WriteAttributeString("Value", DateInvoiced.ToString("yyyy-MM-dd HH:mm:ss", czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }
                                    // Don't serialize the shipped date when hashing.
                                    if (!forHashing)
                                    {
                                        // Same date-and-time-to-the-second format as dateinvoiced.
                                        if (SerializeEmptyFields || oCompareLineItem.DateShipped != DateShipped)
                                        {
                                            myXmlTextWriter.WriteStartElement("dateshipped");
                                            myXmlTextWriter.WriteAttributeString("Value", DateShipped.ToString("yyyy-MM-dd HH:mm:ss", czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }

                                    // All three conditions must hold. The field is never in hashed
                                    // text, is dropped when "lastmodified" (all lower case) is
                                    // excluded, and is written date-only even though it is a
                                    // modification stamp.
                                    if ((SerializeEmptyFields || oCompareLineItem.LastModified != LastModified) && forHashing == false && (ExcludedFields.Contains("lastmodified") == false))
                                    {
                                        
                                        myXmlTextWriter.WriteStartElement("lastmodified");
                                        myXmlTextWriter.WriteAttributeString("Value", LastModified.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();

                                    }
                                    // Order date is kept to the minute and, unlike lastmodified,
                                    // stays in hashed text unless the caller excludes "orderdate".
                                    if (SerializeEmptyFields || oCompareLineItem.OrderDate != OrderDate)
                                    {
                                        if (ExcludedFields.Contains("orderdate") == false)
                                        {
                                            myXmlTextWriter.WriteStartElement("orderdate");
                                            myXmlTextWriter.WriteAttributeString("Value", OrderDate.ToString("yyyy-MM-dd HH:mm", czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }

                                    // Date-only, like most of the date fields.
                                    if (SerializeEmptyFields || oCompareLineItem.LastRevisionDate != LastRevisionDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("LastRevisionDate");
                                        myXmlTextWriter.WriteAttributeString("Value", LastRevisionDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.AssemblyType != AssemblyType)
                                    {
                                        // Stored as the numeric enum value.
                                        myXmlTextWriter.WriteStartElement("AssemblyType");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(AssemblyType).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // This flag goes in element text, not a Value attribute, and
                                    // is spelled "True" or "False".
                                    if (SerializeEmptyFields || oCompareLineItem.IsPKGenerated != this.IsPKGenerated)
                                    {
                                        myXmlTextWriter.WriteStartElement("IsPKGenerated");
                                        myXmlTextWriter.WriteString(this.IsPKGenerated.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Written on every call from LineItemOrder, with no baseline
                                    // check.
                                    myXmlTextWriter.WriteStartElement("lineitemorder");
                                    myXmlTextWriter.WriteAttributeString("Value", LineItemOrder.ToString());
                                    myXmlTextWriter.WriteEndElement();

                                    // The description goes out as CDATA, so its characters are not
                                    // entity-escaped the way attribute values are.
                                    if (SerializeEmptyFields || oCompareLineItem.Description != this.Description)
                                    {
                                        myXmlTextWriter.WriteStartElement("description");
                                        myXmlTextWriter.WriteCData(Description);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.Series != this.Series)
                                    {
                                        // Series, family and unit type are plain string
                                        // attributes, each with its own ordinal baseline check.
                                        myXmlTextWriter.WriteStartElement("series");
                                        myXmlTextWriter.WriteAttributeString("Value", Series);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.Family != Family)
                                    {
                                        myXmlTextWriter.WriteStartElement("family");
                                        myXmlTextWriter.WriteAttributeString("Value", Family);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.UnitType != UnitType)
                                    {
                                        myXmlTextWriter.WriteStartElement("unittype");
                                        myXmlTextWriter.WriteAttributeString("Value", UnitType);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // An 80-character value is cut to its first 75 characters and
                                    // a 20-character one is kept whole. Substring is called on the
                                    // value directly, so Category1 must not be null here.
                                    if (SerializeEmptyFields || oCompareLineItem.Category1 != Category1)
                                    {
                                        myXmlTextWriter.WriteStartElement("category1");
                                        // for products that were saved in Grid with free type for Category1/2/3, we could encounter strings too long for the database
                                        // capped at 75 chars
                                        myXmlTextWriter.WriteAttributeString("Value", Category1.Substring(0, Math.Min(75, Category1.Length)));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // A 60-character value keeps its first 50 characters; shorter
                                    // values pass through unchanged.
                                    if (SerializeEmptyFields || oCompareLineItem.Category2 != Category2)
                                    {
                                        myXmlTextWriter.WriteStartElement("category2");
                                        // for products that were saved in Grid with free type for Category1/2/3, we could encounter string longer than 50 and the write into database would fail
                                        // capped at 50 chars
                                        myXmlTextWriter.WriteAttributeString("Value", Category2.Substring(0, Math.Min(50, Category2.Length)));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Same 50-character cut as category2.
                                    if (SerializeEmptyFields || oCompareLineItem.Category3 != Category3)
                                    {
                                        myXmlTextWriter.WriteStartElement("category3");
                                        // for products that were saved in Grid with free type for Category1/2/3, we could encounter string longer than 50 and the write into database would fail
                                        // capped at 50 chars
                                        myXmlTextWriter.WriteAttributeString("Value", Category3.Substring(0, Math.Min(50, Category3.Length)));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Category4 is cut to 50 characters the same way as categories
                                    // 2 and 3.
                                    if (SerializeEmptyFields || oCompareLineItem.Category4 != Category4)
                                    {
                                        myXmlTextWriter.WriteStartElement("category4");
                                        myXmlTextWriter.WriteAttributeString("Value", Category4.Substring(0, Math.Min(50, Category4.Length)));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Category5 gets the same 50-character cut.
                                    if (SerializeEmptyFields || oCompareLineItem.Category5 != Category5)
                                    {
                                        myXmlTextWriter.WriteStartElement("category5");
                                        myXmlTextWriter.WriteAttributeString("Value", Category5.Substring(0, Math.Min(50, Category5.Length)));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.IntegrationID != this.IntegrationID)
                                    {
                                        // IntegrationID is a string attribute with an ordinal
                                        // baseline check.
                                        myXmlTextWriter.WriteStartElement("IntegrationID");
                                        myXmlTextWriter.WriteAttributeString("Value", IntegrationID);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Uses the epsilon test and invariant formatting, so a weight
                                    // of 3.5 is written "3.5" on every machine.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.Weight - this.Weight) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("Weight");
                                        myXmlTextWriter.WriteAttributeString("Value", Weight.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SendToManufacturing != SendToManufacturing)
                                    {
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("SendToManufacturing");
                                        myXmlTextWriter.WriteAttributeString("Value", SendToManufacturing.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Three outcomes: export writes the limitations as readable
                                    // CDATA, internal output writes the stored bytes as base64
                                    // under limitationscomp, and hashing writes neither. The
                                    // element has no baseline check in either written case.
                                    if (ForExport)
                                    {
                                        myXmlTextWriter.WriteStartElement("limitations");
                                        myXmlTextWriter.WriteCData(Limitations);
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    else if (!forHashing)
                                    {
                                        myXmlTextWriter.WriteStartElement("limitationscomp");
                                        // For a one-dimensional array GetLength(0) equals Length.
                                        // With no bytes the limitationscomp element is still
                                        // written, but empty.
                                        if (LimitationsNative != null && LimitationsNative.GetLength(0) > 0)
                                        {
                                            myXmlTextWriter.WriteBase64(LimitationsNative, 0, LimitationsNative.GetLength(0));
                                        }
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // On export a room named "None Assigned", in any letter case
                                    // such as "none assigned", becomes empty CDATA; other names
                                    // and all internal output keep the room text. The export path
                                    // calls ToLower on Room, so Room must not be null there.
                                    if (SerializeEmptyFields || oCompareLineItem.Room != this.Room)
                                    {
                                        myXmlTextWriter.WriteStartElement("room");
                                        if (ForExport)
                                        {
                                            if (Room.ToLower() == "None Assigned".ToLower())
                                            {
                                                myXmlTextWriter.WriteCData("");
                                            }
                                            else
                                            {
                                                myXmlTextWriter.WriteCData(Room);
                                            }
                                        }
                                        else
                                        {
                                            myXmlTextWriter.WriteCData(Room);
                                        }
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The check reads the LastRepriceDate property but writes the
                                    // m_dtLastRepriceDate field. With no format string, the
                                    // invariant culture gives its general month/day/year pattern
                                    // with hours, minutes and seconds, not the year-month-day form
                                    // used elsewhere.
                                    if (SerializeEmptyFields || oCompareLineItem.LastRepriceDate != this.m_dtLastRepriceDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("LastRepriceDate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtLastRepriceDate.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.Quantity - this.Quantity) >= float.Epsilon)
                                    {
                                        // Quantity is a float compared with the epsilon test and
                                        // written with invariant formatting.
                                        myXmlTextWriter.WriteStartElement("quantity");
                                        myXmlTextWriter.WriteAttributeString("Value", Quantity.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The check goes through the LineItemQuantity property, but
                                    // the text comes from the fLineItemQuantity field.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.LineItemQuantity - this.LineItemQuantity) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("lineitemquantity");
                                        myXmlTextWriter.WriteAttributeString("Value", fLineItemQuantity.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.QuantityCanHaveDecimal != QuantityCanHaveDecimal)
                                    {
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("quantitycanhavedecimal");
                                        myXmlTextWriter.WriteAttributeString("Value", QuantityCanHaveDecimal.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ProductCode != this.ProductCode)
                                    {
                                        // Product and category codes go through Convert.ToString
                                        // with no culture argument.
                                        myXmlTextWriter.WriteStartElement("productcode");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(ProductCode));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CategoryCode != this.CategoryCode)
                                    {
                                        myXmlTextWriter.WriteStartElement("categorycode");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(CategoryCode));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // Configurator id and type are always written, hashing
                                    // included, with the type stored as its enum number.
                                    myXmlTextWriter.WriteStartElement("configuratorid");
                                    myXmlTextWriter.WriteAttributeString("Value", ConfiguratorID.ToString());
                                    myXmlTextWriter.WriteEndElement();

                                    myXmlTextWriter.WriteStartElement("configuratortype");
                                    myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(ConfiguratorType).ToString());
                                    myXmlTextWriter.WriteEndElement();

                                    // Extra data is left out of hashed text entirely.
                                    if (!forHashing)
                                    {
                                        // An array with at least one byte takes this branch; null
                                        // or empty arrays fall to the else branch.
                                        if (ExtraDataNative != null && ExtraDataNative.Length > 0)
                                        {
                                            if (ForExport)
                                            {
                                                // Export writes the ExtraData text straight into the
                                                // line element, with no wrapper element and no
                                                // escaping.
                                                myXmlTextWriter.WriteRaw(ExtraData);
                                            }
                                            else
                                            {
                                                // Internal output stores the bytes themselves as
                                                // base64 in an extradatacomp element.
                                                myXmlTextWriter.WriteStartElement("extradatacomp");
                                                myXmlTextWriter.WriteBase64(this.ExtraDataNative, 0, ExtraDataNative.GetLength(0));
                                                myXmlTextWriter.WriteEndElement();
                                            }
                                        }
                                        else
                                        {
                                            // With no bytes, an empty extradata element is
                                            // written. Arrays compared with != are compared by
                                            // reference, so two different empty arrays count as a
                                            // change.
                                            if (SerializeEmptyFields || oCompareLineItem.ExtraDataNative != ExtraDataNative)
                                            {
                                                myXmlTextWriter.WriteStartElement("extradata");
                                                myXmlTextWriter.WriteEndElement();
                                            }
                                        }
                                    }

                                    // Written raw in every mode, export and hashing included, with
                                    // no wrapper element, so the string must already be valid XML
                                    // content.
                                    if (this.IntegrationData != null && this.IntegrationData.Length > 0)
                                    {
                                        myXmlTextWriter.WriteRaw(this.IntegrationData);
                                    }
                                    // The flag recording that the configurator set the markup is
                                    // left out of hashed text.
                                    if (!forHashing)
                                    {
                                        if (SerializeEmptyFields || oCompareLineItem.MarkupPctSetByConfigurator != this.MarkupPctSetByConfigurator)
                                        {
                                            myXmlTextWriter.WriteStartElement("MarkupPctSetByConfigurator");
                                            myXmlTextWriter.WriteAttributeString("Value", this.MarkupPctSetByConfigurator.ToString());
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }

                                    // The change test uses the real markup, but the text becomes
                                    // "0" when customer pricing is withheld. A 15 percent markup
                                    // with IncludeCustomerPricing false therefore produces
                                    // Value="0".
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.MarkupPct - this.MarkupPct) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("markuppct");
                                        myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? MarkupPct.ToString(czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Same rule: the real amount decides whether to write, and "0"
                                    // replaces it when customer pricing is withheld.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.MarkupAmt - this.MarkupAmt) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("markupamt");
                                        myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? MarkupAmt.ToString(czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The dealer markup percentage is also zeroed when customer
                                    // pricing is withheld.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerMarkupPct - this.DealerMarkupPct) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealermarkuppct");
                                        myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? DealerMarkupPct.ToString(czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The dealer markup amount follows the same zeroing rule.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerMarkupAmt - this.DealerMarkupAmt) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealermarkupamt");
                                        myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? DealerMarkupAmt.ToString(czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }


                                    // On both bool operands, & is a logical AND that evaluates
                                    // both sides. An export by a two-step dealer writes an empty
                                    // Value; every other case writes the amount.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.TwoStepMarkupAmt - this.TwoStepMarkupAmt) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("twostepmarkupamt");
                                        if (ForExport & isTwoSteper)
                                            myXmlTextWriter.WriteAttributeString("Value", "");
                                        else
                                            myXmlTextWriter.WriteAttributeString("Value", TwoStepMarkupAmt.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The percentage is blanked under the same
                                    // export-by-two-step-dealer condition.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.TwoStepMarkupPct - this.TwoStepMarkupPct) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("twostepmarkuppct");
                                        if (ForExport & isTwoSteper)
                                            myXmlTextWriter.WriteAttributeString("Value", "");
                                        else
                                            myXmlTextWriter.WriteAttributeString("Value", TwoStepMarkupPct.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Freight charge is written with invariant formatting and no
                                    // rounding, in every mode.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.FreightCharge - this.FreightCharge) >= float.Epsilon)
                                    {
                                            myXmlTextWriter.WriteStartElement("freightcharge");
                                            myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(FreightCharge, czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }


                                    // List Price

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ListPrice - this.ListPrice) >= float.Epsilon)
                                    {
                                            // Unlike its sibling prices, which are blanked, list
                                            // price becomes "0" on a two-step export; otherwise it
                                            // is rounded to four places.
                                            myXmlTextWriter.WriteStartElement("listprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "0");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(ListPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    // Dealer Price

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerPrice - this.DealerPrice) >= float.Epsilon)
                                    {
                                            // Blanked on a two-step export; otherwise rounded to
                                            // four places, so 99.99995 becomes "100".
                                            myXmlTextWriter.WriteStartElement("dealerprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(DealerPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    // Original Dealer Price

                                    if (SerializeEmptyFields || oCompareLineItem.OriginalDealerPrice != this.OriginalDealerPrice)
                                    {
                                            // Blanked on a two-step export and otherwise rounded
                                            // to four places.
                                            myXmlTextWriter.WriteStartElement("originaldealerprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(OriginalDealerPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    // Overridden Dealer Price

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.OverriddenDealerPrice - this.OverriddenDealerPrice) >= float.Epsilon)
                                    {
                                            // Blanked on a two-step export and otherwise rounded
                                            // to four places.
                                            myXmlTextWriter.WriteStartElement("overriddendealerprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(OverriddenDealerPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ApplyDiscToOverriddenDealerPrice != this.ApplyDiscToOverriddenDealerPrice)
                                    {
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("applydisctooverriddendealerprice");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ApplyDiscToOverriddenDealerPrice.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Original List Price

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.OriginalListPrice - this.OriginalListPrice) >= float.Epsilon)
                                    {
                                            // Blanked on a two-step export and otherwise rounded
                                            // to four places.
                                            myXmlTextWriter.WriteStartElement("originallistprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(OriginalListPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    // Original Manufacturer Price

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.OriginalManufacturerPrice - this.OriginalManufacturerPrice) >= float.Epsilon)
                                    {
                                            // Blanked on a two-step export and otherwise rounded
                                            // to four places.
                                            myXmlTextWriter.WriteStartElement("originalmanufacturerprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(OriginalManufacturerPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    // Dealer Extended Price

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerExtendedPrice - this.DealerExtendedPrice) >= float.Epsilon)
                                    {
                                            // Blanked on a two-step export and otherwise rounded
                                            // to four places.
                                            myXmlTextWriter.WriteStartElement("dealerextendedprice");
                                            if (ForExport & isTwoSteper)
                                                myXmlTextWriter.WriteAttributeString("Value", "");
                                            else
                                                myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToString(Math.Round(DealerExtendedPrice, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    {
                                        // Always written from the m_dCustomerListPrice field,
                                        // rounded to four places, regardless of export,
                                        // customer-pricing and baseline settings.
                                        myXmlTextWriter.WriteStartElement("CustomerListPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", Math.Round(m_dCustomerListPrice, 4).ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    {
                                        // Written on every call from its backing field, rounded to
                                        // four places.
                                        myXmlTextWriter.WriteStartElement("CustomerDiscountableAmount");
                                        myXmlTextWriter.WriteAttributeString("Value", Math.Round(m_dCustomerDiscountableAmount, 4).ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Manufacturer's Cost

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ManufacturerCost - ManufacturerCost) >= float.Epsilon)
                                    {
                                        // Any export, two-step or not, writes "0" for manufacturer
                                        // cost. Internal output writes the value unrounded.
                                        myXmlTextWriter.WriteStartElement("manufacturercost");
                                        myXmlTextWriter.WriteAttributeString("Value", !ForExport ? ManufacturerCost.ToString(czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ManufacturerExtendedCost - ManufacturerExtendedCost) >= float.Epsilon)
                                    {
                                        // Extended cost follows the same rule: "0" on any export,
                                        // the unrounded value otherwise.
                                        myXmlTextWriter.WriteStartElement("manufacturerextendedcost");
                                        myXmlTextWriter.WriteAttributeString("Value", !ForExport ? ManufacturerExtendedCost.ToString(czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.TwoStepPrice - TwoStepPrice) >= float.Epsilon)
                                    {
                                        // Two-step price is rounded to four places and, unlike the
                                        // two-step markups, is not blanked on export.
                                        myXmlTextWriter.WriteStartElement("twostepprice");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString(Math.Round(TwoStepPrice, 4), czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.TwoStepExtendedPrice - TwoStepExtendedPrice) >= float.Epsilon)
                                    {
                                        // Rounded to four places and not blanked on export.
                                        myXmlTextWriter.WriteStartElement("twostepextendedprice");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString(Math.Round(TwoStepExtendedPrice, 4), czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Customer Price

                                    myXmlTextWriter.WriteStartElement("customerprice");
                                    // Always written. When customer pricing is withheld the dealer
                                    // price stands in, so CustomerPrice 120 with DealerPrice 100
                                    // and the flag off writes "100".
                                    myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? System.Convert.ToString(Math.Round(CustomerPrice, 4), czDateCulture) : System.Convert.ToString(Math.Round(DealerPrice, 4), czDateCulture));
                                    myXmlTextWriter.WriteEndElement();

                                    myXmlTextWriter.WriteStartElement("customerextendedprice");
                                    // Extended customer price falls back the same way, to the
                                    // dealer extended price.
                                    myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? System.Convert.ToString(Math.Round(CustomerExtendedPrice, 4), czDateCulture) : System.Convert.ToString(Math.Round(DealerExtendedPrice, 4), czDateCulture));
                                    myXmlTextWriter.WriteEndElement();

                                    if (SerializeEmptyFields || oCompareLineItem.OriginalCustomerPrice != OriginalCustomerPrice)
                                    {
                                        myXmlTextWriter.WriteStartElement("originalcustomerprice");
                                        myXmlTextWriter.WriteAttributeString("Value", IncludeCustomerPricing ? System.Convert.ToString(Math.Round(OriginalCustomerPrice, 4), czDateCulture) : System.Convert.ToString(Math.Round(OriginalCustomerPrice, 4), czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ManufacturerPrice - ManufacturerPrice) >= float.Epsilon)
                                    {
                                        // "0" on export, otherwise the price rounded to four
                                        // places.
                                        myXmlTextWriter.WriteStartElement("manufacturerprice");
                                        myXmlTextWriter.WriteAttributeString("Value", !ForExport ? System.Convert.ToString(Math.Round(ManufacturerPrice, 4), czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ManufacturerExtendedPrice - ManufacturerExtendedPrice) >= float.Epsilon)
                                    {
                                        // Extended manufacturer price follows the same export
                                        // rule.
                                        myXmlTextWriter.WriteStartElement("manufacturerextendedprice");
                                        myXmlTextWriter.WriteAttributeString("Value", !ForExport ? System.Convert.ToString(Math.Round(ManufacturerExtendedPrice, 4), czDateCulture) : "0");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.Tax1 - Tax1) >= float.Epsilon)
                                    {
                                        // The four tax amounts are written with invariant
                                        // formatting and no rounding, and none of them is affected
                                        // by the export or pricing flags.
                                        myXmlTextWriter.WriteStartElement("tax1");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax1.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.Tax2 - Tax2) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("tax2");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax2.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ManufacturerFreight - ManufacturerFreight) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("manufacturerfreight");
                                        // The ternary is written in the opposite order to its
                                        // neighbours, but the result is the same: "0" on export,
                                        // the real freight otherwise.
                                        myXmlTextWriter.WriteAttributeString("Value", ForExport ? "0" : ManufacturerFreight.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.Tax3 - Tax3) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("tax3");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax3.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.Tax4 - Tax4) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("tax4");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax4.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Tax3Frozen != this.Tax3Frozen)
                                    {
                                        // The frozen flags are written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("Tax3Frozen");
                                        myXmlTextWriter.WriteAttributeString("Value", this.Tax3Frozen.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Tax4Frozen != this.Tax4Frozen)
                                    {
                                        myXmlTextWriter.WriteStartElement("Tax4Frozen");
                                        myXmlTextWriter.WriteAttributeString("Value", this.Tax4Frozen.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerFreight - DealerFreight) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealerfreight");
                                        // Dealer freight, misc and handling amounts are written
                                        // unrounded with invariant formatting.
                                        myXmlTextWriter.WriteAttributeString("Value", DealerFreight.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerMisc - DealerMisc) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealermisc");
                                        myXmlTextWriter.WriteAttributeString("Value", DealerMisc.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DealerHandling - DealerHandling) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealerhandling");
                                        myXmlTextWriter.WriteAttributeString("Value", DealerHandling.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.DealerFreightTaxable != this.DealerFreightTaxable)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealerfreighttaxable");
                                        // The taxable flags for freight, misc and handling are
                                        // stored as 1 or 0.
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.DealerFreightTaxable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.DealerMiscTaxable != this.DealerMiscTaxable)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealermisctaxable");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.DealerMiscTaxable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.DealerHandlingTaxable != this.DealerHandlingTaxable)
                                    {
                                        myXmlTextWriter.WriteStartElement("dealerhandlingtaxable");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.DealerHandlingTaxable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Labor Bucket Inc Amount

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.LaborBucketAmt - LaborBucketAmt) >= float.Epsilon)
                                    {
                                        // Labor bucket amount uses the epsilon test and invariant
                                        // formatting.
                                        myXmlTextWriter.WriteStartElement("laborbucketamt");
                                        myXmlTextWriter.WriteAttributeString("Value", LaborBucketAmt.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Labor Bucket Inc Percent

                                    if (SerializeEmptyFields || oCompareLineItem.LaborBucketPct != LaborBucketPct)
                                    {
                                        // The percentage uses plain inequality instead of the
                                        // epsilon test, but is still formatted with the invariant
                                        // culture.
                                        myXmlTextWriter.WriteStartElement("laborbucketpct");
                                        myXmlTextWriter.WriteAttributeString("Value", LaborBucketPct.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Labor Bucket Inc Taxable

                                    if (SerializeEmptyFields || oCompareLineItem.LaborTaxable != LaborTaxable)
                                    {
                                        myXmlTextWriter.WriteStartElement("labortaxable");
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteAttributeString("Value", LaborTaxable.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Freight Percent

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.FreightPct - FreightPct) >= float.Epsilon)
                                    {
                                        // Freight percentage uses the epsilon test; the taxable
                                        // flag after it uses True/False text.
                                        myXmlTextWriter.WriteStartElement("freightpct");
                                        myXmlTextWriter.WriteAttributeString("Value", FreightPct.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Freight Taxabled

                                    if (SerializeEmptyFields || oCompareLineItem.FreightTaxable != FreightTaxable)
                                    {
                                        myXmlTextWriter.WriteStartElement("freighttaxable");
                                        myXmlTextWriter.WriteAttributeString("Value", FreightTaxable.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.UpdateLine != this.UpdateLine)
                                    {
                                        // Update, calculate and override flags below are all
                                        // written as "True" or "False", each with its own baseline
                                        // check.
                                        myXmlTextWriter.WriteStartElement("updateline");
                                        myXmlTextWriter.WriteAttributeString("Value", this.UpdateLine.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CalculatePrice != this.CalculatePrice)
                                    {
                                        myXmlTextWriter.WriteStartElement("calculateprice");
                                        myXmlTextWriter.WriteAttributeString("Value", this.CalculatePrice.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.OverrideDealerPrice != this.OverrideDealerPrice)
                                    {
                                        myXmlTextWriter.WriteStartElement("OverrideDealerPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", this.OverrideDealerPrice.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.OverrideDealerDiscount != this.OverrideDealerDiscount)
                                    {
                                        myXmlTextWriter.WriteStartElement("OverrideDealerDiscount");
                                        myXmlTextWriter.WriteAttributeString("Value", this.OverrideDealerDiscount.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.OverrideCustomerPrice != this.OverrideCustomerPrice)
                                    {
                                        myXmlTextWriter.WriteStartElement("OverrideCustomerPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", this.OverrideCustomerPrice.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Zero Price

                                    if (SerializeEmptyFields || oCompareLineItem.ZeroPrice != this.ZeroPrice)
                                    {
                                        // ZeroPrice is written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("ZeroPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ZeroPrice.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DPPositive - this.DPPositive) >= float.Epsilon)
                                    {
                                        // DPPositive and DPNegative are compared with the epsilon
                                        // test and written with the invariant culture.
                                        myXmlTextWriter.WriteStartElement("DPPositive");
                                        myXmlTextWriter.WriteAttributeString("Value", this.DPPositive.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Customer Negative Discount Percentage

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.DPNegative - this.DPNegative) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("DPNegative");
                                        myXmlTextWriter.WriteAttributeString("Value", this.DPNegative.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.PackingCharge - this.PackingCharge) >= float.Epsilon)
                                    {
                                        // The check reads the PackingCharge property, but the text
                                        // is the fPackingCharge field rounded to four places.
                                        myXmlTextWriter.WriteStartElement("packingcharge");
                                        myXmlTextWriter.WriteAttributeString("Value", Math.Round(fPackingCharge, 4).ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.productionstatus != this.productionstatus)
                                    {
                                        myXmlTextWriter.WriteStartElement("productionstatus");
                                        // Stored as the numeric enum value.
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.productionstatus).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    //Touch Mgmt
                                    if (SerializeEmptyFields || TouchQuote.HasData())
                                    {
                                        // This is decided by whether the touch quote holds data,
                                        // not by the baseline, and its content is written by its
                                        // own serializer inside this wrapper.
                                        myXmlTextWriter.WriteStartElement("TouchQuote");
                                        TouchQuote.GetSerialization(myXmlTextWriter, false);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.TaskID != this.TaskID)
                                    {
                                        myXmlTextWriter.WriteStartElement("TaskID");
                                        // The check reads the TaskID property; the text comes from
                                        // the m_iTaskID field.
                                        myXmlTextWriter.WriteAttributeString("Value", this.m_iTaskID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }



                                    if (SerializeEmptyFields || oCompareLineItem.Deleted != Deleted)
                                    {
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("deleted");
                                        myXmlTextWriter.WriteAttributeString("Value", Deleted.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.JambDepth - JambDepth) >= float.Epsilon)
                                    {
                                        // Jamb depth is written with invariant formatting when it
                                        // differs by any amount.
                                        myXmlTextWriter.WriteStartElement("jambdepth");
                                        myXmlTextWriter.WriteAttributeString("Value", JambDepth.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PKGeneratedLineID != PKGeneratedLineID)
                                    {
                                        myXmlTextWriter.WriteStartElement("PKGeneratedLineID");
                                        // The generated line id goes in element text, not a Value
                                        // attribute.
                                        myXmlTextWriter.WriteString(PKGeneratedLineID);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ManufacturingBranchID != this.ManufacturingBranchID)
                                    {
                                        myXmlTextWriter.WriteStartElement("ManufacturingBranchID");
                                        // The branch ids go in element text through their own
                                        // ToString.
                                        myXmlTextWriter.WriteString(ManufacturingBranchID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ShippingBranchID != this.ShippingBranchID)
                                    {
                                        myXmlTextWriter.WriteStartElement("ShippingBranchID");
                                        myXmlTextWriter.WriteString(ShippingBranchID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.JambDepthText != this.JambDepthText)
                                    {
                                        // The textual jamb depth is written as an attribute,
                                        // separate from the numeric jambdepth above.
                                        myXmlTextWriter.WriteStartElement("jambdepthtext");
                                        myXmlTextWriter.WriteAttributeString("Value", JambDepthText);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CustomerIsTaxable != this.CustomerIsTaxable)
                                    {
                                        // The element is named "Taxable" but holds
                                        // CustomerIsTaxable, stored as 1 or 0.
                                        myXmlTextWriter.WriteStartElement("Taxable");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.CustomerIsTaxable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.DealerIsTaxable != this.DealerIsTaxable)
                                    {
                                        // This flag and the flags after it down to
                                        // CreatedByInternalUser are stored as 1 or 0 through
                                        // Convert.ToInt32.
                                        myXmlTextWriter.WriteStartElement("DealerIsTaxable");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.DealerIsTaxable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.DealerTaxableLocked != this.DealerTaxableLocked)
                                    {
                                        myXmlTextWriter.WriteStartElement("DealerTaxableLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.DealerTaxableLocked).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.CustomerTaxableLocked != this.CustomerTaxableLocked)
                                    {
                                        myXmlTextWriter.WriteStartElement("CustomerTaxableLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.CustomerTaxableLocked).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.Discountable != this.Discountable)
                                    {
                                        myXmlTextWriter.WriteStartElement("Discountable");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.Discountable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.Commissionable != this.Commissionable)
                                    {
                                        myXmlTextWriter.WriteStartElement("Commissionable");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.Commissionable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PreFinished != PreFinished)
                                    {
                                        myXmlTextWriter.WriteStartElement("PreFinished");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.PreFinished).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.RoughOpeningWidth - RoughOpeningWidth) >= float.Epsilon)
                                    {
                                        // Rough opening width and height use the epsilon test and
                                        // invariant formatting.
                                        myXmlTextWriter.WriteStartElement("RoughOpeningWidth");
                                        myXmlTextWriter.WriteAttributeString("Value", this.RoughOpeningWidth.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.RoughOpeningHeight - RoughOpeningHeight) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("RoughOpeningHeight");
                                        myXmlTextWriter.WriteAttributeString("Value", this.RoughOpeningHeight.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }


                                    if (SerializeEmptyFields || oCompareLineItem.CreatedByInternalUser != this.CreatedByInternalUser)
                                    {
                                        myXmlTextWriter.WriteStartElement("CreatedByInternalUser");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.CreatedByInternalUser).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }



                                    if (SerializeEmptyFields || oCompareLineItem.IsManagedAccessory != this.IsManagedAccessory)
                                    {
                                        // Stored as 1 or 0.
                                        myXmlTextWriter.WriteStartElement("IsManagedAccessory");
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.IsManagedAccessory).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ManagedAccessoryCode != this.ManagedAccessoryCode)
                                    {
                                        // A single code, separate from the sorted list of codes
                                        // below.
                                        myXmlTextWriter.WriteStartElement("ManagedAccessoryCode");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ManagedAccessoryCode);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // This list is written when it has entries, not by baseline
                                    // comparison. Sort reorders the line's own list in place with
                                    // the default string comparer, so ["Z1","A2"] is written A2
                                    // then Z1 and stays sorted afterwards.
                                    if (SerializeEmptyFields || (ManagedAccessoryCodeList.Count != 0))
                                    {
                                        myXmlTextWriter.WriteStartElement("ManagedAccessoryCodeList");

                                        ManagedAccessoryCodeList.Sort();

                                        foreach (string code in ManagedAccessoryCodeList)
                                        {
                                            myXmlTextWriter.WriteStartElement("ManagedAccessoryCode");
                                            myXmlTextWriter.WriteAttributeString("Value", code);

                                            myXmlTextWriter.WriteEndElement();
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Unlike the code list, these entries are written in stored
                                    // order. Each becomes a ManagedAccessoryInformation element
                                    // with three Value children.
                                    if (SerializeEmptyFields || (ManagedAccessoryInformationList.Count != 0))
                                    {
                                        myXmlTextWriter.WriteStartElement("ManagedAccessoryInformationList");

                                        foreach (var info in ManagedAccessoryInformationList)
                                        {
                                            myXmlTextWriter.WriteStartElement("ManagedAccessoryInformation");

                                            myXmlTextWriter.WriteStartElement("ManagedAccessoryCode");
                                            myXmlTextWriter.WriteAttributeString("Value", info.ManagedAccessoryCode.ToString());
                                            myXmlTextWriter.WriteEndElement();

                                            myXmlTextWriter.WriteStartElement("PackageSeparate");
                                            myXmlTextWriter.WriteAttributeString("Value", info.PackageSeparate.ToString());
                                            myXmlTextWriter.WriteEndElement();

                                            myXmlTextWriter.WriteStartElement("LockOutServiceFlag");
                                            myXmlTextWriter.WriteAttributeString("Value", info.LockOutServiceFlag.ToString());
                                            myXmlTextWriter.WriteEndElement();

                                            myXmlTextWriter.WriteEndElement();
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // serialize the managed accessory dates for hashing only
                                    if (forHashing)
                                    {
                                        // Walks every descendant line, not just the direct
                                        // children.
                                        LineItemList liSorted = new LineItemList();
                                        Stack<clsLineItem> lineItemStack = new Stack<clsLineItem>();
                                        foreach (clsLineItem li in LineItems)
                                            lineItemStack.Push(li);
                                        // Pop one line, keep it if it is a managed accessory, then
                                        // push its children. For a line with children B and C,
                                        // where B has child D, the visit order is C, B, D, which
                                        // is why the collected lines are sorted before writing.
                                        while (lineItemStack.Count > 0)
                                        {
                                            clsLineItem liTemp = lineItemStack.Pop();
                                            if (liTemp.IsManagedAccessory)
                                                liSorted.Add(liTemp);
                                            foreach (clsLineItem li in liTemp.LineItems)
                                                lineItemStack.Push(li);
                                        }
                                        // check if there are any managed accessories. if there are, add the corresponding dates to the hash
                                        if (liSorted.Count > 0)
                                        {
                                            // Only written when at least one managed accessory
                                            // exists among the descendants, so lines without any
                                            // leave no trace in the hashed text.
                                            myXmlTextWriter.WriteStartElement("ManagedChildrenDates");
                                            // sort them to maintain the order between hash calculations
                                            liSorted.Sort(new clsLineItem.CompareByLIID());
                                            foreach (clsLineItem li in liSorted)
                                            {
                                                myXmlTextWriter.WriteStartElement("ManagedChildDates");
                                                // ShipDate with no format string uses the invariant
                                                // general pattern, month/day/year with time. A
                                                // child's ship-date change therefore alters this
                                                // line's hash.
                                                myXmlTextWriter.WriteAttributeString("ID", li.LineItemID.ToString());
                                                myXmlTextWriter.WriteAttributeString("ShipDate", li.ShipDate.ToString(czDateCulture));
                                                myXmlTextWriter.WriteEndElement();
                                            }
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }



                                    if (SerializeEmptyFields || oCompareLineItem.PackageSeparate != this.PackageSeparate)
                                    {
                                        myXmlTextWriter.WriteStartElement("PackageSeparate");
                                        // The check reads the PackageSeparate property; the text
                                        // is the m_bPackageSeparate field as "True" or "False".
                                        myXmlTextWriter.WriteAttributeString("Value", this.m_bPackageSeparate.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.LockOutServiceFlag != this.LockOutServiceFlag)
                                    {
                                        myXmlTextWriter.WriteStartElement("LockOutServiceFlag");
                                        // Compared through the property and written from the
                                        // m_bLockOutServiceFlag field.
                                        myXmlTextWriter.WriteAttributeString("Value", this.m_bLockOutServiceFlag.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.NeedsCustomColor != this.NeedsCustomColor)
                                    {
                                        myXmlTextWriter.WriteStartElement("NeedsCustomColor");
                                        // Stored as 1 or 0.
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.NeedsCustomColor).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CustomColorType != this.CustomColorType)
                                    {
                                        myXmlTextWriter.WriteStartElement("CustomColorType");
                                        myXmlTextWriter.WriteAttributeString("Value", this.CustomColorType);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CustomColor != this.CustomColor)
                                    {
                                        // The custom color writes its own content inside a
                                        // ColorCodeData wrapper.
                                        myXmlTextWriter.WriteStartElement("ColorCodeData");
                                        CustomColor.GetSerialization(myXmlTextWriter);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CanHaveServiceCharge != this.CanHaveServiceCharge)
                                    {
                                        myXmlTextWriter.WriteStartElement("CanHaveServiceCharge");
                                        // Service-charge eligibility is written as "True" or
                                        // "False".
                                        myXmlTextWriter.WriteAttributeString("Value", CanHaveServiceCharge.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.LineLevel != this.LineLevel)
                                    {
                                        // Line level and GL code go through their own ToString
                                        // calls.
                                        myXmlTextWriter.WriteStartElement("LineLevel");
                                        myXmlTextWriter.WriteAttributeString("Value", LineLevel.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.GLCode != this.GLCode)
                                    {
                                        myXmlTextWriter.WriteStartElement("GLCode");
                                        myXmlTextWriter.WriteAttributeString("Value", this.GLCode.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Strict > here, so only a difference of exactly float.Epsilon
                                    // would be skipped that >= would write; in practice both forms
                                    // react to any real change.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.RestockPct - RestockPct) > float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("RestockPct");
                                        myXmlTextWriter.WriteAttributeString("Value", this.RestockPct.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SourceLineItem != this.SourceLineItem)
                                    {
                                        myXmlTextWriter.WriteStartElement("SourceLineItem");
                                        // Source line and backorder source are written through
                                        // their own ToString calls.
                                        myXmlTextWriter.WriteAttributeString("Value", this.SourceLineItem.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.BackorderSource != this.BackorderSource)
                                    {
                                        myXmlTextWriter.WriteStartElement("BackorderSource");
                                        myXmlTextWriter.WriteAttributeString("Value", this.BackorderSource.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.Installable != this.Installable)
                                    {
                                        myXmlTextWriter.WriteStartElement("Installable");
                                        // Stored as 1 or 0.
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.Installable).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.OSMCount != this.OSMCount)
                                    {
                                        // OSMCount is written through ToString with no culture.
                                        myXmlTextWriter.WriteStartElement("OSMCount");
                                        myXmlTextWriter.WriteAttributeString("Value", OSMCount.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Uses the strict > form, like RestockPct.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.InstallationCharge - this.InstallationCharge) > float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("InstallationCharge");
                                        myXmlTextWriter.WriteAttributeString("Value", InstallationCharge.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.IsDoor != this.IsDoor)
                                    {
                                        // IsDoor and IsScreen are written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("IsDoor");
                                        myXmlTextWriter.WriteAttributeString("Value", IsDoor.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.IsScreen != this.IsScreen)
                                    {
                                        myXmlTextWriter.WriteStartElement("IsScreen");
                                        myXmlTextWriter.WriteAttributeString("Value", IsScreen.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.DelayedReleaseStatus != this.DelayedReleaseStatus)
                                    {
                                        myXmlTextWriter.WriteStartElement("DelayedReleaseStatus");
                                        // The cast to int stores the numeric value of the status.
                                        myXmlTextWriter.WriteAttributeString("Value", ((int)this.DelayedReleaseStatus).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }


                                    // Written when there are entries or empty fields are forced.
                                    // Each discount writes itself under the name "discount" and is
                                    // included in export as well.
                                    if (this.Discounts.Count > 0 || SerializeEmptyFields == true)
                                    {
                                        myXmlTextWriter.WriteStartElement("discounts");

                                        foreach (clsNameValueVisible nmv in this.Discounts)
                                        {
                                            nmv.WriteSerialization("discount", myXmlTextWriter, false);
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // On export the wrapper is still written but left empty, so
                                    // pricemods appears with no children.
                                    if (PricingModifiers.Count > 0 || SerializeEmptyFields == true)
                                    {
                                        myXmlTextWriter.WriteStartElement("pricemods");

                                        if (ForExport == false)
                                        {
                                            foreach (clsNameValueVisible nmv in PricingModifiers)
                                            {
                                                nmv.WriteSerialization("pricemod", myXmlTextWriter, true);
                                            }
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                     // Same rule as pricemods: an empty costmods wrapper on
                                     // export.
                                     if (CostMods.Count > 0 ||SerializeEmptyFields == true)
                                    {
                                        myXmlTextWriter.WriteStartElement("costmods");

                                        if (ForExport == false)
                                        {
                                            foreach (clsNameValueVisible nmv in CostMods)
                                            {
                                                nmv.WriteSerialization("costmod", myXmlTextWriter, true);
                                            }
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // These six dates are checked against DateTime.MinValue, not
                                    // the baseline. An unset date writes nothing unless empty
                                    // fields are forced.
                                    if (SerializeEmptyFields || m_dtStartQuoteDate != System.DateTime.MinValue)
                                    {
                                        myXmlTextWriter.WriteStartElement("startquotedate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtStartQuoteDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || m_dtStartOrderDate != System.DateTime.MinValue)
                                    {
                                        myXmlTextWriter.WriteStartElement("startorderdate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtStartOrderDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || m_dtStartShipDate != System.DateTime.MinValue)
                                    {
                                        myXmlTextWriter.WriteStartElement("startshipdate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtStartShipDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || m_dtStopQuoteDate != System.DateTime.MinValue)
                                    {
                                        myXmlTextWriter.WriteStartElement("stopquotedate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtStopQuoteDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || m_dtStopOrderDate != System.DateTime.MinValue)
                                    {
                                        myXmlTextWriter.WriteStartElement("stoporderdate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtStopOrderDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || m_dtStopShipDate != System.DateTime.MinValue)
                                    {
                                        myXmlTextWriter.WriteStartElement("stopshipdate");
                                        myXmlTextWriter.WriteAttributeString("Value", m_dtStopShipDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // Written raw like the BOM XML. Length is read directly, so
                                    // m_sDescriptionXML must not be null.
                                    if (SerializeEmptyFields || m_sDescriptionXML.Length > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("descriptionxml");
                                        myXmlTextWriter.WriteRaw(m_sDescriptionXML);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Only true is written outside empty-field mode, so false
                                    // never appears in delta output.
                                    if (SerializeEmptyFields || m_isBackordered == true)
                                    {
                                        myXmlTextWriter.WriteStartElement("Backordered");
                                        myXmlTextWriter.WriteAttributeString("Value", m_isBackordered.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || PricingModifiersCustomer.Count > 0)
                                    {
                                        // Customer price modifiers follow the pricemods rule: an
                                        // empty wrapper on export.
                                        myXmlTextWriter.WriteStartElement("custpricemods");

                                        if (ForExport == false)
                                        {
                                            foreach (clsNameValueVisible nmv in PricingModifiersCustomer)
                                            {
                                                nmv.WriteSerialization("custpricemod", myXmlTextWriter, true);
                                            }
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Written by the discount code collection's own serializer.
                                    if (SerializeEmptyFields || discountcodes.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("discountcodes");
                                        discountcodes.GetSerialization(myXmlTextWriter, false);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || LineColors.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("linecolors");

                                        // An exception while writing colors is caught and
                                        // discarded. The closing linecolors tag is still written,
                                        // so colors written before the failure stay in the output.
                                        try
                                        {
                                            foreach (string sValue in this.LineColors)
                                            {
                                                myXmlTextWriter.WriteStartElement("linecolor");
                                                myXmlTextWriter.WriteStartElement("value");
                                                myXmlTextWriter.WriteAttributeString("Value", sValue.ToString());
                                                myXmlTextWriter.WriteEndElement();
                                                myXmlTextWriter.WriteEndElement();
                                            }
                                        }
                                        catch
                                        {
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    //extrafields starting with integer 1, hence fieldnum being used
                                    {
                                        // The counter advances for every entry, written or not.
                                        // With values "a", "" and "c" outside empty-field mode,
                                        // field1 and field3 are written and field2 is skipped, so
                                        // each name keeps its position.
                                        int iCount = 1;
                                        foreach (string sValue in this.ExtraFields)
                                        {
                                            if (SerializeEmptyFields || (sValue != null && sValue.Trim().Length > 0))
                                            {
                                                myXmlTextWriter.WriteStartElement("field" + iCount.ToString());
                                                myXmlTextWriter.WriteAttributeString("Value", sValue);
                                                myXmlTextWriter.WriteEndElement();
                                            }
                                            iCount++;
                                        }
                                    }
                                    // The element is always written when drawings are requested,
                                    // even if it ends up empty.
                                    if (IncludeDrawings)
                                    {
                                        myXmlTextWriter.WriteStartElement("serializeddrawingprimesnative");
                                        if (forHashing)
                                        {
                                            // In hashed text, bytes are considered only when the
                                            // line is not PK-generated and has no drawing hash
                                            // code. When a hash code exists, the hash code and
                                            // check digit written near the top stand in for the
                                            // bytes.
                                            if (IsPKGenerated == false && System.String.IsNullOrEmpty(this.UnitDrawingHashCode))
                                            {
                                                if (UnitDrawingSerialize == true && SerializedDrawingPrimesNative != null && SerializedDrawingPrimesNative.Length > 0)
                                                {
                                                    // This reduces to "no comparison object, or its hash
                                                    // code and check digit do not both match". If both
                                                    // match, the bytes are skipped and the element stays
                                                    // empty.
                                                    if (LIUDC == null || (LIUDC.UnitDrawingHashCode != m_sUnitDrawingHashCode || (LIUDC.UnitDrawingHashCode == m_sUnitDrawingHashCode && LIUDC.HashCodeCheckDigit != m_iUnitDrawingHashCheckDigit)))
                                                    {
                                                        myXmlTextWriter.WriteBase64(SerializedDrawingPrimesNative, 0, SerializedDrawingPrimesNative.Length);
                                                    }
                                                }
                                                else
                                                {
                                                    // No bytes, or drawing serialization switched off,
                                                    // leaves the element with empty text.
                                                    myXmlTextWriter.WriteString("");
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Outside hashing the bytes follow the same rules,
                                            // unless the caller excludes
                                            // "serializeddrawingprimes".
                                            if (ExcludedFields.Contains("serializeddrawingprimes") == false)
                                            {
                                                if (UnitDrawingSerialize == true && SerializedDrawingPrimesNative != null && SerializedDrawingPrimesNative.Length > 0)
                                                {
                                                    if (LIUDC == null || (LIUDC.UnitDrawingHashCode != m_sUnitDrawingHashCode || (LIUDC.UnitDrawingHashCode == m_sUnitDrawingHashCode && LIUDC.HashCodeCheckDigit != m_iUnitDrawingHashCheckDigit)))
                                                    {
                                                        myXmlTextWriter.WriteBase64(SerializedDrawingPrimesNative, 0, SerializedDrawingPrimesNative.Length);
                                                    }
                                                }
                                                else
                                                {
                                                    myXmlTextWriter.WriteString("");
                                                }
                                            }
                                        }
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || m_lDrawings.Count > 0)
                                    {
                                        if (!(forHashing == true && IsPKGenerated == true)) //For hashing, excluded pk generated LI
                                        {
                                            // The additional drawings get the same flags and
                                            // comparison object, so they can apply the same
                                            // byte-skipping rules.
                                            m_lDrawings.GetSerialization(myXmlTextWriter, "AdditionalDrawings", forHashing, SerializeEmptyFields, IncludeDrawings, LIUDC, ForExport);
                                        }
                                    }

                                    // Always written; it is empty when the line has no bitmap.
                                    myXmlTextWriter.WriteStartElement("drawing");
                                    if (imDrawing != null)
                                    {
                                        using (MemoryStream ms = new MemoryStream())
                                        {
                                            Bitmap cloneBmp;
                                            // The bitmap is cloned under m_oLock. GDI+ bitmaps
                                            // cannot be used from two threads at once, so another
                                            // thread holding the same lock cannot touch imDrawing
                                            // mid-copy.
                                            lock (m_oLock)
                                            {
                                                cloneBmp = ((Bitmap)this.imDrawing.Clone());
                                            }
                                            // The clone is saved as PNG and disposed right away;
                                            // the original bitmap is never saved or disposed here.
                                            using (cloneBmp)
                                            {
                                                cloneBmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                                            }
                                            // The whole PNG stream is copied into an array and
                                            // written as base64. The int cast assumes the image is
                                            // below 2 GB.
                                            byte[] DrawingNative = new byte[ms.Length];
                                            ms.Position = 0;
                                            ms.Read(DrawingNative, 0, (int)ms.Length);
                                            myXmlTextWriter.WriteBase64(DrawingNative, 0, DrawingNative.Length);
                                        }
                                    }
                                    else
                                    {
                                        myXmlTextWriter.WriteString("");
                                    }

                                    myXmlTextWriter.WriteEndElement();

                                    // Export adds empty dxf and bmp elements and writes no content
                                    // into them.
                                    if (ForExport)
                                    {
                                        myXmlTextWriter.WriteStartElement("dxf");
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (ForExport)
                                    {
                                        myXmlTextWriter.WriteStartElement("bmp");
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderChangesNotApproved != this.SpecialOrderChangesNotApproved)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderchangesnotapproved");
                                        // The text comes from the sSpecialOrderChangesNotApproved
                                        // backing field.
                                        myXmlTextWriter.WriteString(sSpecialOrderChangesNotApproved);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialUnitDrawingSet != this.SpecialUnitDrawingSet)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialunitdrawingset");
                                        // The check reads the property; the text is the
                                        // bSpecialUnitDrawingSet field.
                                        myXmlTextWriter.WriteAttributeString("Value", bSpecialUnitDrawingSet.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderDate != this.SpecialOrderDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderdate");
                                        // Special-order dates use the date-only format unless
                                        // noted otherwise.
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderApproval != this.SpecialOrderApproval)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderapproval");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderApproval.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderEmailSent != this.SpecialOrderEmailSent)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderemailsent");
                                        // The email-sent time is kept to the minute, like
                                        // orderdate.
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderEmailSent.ToString("yyyy-MM-dd HH:mm", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderOpened != this.SpecialOrderOpened)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderopened");
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderOpened.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderBOM != this.SpecialOrderBOM)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderbom");
                                        // The BOM text goes through WriteString, so unlike the raw
                                        // BOMXML near the top, its markup characters are escaped.
                                        myXmlTextWriter.WriteString(SpecialOrderBOM);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderCanCopy != this.SpecialOrderCanCopy)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialordercancopy");
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderCanCopy.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderChangesDocument != this.SpecialOrderChangesDocument)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderchangesdocument");
                                        myXmlTextWriter.WriteString(SpecialOrderChangesDocument);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderChangesInternalNotes != this.SpecialOrderChangesInternalNotes)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderChangesInternalNotes");
                                        myXmlTextWriter.WriteString(SpecialOrderChangesInternalNotes);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderIntegrationData != this.SpecialOrderIntegrationData)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderintegrationdata");
                                        myXmlTextWriter.WriteString(SpecialOrderIntegrationData);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderRouting != this.SpecialOrderRouting)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderrouting");
                                        myXmlTextWriter.WriteString(SpecialOrderRouting);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderUnit != this.SpecialOrderUnit)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderunit");
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderUnit.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderExpireDate != this.SpecialOrderExpireDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderexpiredate");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderExpireDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderApprovalDate != this.SpecialOrderApprovalDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderapprovaldate");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderApprovalDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.specialOrderStatus != this.specialOrderStatus)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderstatus");
                                        // Stored as the numeric enum value.
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.specialOrderStatus).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SeqID != this.SeqID)
                                    {
                                        myXmlTextWriter.WriteStartElement("seqid");
                                        // The sequence id goes in element text, not an attribute.
                                        myXmlTextWriter.WriteString(this.SeqID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderStatusID != this.SpecialOrderStatusID)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderstatusid");
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderStatusID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderWorkStatus != this.SpecialOrderWorkStatus)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderworkstatus");
                                        // Work status and scheduling type are stored as numeric
                                        // enum values.
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.SpecialOrderWorkStatus).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderSchedulingType != this.SpecialOrderSchedulingType)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderschedulingtype");
                                        myXmlTextWriter.WriteAttributeString("Value", System.Convert.ToInt32(this.SpecialOrderSchedulingType).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderQuantityReapproval != this.SpecialOrderQuantityReapproval)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderquantityreapproval");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderQuantityReapproval.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderExtraFieldsXml != this.SpecialOrderExtraFieldsXml)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderextrafieldsxml");
                                        // As an attribute this XML is escaped, so "<a/>" is stored
                                        // as "&lt;a/&gt;", unlike descriptionxml, which is written
                                        // raw. ToString is called on it, so it must not be null.
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderExtraFieldsXml.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PKNotes != this.PKNotes)
                                    {
                                        myXmlTextWriter.WriteStartElement("pknotes");
                                        // ToString is called on PKNotes, so it must not be null
                                        // when this element is written.
                                        myXmlTextWriter.WriteAttributeString("Value", this.PKNotes.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderProcessComplete != this.SpecialOrderProcessComplete)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderprocesscomplete");
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderProcessComplete.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderStatusIDOriginal != this.SpecialOrderStatusIDOriginal)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderstatusidoriginal");
                                        myXmlTextWriter.WriteAttributeString("Value", this.SpecialOrderStatusIDOriginal.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderCustomField1 != this.SpecialOrderCustomField1)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialordercustomfield1");
                                        // The two custom fields call ToString and are compared
                                        // ordinally.
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderCustomField1.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderCustomField2 != this.SpecialOrderCustomField2)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderCustomField2");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderCustomField2.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CustomTextField1 != this.CustomTextField1)
                                    {
                                        myXmlTextWriter.WriteStartElement("CustomTextField1");
                                        myXmlTextWriter.WriteAttributeString("Value", CustomTextField1);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.TotalSurtaxAmt != TotalSurtaxAmt)
                                    {
                                        // The element is named TotalSurtaxAmount, though the
                                        // property is TotalSurtaxAmt.
                                        myXmlTextWriter.WriteStartElement("TotalSurtaxAmount");
                                        myXmlTextWriter.WriteAttributeString("Value", TotalSurtaxAmt.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialUnitPricingSet != this.SpecialUnitPricingSet)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialunitpricingset");
                                        // Written as "True" or "False".
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialUnitPricingSet.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }


                                    // Always written; it holds base64 of the special unit drawing,
                                    // or empty text when there are no bytes.
                                    myXmlTextWriter.WriteStartElement("specialunitdrawingnative");
                                    if (SpecialUnitDrawingNative != null && SpecialUnitDrawingNative.Length > 0)
                                    {
                                        myXmlTextWriter.WriteBase64(SpecialUnitDrawingNative, 0, SpecialUnitDrawingNative.Length);
                                    }
                                    else
                                    {
                                        myXmlTextWriter.WriteString("");
                                    }

                                    myXmlTextWriter.WriteEndElement();

                                    // Attachment names are only part of internal output.
                                    if (!ForExport)
                                    {
                                        if (SerializeEmptyFields || oCompareLineItem.SpecialOrderAttachementFileName != this.SpecialOrderAttachementFileName)
                                        {
                                            myXmlTextWriter.WriteStartElement("specialorderattachementfilename");
                                            myXmlTextWriter.WriteString(SpecialOrderAttachementFileName);
                                            myXmlTextWriter.WriteEndElement();
                                        }

                                        // Each name gets its own element in array order. A null
                                        // array in empty-field mode yields an empty wrapper.
                                        if (SerializeEmptyFields || (SpecialOrderAttachmentFileNameMulti != null && SpecialOrderAttachmentFileNameMulti.Length > 0))
                                        {
                                            myXmlTextWriter.WriteStartElement("specialorderattachmentfilenamemulti");
                                            if (SpecialOrderAttachmentFileNameMulti != null)
                                            {
                                                for (int i = 0; i < SpecialOrderAttachmentFileNameMulti.Length; i++)
                                                {
                                                    myXmlTextWriter.WriteStartElement("specialorderattachmentfilename");
                                                    myXmlTextWriter.WriteString(SpecialOrderAttachmentFileNameMulti[i]);
                                                    myXmlTextWriter.WriteEndElement();
                                                }
                                            }
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }
                                    // Should only serialize this out when we're not exporting (no bytes in the xml for now).
                                    if (!ForExport)
                                    {
                                        // An empty element is written only in empty-field mode;
                                        // otherwise the data must be present.
                                        if (SerializeEmptyFields || (SpecialOrderAttachmentData != null && SpecialOrderAttachmentData.Length > 0))
                                        {
                                            myXmlTextWriter.WriteStartElement("specialorderattachmentdata");
                                            if (SpecialOrderAttachmentData != null && SpecialOrderAttachmentData.Length > 0)
                                            {
                                                myXmlTextWriter.WriteBase64(SpecialOrderAttachmentData, 0, SpecialOrderAttachmentData.GetLength(0));
                                            }
                                            myXmlTextWriter.WriteEndElement();
                                        }

                                        if (SerializeEmptyFields || (SpecialOrderAttachmentDataMulti != null && SpecialOrderAttachmentDataMulti.Length > 0))
                                        {
                                            myXmlTextWriter.WriteStartElement("specialorderattachmentdatamulti");
                                            if (SpecialOrderAttachmentDataMulti != null)
                                            {
                                                // Every array slot gets an element, even a null or
                                                // empty one, so the nth data element always matches
                                                // the nth slot.
                                                for (int i = 0; i < SpecialOrderAttachmentDataMulti.Length; i++)
                                                {
                                                    myXmlTextWriter.WriteStartElement("specialorderattachmentdata");
                                                    if (SpecialOrderAttachmentDataMulti[i] != null && SpecialOrderAttachmentDataMulti[i].Length > 0)
                                                    {
                                                        myXmlTextWriter.WriteBase64(SpecialOrderAttachmentDataMulti[i], 0, SpecialOrderAttachmentDataMulti[i].GetLength(0));
                                                    }
                                                    myXmlTextWriter.WriteEndElement();
                                                }
                                            }
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }

                                    // Written when the purchase-order part has data, and also for
                                    // ValueAdd configurators even without data. It receives the
                                    // same flags and writer.
                                    if (m_oPOLineItem.HaveData() || ConfiguratorType == ConfiguratorTypes.ValueAdd)
                                    {
                                        myXmlTextWriter.WriteStartElement("POLineItemData");
                                            m_oPOLineItem.GetSerialization(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, myXmlTextWriter);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Child lines are written recursively with the same flags and
                                    // the same comparison item. A deep child is compared with this
                                    // line's baseline, not one of its own.
                                    if (IncludeLines)
                                    {
                                        if (this.LineItems.Count > 0)
                                        {
                                            LineItems.GetSerialization(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, ExcludedFields, IncludeDrawings, LIUDC, IncludeHistoryEntry, myXmlTextWriter, true, oCompareLineItem);
                                        }
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.LINotes != this.LINotes)
                                    {
                                        myXmlTextWriter.WriteStartElement("linotes");
                                        // Line notes are written as CDATA.
                                        myXmlTextWriter.WriteCData(LINotes);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.MaximumQty != this.MaximumQty)
                                    {
                                        myXmlTextWriter.WriteStartElement("maximumqty");
                                        // The maximum quantity uses plain inequality but invariant
                                        // formatting.
                                        myXmlTextWriter.WriteAttributeString("Value", this.MaximumQty.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.CustomLineType != this.CustomLineType)
                                    {
                                        myXmlTextWriter.WriteStartElement("custlinetype");
                                        // Custom line type, part number and product type id go
                                        // through their own ToString calls.
                                        myXmlTextWriter.WriteAttributeString("Value", CustomLineType.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }


                                    if (SerializeEmptyFields || oCompareLineItem.PartNumber != this.PartNumber)
                                    {
                                        myXmlTextWriter.WriteStartElement("partnumber");
                                        myXmlTextWriter.WriteAttributeString("Value", PartNumber.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ProductTypeID != this.ProductTypeID)
                                    {
                                        myXmlTextWriter.WriteStartElement("ProductTypeID");
                                        myXmlTextWriter.WriteAttributeString("Value", ProductTypeID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.PriceAdjustmentFactor - this.PriceAdjustmentFactor) >= float.Epsilon)
                                    {
                                        // The element is named PriceAdjPct, though it holds
                                        // PriceAdjustmentFactor.
                                        myXmlTextWriter.WriteStartElement("PriceAdjPct");
                                        myXmlTextWriter.WriteAttributeString("Value", PriceAdjustmentFactor.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PriceChangeType != this.PriceChangeType)
                                    {
                                        // Written through the value's own ToString.
                                        myXmlTextWriter.WriteStartElement("PriceChangeType");
                                        myXmlTextWriter.WriteAttributeString("Value", PriceChangeType.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Strict > test; the value is rounded to four places when
                                    // written.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ServiceCharge - this.ServiceCharge) > float.Epsilon)
                                    {
                                            myXmlTextWriter.WriteStartElement("ServiceCharge");
                                            myXmlTextWriter.WriteAttributeString("Value", Convert.ToString(Math.Round(ServiceCharge, 4), czDateCulture));
                                            myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ReasonCode != this.ReasonCode)
                                    {
                                        // Reason, responsibility and reference codes go through
                                        // their own ToString calls; ReasonCodeDate uses the
                                        // date-only format.
                                        myXmlTextWriter.WriteStartElement("ReasonCode");
                                        myXmlTextWriter.WriteAttributeString("Value", ReasonCode.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ReasonCodeDate != this.ReasonCodeDate)
                                    {
                                        myXmlTextWriter.WriteStartElement("ReasonCodeDate");
                                        myXmlTextWriter.WriteAttributeString("Value", ReasonCodeDate.ToString("yyyy-MM-dd", czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ResponsibilityCode != this.ResponsibilityCode)
                                    {
                                        myXmlTextWriter.WriteStartElement("ResponsibilityCode");
                                        myXmlTextWriter.WriteAttributeString("Value", ResponsibilityCode.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.RefOrderNum != this.RefOrderNum)
                                    {
                                        myXmlTextWriter.WriteStartElement("RefOrderNum");
                                        myXmlTextWriter.WriteAttributeString("Value", RefOrderNum.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.RefItemNum != this.RefItemNum)
                                    {
                                        myXmlTextWriter.WriteStartElement("RefItemNum");
                                        myXmlTextWriter.WriteAttributeString("Value", RefItemNum.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.RefSpacerNum != this.RefSpacerNum)
                                    {
                                        myXmlTextWriter.WriteStartElement("RefSpacerNum");
                                        myXmlTextWriter.WriteAttributeString("Value", RefSpacerNum.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.RefSequenceNum != this.RefSequenceNum)
                                    {
                                        myXmlTextWriter.WriteStartElement("RefSequenceNum");
                                        myXmlTextWriter.WriteAttributeString("Value", RefSequenceNum.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }


                                    //Pricing cache items
                                    if (forHashing || SerializeEmptyFields || Math.Abs(oCompareLineItem.CachedCustomerExtendedPrice - this.CachedCustomerExtendedPrice) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("CachedCustomerExtendedPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", CachedCustomerExtendedPrice.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (forHashing || SerializeEmptyFields || Math.Abs(oCompareLineItem.CachedCustomerPrice - this.CachedCustomerPrice) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("CachedCustomerPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", CachedCustomerPrice.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (forHashing || SerializeEmptyFields || Math.Abs(oCompareLineItem.CachedCustomerListPrice - this.CachedCustomerListPrice) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("CachedCustomerListPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", CachedCustomerListPrice.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (forHashing || SerializeEmptyFields || Math.Abs(oCompareLineItem.CachedDealerQuotePrice - this.CachedDealerQuotePrice) >= float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("CachedDealerQuotePrice");
                                        myXmlTextWriter.WriteAttributeString("Value", CachedDealerQuotePrice.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    //End pricing cache items

                                    if (SerializeEmptyFields || oCompareLineItem.m_bSpecialOrderApprovalSaved != m_bSpecialOrderApprovalSaved)
                                    {
                                        myXmlTextWriter.WriteStartElement("specialorderapprovalsaved");
                                        myXmlTextWriter.WriteAttributeString("Value", m_bSpecialOrderApprovalSaved.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.m_bOnceApprovedSpecialOrder != m_bOnceApprovedSpecialOrder)
                                    {
                                        myXmlTextWriter.WriteStartElement("OnceApprovedSpecialOrder");
                                        myXmlTextWriter.WriteAttributeString("Value", m_bOnceApprovedSpecialOrder.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || (oCompareLineItem.ManufacturingNotRequired != ManufacturingNotRequired))
                                    {
                                        // Both flags are written as "True" or "False".
                                        myXmlTextWriter.WriteStartElement("ManufacturingNotRequired");
                                        myXmlTextWriter.WriteAttributeString("Value", ManufacturingNotRequired.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || (oCompareLineItem.HasPKCustomSetupCharge != HasPKCustomSetupCharge))
                                    {
                                        myXmlTextWriter.WriteStartElement("HasPKCustomSetupCharge");
                                        myXmlTextWriter.WriteAttributeString("Value", HasPKCustomSetupCharge.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    
                                    // Touch times, warranties, installation charges, retentions
                                    // and held items each supply a ready-made XML string that is
                                    // inserted raw.
                                    if (SerializeEmptyFields || TouchTimes.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("TouchTimes");
                                        myXmlTextWriter.WriteRaw(TouchTimes.GetSerialization());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    
                                    if (SerializeEmptyFields || Warranties.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("Warranties");
                                        myXmlTextWriter.WriteRaw(Warranties.GetSerialization());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.UseLinealFeet != this.UseLinealFeet)
                                    {
                                        myXmlTextWriter.WriteStartElement("UseLinealFeet");
                                        myXmlTextWriter.WriteAttributeString("Value", this.UseLinealFeet.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.UserContext != this.UserContext)
                                    {
                                        myXmlTextWriter.WriteStartElement("UserContext");
                                        // The cast stores the numeric enum value.
                                        myXmlTextWriter.WriteAttributeString("Value", ((int)this.UserContext).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || InstallationCharges.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("InstallationCharges");
                                        myXmlTextWriter.WriteRaw(InstallationCharges.GetSerialization());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.LockType != this.LockType)
                                    {
                                        myXmlTextWriter.WriteStartElement("LockType");
                                        // Stored as the numeric lock type.
                                        myXmlTextWriter.WriteAttributeString("Value", ((int)this.LockType).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.WorkOrderPricingAdjusted != this.WorkOrderPricingAdjusted)
                                    {
                                        // Written as "True" or "False", like the other flags down
                                        // to IndependentCustomerPrice.
                                        myXmlTextWriter.WriteStartElement("WorkOrderPricingAdjusted");
                                        myXmlTextWriter.WriteAttributeString("Value", this.WorkOrderPricingAdjusted.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ProductCodeLocked != this.ProductCodeLocked)
                                    {
                                        myXmlTextWriter.WriteStartElement("ProductCodeLocked");
                                        myXmlTextWriter.WriteAttributeString("Value", this.ProductCodeLocked.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.HiddenLine != this.HiddenLine)
                                    {
                                        myXmlTextWriter.WriteStartElement("HiddenLine");
                                        myXmlTextWriter.WriteAttributeString("Value", this.HiddenLine.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.IndependentCustomerPrice != this.IndependentCustomerPrice)
                                    {
                                        myXmlTextWriter.WriteStartElement("IndependentCustomerPrice");
                                        myXmlTextWriter.WriteAttributeString("Value", this.IndependentCustomerPrice.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || m_lRetentions.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("Retentions");
                                        myXmlTextWriter.WriteRaw(m_lRetentions.GetSerialization());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || m_lHeldItems.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("HeldItems");
                                        myXmlTextWriter.WriteRaw(m_lHeldItems.GetSerialization());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Tax1ClientsTaxCodeID != this.Tax1ClientsTaxCodeID)
                                    {
                                        // The four tax code ids are written through their own
                                        // ToString calls.
                                        myXmlTextWriter.WriteStartElement("Tax1ClientsTaxCodeID");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax1ClientsTaxCodeID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Tax2ClientsTaxCodeID != this.Tax2ClientsTaxCodeID)
                                    {
                                        myXmlTextWriter.WriteStartElement("Tax2ClientsTaxCodeID");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax2ClientsTaxCodeID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Tax3ClientsTaxCodeID != this.Tax3ClientsTaxCodeID)
                                    {
                                        myXmlTextWriter.WriteStartElement("Tax3ClientsTaxCodeID");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax3ClientsTaxCodeID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Tax4ClientsTaxCodeID != this.Tax4ClientsTaxCodeID)
                                    {
                                        myXmlTextWriter.WriteStartElement("Tax4ClientsTaxCodeID");
                                        myXmlTextWriter.WriteAttributeString("Value", Tax4ClientsTaxCodeID.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.Invoiceable != this.Invoiceable)
                                    {
                                        // Invoiceable and the print-suppress flag are written as
                                        // "True" or "False".
                                        myXmlTextWriter.WriteStartElement("Invoiceable");
                                        myXmlTextWriter.WriteAttributeString("Value", Invoiceable.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    if (SerializeEmptyFields || oCompareLineItem.PrintSuppressFlag != this.PrintSuppressFlag)
                                    {
                                        myXmlTextWriter.WriteStartElement("PrintSuppressFlag");
                                        myXmlTextWriter.WriteAttributeString("Value", PrintSuppressFlag.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                    // Strict > test with invariant formatting.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.ContractAdjustedQuantity - this.ContractAdjustedQuantity) > float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("ContractAdjustedQuantity");
                                        myXmlTextWriter.WriteAttributeString("Value", ContractAdjustedQuantity.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Each discount writes itself as a TwoStepCompanyDiscount
                                    // element. The != test on the collections decides whether the
                                    // block is written at all.
                                    if (SerializeEmptyFields || oCompareLineItem.TwoStepCompanyDiscounts != this.TwoStepCompanyDiscounts)
                                    {
                                        myXmlTextWriter.WriteStartElement("TwoStepCompanyDiscounts");

                                        foreach (clsNameValueVisible discount in this.TwoStepCompanyDiscounts)
                                        {
                                            discount.WriteSerialization("TwoStepCompanyDiscount", myXmlTextWriter, false);
                                        }

                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PKPreFinished != this.PKPreFinished)
                                    {
                                        // Written through ToString.
                                        myXmlTextWriter.WriteStartElement("PKPreFinished");
                                        myXmlTextWriter.WriteAttributeString("Value", PKPreFinished.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PackageNumber != this.PackageNumber)
                                    {
                                        // PackageNumber and PackageName go through ToString, so
                                        // PackageName must not be null when written.
                                        myXmlTextWriter.WriteStartElement("PackageNumber");
                                        myXmlTextWriter.WriteAttributeString("Value", this.PackageNumber.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PackageName != this.PackageName)
                                    {
                                        myXmlTextWriter.WriteStartElement("PackageName");
                                        myXmlTextWriter.WriteAttributeString("Value", this.PackageName.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SentToBackendSystem != this.SentToBackendSystem)
                                    {
                                        myXmlTextWriter.WriteStartElement("SentToBackendSystem");
                                        // Stored as 1 or 0.
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.SentToBackendSystem).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.EDIString != this.EDIString)
                                    {
                                        myXmlTextWriter.WriteStartElement("EDIString");
                                        // Null and empty both become an explicit empty Value
                                        // attribute.
                                        if(!string.IsNullOrEmpty(EDIString))
                                            myXmlTextWriter.WriteAttributeString("Value", EDIString);
                                        else
                                            myXmlTextWriter.WriteAttributeString("Value", string.Empty);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || AppliedPromotions.Count > 0)
                                    {
                                        myXmlTextWriter.WriteStartElement("AppliedPromotions");
                                        // Written by the promotion collection's own serializer.
                                        AppliedPromotions.GetSerialization(myXmlTextWriter);
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // The frame height and width fields are compared directly,
                                    // with the strict > test.
                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.m_fFrameHeight - this.m_fFrameHeight) > float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("FrameHeight");
                                        myXmlTextWriter.WriteAttributeString("Value", m_fFrameHeight.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || Math.Abs(oCompareLineItem.m_fFrameWidth - this.m_fFrameWidth) > float.Epsilon)
                                    {
                                        myXmlTextWriter.WriteStartElement("FrameWidth");
                                        myXmlTextWriter.WriteAttributeString("Value", m_fFrameWidth.ToString(czDateCulture));
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    //Added PricingComplete as a flag in the data model to mark orders that are successfully priced via the pipeline after the pricer
                                    //call
                                    if (SerializeEmptyFields || (!this.PricingComplete))
                                        myXmlTextWriter.WriteElementString("PricingComplete", this.PricingComplete.ToString());


                                    // Customer promotions are inserted raw, with no wrapper
                                    // element of their own.
                                    if (SerializeEmptyFields || AppliedCustomerPromotions.Count > 0)
                                    {
                                        myXmlTextWriter.WriteRaw(AppliedCustomerPromotions.GetSerialization());
                                    }

                                    // The null check comes first, so a null type is never written,
                                    // even in empty-field mode.
                                    if (this.CatalogItemType != null)
                                    {
                                        if ((SerializeEmptyFields || CatalogItemType.Length > 0))
                                        {
                                            myXmlTextWriter.WriteStartElement("CatalogItemType");
                                            myXmlTextWriter.WriteAttributeString("Value", CatalogItemType.ToString());
                                            myXmlTextWriter.WriteEndElement();
                                        }
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.ExtendedInstallWarranty != this.ExtendedInstallWarranty)
                                    {
                                        // The install-warranty and special-order flags below go
                                        // through their own ToString calls.
                                        myXmlTextWriter.WriteStartElement("ExtendedInstallWarranty");
                                        myXmlTextWriter.WriteAttributeString("Value", ExtendedInstallWarranty.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.PKExtendedInstallWarranty != this.PKExtendedInstallWarranty)
                                    {
                                        myXmlTextWriter.WriteStartElement("PKExtendedInstallWarranty");
                                        myXmlTextWriter.WriteAttributeString("Value", PKExtendedInstallWarranty.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderGlass != this.SpecialOrderGlass)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderGlass");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderGlass.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderWoodType != this.SpecialOrderWoodType)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderWoodType");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderWoodType.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderSize != this.SpecialOrderSize)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderSize");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderSize.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderGrilles != this.SpecialOrderGrilles)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderGrilles");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderGrilles.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderAccessory != this.SpecialOrderAccessory)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderAccessory");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderAccessory.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderOther != this.SpecialOrderOther)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderOther");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderOther.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.SpecialOrderLeadTime != this.SpecialOrderLeadTime)
                                    {
                                        myXmlTextWriter.WriteStartElement("SpecialOrderLeadTime");
                                        myXmlTextWriter.WriteAttributeString("Value", SpecialOrderLeadTime.ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    if (SerializeEmptyFields || oCompareLineItem.CustomerPricingOption != this.CustomerPricingOption)
                                    {
                                        myXmlTextWriter.WriteStartElement("CustomerPricingOption");
                                        // Stored as the numeric value of the pricing option.
                                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(this.CustomerPricingOption).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }

                                    // Closes the lineitem element opened at the start of the
                                    // method.
                                    myXmlTextWriter.WriteEndElement();
        }

        #endregion
    }
}
