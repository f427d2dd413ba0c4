/*
 * Rebuilds a quotation line item from an XML element written by its serializer. LoadSerialization
 * reads two optional attributes on that element, a culture name used for most numeric and date
 * parsing and a flag that selects the short date format, then resets a few fields to defaults. It
 * walks the child elements once, dispatching on each name to parse one field, collection or nested
 * object, while twelve numbered extra fields collect in a local array. That array is published as
 * a new ArrayList through ExtraFields at the end. Most parse errors are not caught, so a bad value
 * stops the load with earlier fields already set.
 */
using System;
using System.Globalization;
using System.IO;
using System.Xml;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Xml.Serialization;

using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.StockUnits;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsLineItem : WELLERIABinarySerialization, IPriceFields, ILeadTimeObject
    {
        /// <summary>
        /// Expects lnode to be the line item element itself, with one child element per stored
        /// value. Apart from the defaults set below, nothing is cleared up front. Fields with no
        /// matching child keep whatever the object already held. Discounts, the pricing, cost and
        /// customer pricing modifiers, LineColors and TwoStepCompanyDiscounts receive Add calls
        /// with no Clear beforehand, so loading twice into the same object adds each entry again.
        /// </summary>
        public void LoadSerialization(XmlNode lnode)
        {
            // These are the accepted layouts for orderdate and specialorderemailsent when
            // NewDateFormat is present: a full time with seconds, or hours and minutes only.
            // ParseExact tries them in order and takes the first that matches the whole string.
            string[] orderDateFormats = new string[]
            {
                "yyyy-MM-dd HH:mm:ss",
                "yyyy-MM-dd HH:mm"
            };
            // Becomes true on the mere presence of a NewDateFormat attribute. Its value is never
            // read, so NewDateFormat="false" still selects strict yyyy-MM-dd parsing for most date
            // elements.
            bool newDateFormat = false;
            // Despite the variable name, this provider becomes whatever culture the CultureInfo
            // attribute names. It is passed to the float, double and most date parses, so the same
            // text can read differently. With a culture that uses a comma as decimal separator,
            // "1,5" parses as 1.5. Under the invariant culture the comma is a group separator and
            // the same text gives 15.
            IFormatProvider invariantCulture = CultureInfo.InvariantCulture;
            // Attributes is null for nodes that are not elements. For such a node this guard skips
            // the culture and format flags and keeps the defaults.
            if (lnode.Attributes != null)
            {
                XmlNode namedItem = lnode.Attributes.GetNamedItem("CultureInfo");
                if (namedItem != null)
                {
                    // A culture name that .NET does not recognise makes this constructor throw,
                    // ending the load before any field is read. The true argument lets the user's
                    // own regional overrides apply when the named culture matches the current
                    // system culture.
                    invariantCulture = new CultureInfo(namedItem.Value, true);
                }
                namedItem = lnode.Attributes.GetNamedItem("NewDateFormat");
                if (namedItem != null)
                {
                    newDateFormat = true;
                }
            }
            // These defaults are applied before the child walk, and each one is overwritten only
            // if its element appears. bMarginPreferencesSet and PricingComplete default to true,
            // so data written without marginpreferencesset or PricingComplete loads as already set
            // and already priced.
            this.bMarginPreferencesSet = true;
            // ClientSKUID and ClientSKUVersion are zeroed here because their cases further down
            // assign only when a Value attribute exists. Without this reset, a reused object would
            // keep the SKU id and version from its previous contents.
            this.ClientSKUID = 0;
            this.ClientSKUVersion = 0;
            this.PricingComplete = true;
            // There is one slot for each element from field1 to field12, with field N held at
            // index N-1. The slots start empty, so the final list always has twelve entries. If
            // only field3 is present with value x, ExtraFields ends up as twelve strings with x at
            // index 2 and empty strings everywhere else.
            string[] extraFieldValues = new string[]
            {
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty,
                string.Empty
            };
            // ChildNodes can include text, whitespace and comment nodes. The element-type check
            // below skips them, so only child elements reach the switch.
            foreach (object obj in lnode.ChildNodes)
            {
                // XmlNodeList enumerates as object, so each entry is cast back to XmlNode before
                // its type and name are read.
                XmlNode xmlNode = (XmlNode)obj;
                if (xmlNode.NodeType == XmlNodeType.Element)
                {
                    string name = xmlNode.Name;
                    // Names are matched exactly and case-sensitively. The stored names mix casings
                    // such as linenumber and CustomerDeliveryDate, so the writer must use the same
                    // spelling for every name. A name with no case falls out of the switch and is
                    // ignored. When an element repeats, a plain field keeps the value from its
                    // last occurrence.
                    switch (name)
                    {
                        case "id":
                            // new Guid throws a FormatException if the attribute text is not in a
                            // recognised GUID layout, which aborts the rest of the load.
                            this.LineItemID = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "LineItemHashCode":
                            // Passes the element's text to the hash-code object the line already
                            // holds instead of creating a new one. A null m_oLineItemHashCode
                            // would therefore throw here.
                            this.m_oLineItemHashCode.LoadSerialization(xmlNode.InnerText);
                            continue;
                        case "OriginalLineItemID":
                            this.OriginalLineItemID = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "BOMXML":
                            // InnerXml keeps the child markup as a string, so the bill of
                            // materials stays as unparsed XML text and is not read into objects
                            // here.
                            this.m_sBOMXML = xmlNode.InnerXml;
                            continue;
                        case "linenumber":
                            // Convert.ToInt32 on a string parses with the current thread culture,
                            // not the CultureInfo attribute. A value outside the int range throws
                            // OverflowException.
                            this.Number = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            // OrigNumber is filled from the iNumber field after the Number setter
                            // has run, so it gets whatever that setter stored rather than the raw
                            // parsed integer. The separate orignumber element fills
                            // SaveToServerOrigNumber and leaves OrigNumber alone.
                            this.OrigNumber = this.iNumber;
                            continue;
                        case "Comment":
                            this.Comment = xmlNode.InnerText;
                            continue;
                        case "CustomerDeliveryDate":
                            // This date always uses the exact yyyy-MM-dd layout, whatever
                            // NewDateFormat says. Text that includes a time part fails with a
                            // FormatException.
                            this.CustomerDeliveryDate = DateTime.ParseExact(xmlNode.InnerText, "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "ponumber":
                            this.PONumber = xmlNode.InnerText;
                            continue;
                        case "cprnumber":
                            this.CPRNumber = xmlNode.InnerText;
                            continue;
                        case "projectname":
                            this.ProjectName = xmlNode.InnerText;
                            continue;
                        case "orignumber":
                            this.SaveToServerOrigNumber = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "UnitDrawingHashCode":
                            this.UnitDrawingHashCode = xmlNode.InnerText;
                            continue;
                        case "UnitDrawingHashCheckDigit":
                            // int.Parse without a provider reads with the current thread culture.
                            // Empty element text throws.
                            this.m_iUnitDrawingHashCheckDigit = int.Parse(xmlNode.InnerText);
                            continue;
                        case "ShowInPOView":
                            // bool.Parse accepts only True or False, in any letter case and with
                            // surrounding whitespace; 1 or 0 throws. Unlike most cases, this value
                            // comes from the element text rather than an attribute.
                            this.ShowInPOView = bool.Parse(xmlNode.InnerText);
                            continue;
                        case "stoptype":
                            // The enum cast accepts any integer, including values with no named
                            // member in StopTypeEnum. No range check happens here.
                            this.StopType = (StopTypeEnum)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "seqid":
                            this.SeqID = int.Parse(xmlNode.InnerText);
                            continue;
                        case "DealerQuotePrice":
                            // This price goes straight into its backing field, so no property
                            // setter runs during the load. The decimal separator follows the
                            // culture chosen from the CultureInfo attribute.
                            this.m_dDealerQuotePrice = double.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CustomerListPriceService":
                            this.m_dCustomerListPriceService = double.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "DealerQuotePriceLocked":
                            // The five Locked flags use bool.Parse, so they need True or False
                            // text. A numeric form such as 1 throws.
                            this.DealerQuotePriceLocked = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "CustomerListPriceLocked":
                            this.CustomerListPriceLocked = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "DealerPriceLocked":
                            this.DealerPriceLocked = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "CustomerPriceLocked":
                            this.CustomerPriceLocked = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ManufacturerPricingLocked":
                            this.ManufacturerPricingLocked = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "CustomerPricingOption":
                            // Convert.ToInt32 followed by an enum cast keeps any integer, even one
                            // that CustomerPricingOptions defines no member for.
                            this.CustomerPricingOption = (CustomerPricingOptions)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderattachmentdata":
                            {
                                string innerText = xmlNode.InnerText;
                                // An empty element leaves SpecialOrderAttachmentData as it was.
                                // Only non-empty text is Base64-decoded, and invalid Base64 throws
                                // a FormatException.
                                if (innerText.Length > 0)
                                {
                                    this.SpecialOrderAttachmentData = Convert.FromBase64String(innerText);
                                }
                                continue;
                            }
                        case "specialorderattachmentdatamulti":
                            {
                                // SelectNodes with a bare name matches only direct children with
                                // that name. The array is sized to the match count, and a child
                                // with empty text leaves its slot null. For example, three
                                // children whose second is empty give the decoded first, then
                                // null, then the decoded third.
                                XmlNodeList xmlNodeList = xmlNode.SelectNodes("specialorderattachmentdata");
                                if (xmlNodeList != null)
                                {
                                    this.SpecialOrderAttachmentDataMulti = new byte[xmlNodeList.Count][];
                                    for (int i = 0; i < xmlNodeList.Count; i++)
                                    {
                                        string innerText = xmlNodeList[i].InnerText;
                                        if (innerText.Length > 0)
                                        {
                                            this.SpecialOrderAttachmentDataMulti[i] = Convert.FromBase64String(innerText);
                                        }
                                    }
                                }
                                continue;
                            }
                        case "specialorderattachmentfilenamemulti":
                            {
                                XmlNodeList xmlNodeList2 = xmlNode.SelectNodes("specialorderattachmentfilename");
                                if (xmlNodeList2 != null)
                                {
                                    // Each filename child fills one slot in document order. An
                                    // empty element gives an empty string, not null, so this array
                                    // has no null entries.
                                    this.SpecialOrderAttachmentFileNameMulti = new string[xmlNodeList2.Count];
                                    for (int j = 0; j < xmlNodeList2.Count; j++)
                                    {
                                        this.SpecialOrderAttachmentFileNameMulti[j] = xmlNodeList2[j].InnerText;
                                    }
                                }
                                continue;
                            }
                        // The element and property here are spelled attachement, while the multi
                        // cases use attachment. The reader matches names exactly, so the writer
                        // must use this same spelling.
                        case "specialorderattachementfilename":
                            this.SpecialOrderAttachementFileName = xmlNode.InnerText;
                            continue;
                        case "leadtime":
                            // LeadTimeStatic converts the stored database form into a lead-time
                            // value. The leadtime and purchasingleadtime elements both go through
                            // this same conversion.
                            this.LeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "purchasingleadtime":
                            this.PurchasingLeadTime = LeadTimeStatic.GetLeadTimeFromDatabaseValue(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "purchasingstatus":
                            // Purchasing status is kept as a plain integer rather than an enum.
                            // Convert.ToInt32 uses the current thread culture.
                            this.PurchasingStatus = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "series":
                            this.Series = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "configurationstatus":
                            // The field eConfigurationStatus is assigned directly. The enum cast
                            // keeps any integer, whether or not it names a member.
                            this.eConfigurationStatus = (ConfigurationStatus)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "LastRepriceDate":
                            // DateTime.Parse without a provider reads with the current thread
                            // culture. Unlike most dates here, neither the CultureInfo attribute
                            // nor NewDateFormat affects this one, so day and month order depends
                            // on the machine running the load.
                            this.m_dtLastRepriceDate = DateTime.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "warehouse":
                            // Warehouse, series, family and the other text values in this area are
                            // taken exactly as they appear in the attribute, with no trimming or
                            // checking.
                            this.sWarehouse = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "marginpreferencesset":
                            // This overrides the true default set before the walk. bool.Parse
                            // needs True or False text.
                            this.bMarginPreferencesSet = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ClientSKU":
                            // A new StockUnitDescription is created for every ClientSKU element,
                            // so a repeated element replaces the earlier one instead of merging
                            // into it.
                            this.ClientSKU = new StockUnitDescription();
                            this.ClientSKU.LoadSerialization(xmlNode);
                            continue;
                        case "family":
                            this.Family = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "unittype":
                            this.UnitType = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "shippingvolume":
                            // Shipping volume, weight and the two DP values are parsed as float
                            // using the chosen culture's decimal separator.
                            this.ShippingVolume = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "category1":
                            this.Category1 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "category2":
                            this.Category2 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "category3":
                            this.Category3 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "category4":
                            this.Category4 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "category5":
                            this.Category5 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "DPPositive":
                            this.DPPositive = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "DPNegative":
                            this.DPNegative = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "IntegrationID":
                            this.IntegrationID = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "Weight":
                            this.Weight = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "SendToManufacturing":
                            this.SendToManufacturing = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "shippingmethodid":
                            // The shipping method and zone identifiers use new Guid, which throws
                            // on text that is not a GUID.
                            this.gShippingMethodID = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "shippingzoneid":
                            this.gShippingZoneID = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "rushorder":
                            // Convert.ToBoolean on a string behaves like bool.Parse: it accepts
                            // only True or False, and numeric flags throw.
                            this.bRushOrder = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "canceled":
                            // The canceled field is written directly, cast from the stored integer
                            // without a range check.
                            this.canceled = (CanceledStatus)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "VendorIndependentCanceled":
                            this.VendorIndependentCanceled = (CanceledStatus)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "manufacturingstatus":
                            // Manufacturing status is a plain integer, like purchasing status.
                            this.ManufacturingStatus = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "expectedreleasetomanufacturingdate":
                            {
                                string firstAttributeValue = base.GetFirstAttributeValue(xmlNode);
                                // With NewDateFormat, the value must be exactly yyyy-MM-dd with no
                                // time. Otherwise Convert.ToDateTime parses flexibly with the
                                // chosen culture, which accepts a time part and uses that
                                // culture's day and month order. The same two-way split is used
                                // for the released, start-by, expected purchase, purchase, ship,
                                // last modified and last revision dates below.
                                if (newDateFormat)
                                {
                                    this.ExpectedReleaseToManufacturingDate = DateTime.ParseExact(firstAttributeValue, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.ExpectedReleaseToManufacturingDate = Convert.ToDateTime(firstAttributeValue, invariantCulture);
                                }
                                continue;
                            }
                        case "releasedtomanufacturingdate":
                            {
                                string firstAttributeValue2 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.ReleasedToManufacturingDate = DateTime.ParseExact(firstAttributeValue2, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.ReleasedToManufacturingDate = Convert.ToDateTime(firstAttributeValue2, invariantCulture);
                                }
                                continue;
                            }
                        case "startbydate":
                            {
                                string firstAttributeValue3 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.StartByDate = DateTime.ParseExact(firstAttributeValue3, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.StartByDate = Convert.ToDateTime(firstAttributeValue3, invariantCulture);
                                }
                                continue;
                            }
                        case "expectedpurchasedate":
                            {
                                string firstAttributeValue4 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.ExpectedPurchaseDate = DateTime.ParseExact(firstAttributeValue4, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.ExpectedPurchaseDate = Convert.ToDateTime(firstAttributeValue4, invariantCulture);
                                }
                                continue;
                            }
                        case "purchasedate":
                            {
                                string firstAttributeValue5 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.PurchaseDate = DateTime.ParseExact(firstAttributeValue5, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.PurchaseDate = Convert.ToDateTime(firstAttributeValue5, invariantCulture);
                                }
                                continue;
                            }
                        case "shipdate":
                            {
                                string firstAttributeValue6 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.ShipDate = DateTime.ParseExact(firstAttributeValue6, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.ShipDate = Convert.ToDateTime(firstAttributeValue6, invariantCulture);
                                }
                                continue;
                            }
                        case "dateinvoiced":
                            // The invoice and ship timestamps always use the exact layout with
                            // seconds, independent of NewDateFormat. A value without its seconds,
                            // or one that has only a date, throws.
                            this.DateInvoiced = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd HH:mm:ss", invariantCulture);
                            continue;
                        case "dateshipped":
                            this.DateShipped = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd HH:mm:ss", invariantCulture);
                            continue;
                        case "lastmodified":
                            {
                                string firstAttributeValue7 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.LastModified = DateTime.ParseExact(firstAttributeValue7, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.LastModified = Convert.ToDateTime(firstAttributeValue7, invariantCulture);
                                }
                                continue;
                            }
                        case "orderdate":
                            {
                                string firstAttributeValue8 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    // Both orderDateFormats layouts are tried first. If neither
                                    // matches, or anything else throws, the catch falls back to
                                    // the flexible culture parse, so a date-only value still loads
                                    // with a midnight time. Only a value that the flexible parse
                                    // also rejects escapes as an exception.
                                    try
                                    {
                                        this.OrderDate = DateTime.ParseExact(firstAttributeValue8, orderDateFormats, invariantCulture, DateTimeStyles.None);
                                    }
                                    catch
                                    {
                                        this.OrderDate = Convert.ToDateTime(firstAttributeValue8, invariantCulture);
                                    }
                                }
                                else
                                {
                                    this.OrderDate = Convert.ToDateTime(firstAttributeValue8, invariantCulture);
                                }
                                continue;
                            }
                        case "IsPKGenerated":
                            // IsPKGenerated is read from the element text with bool.Parse, not
                            // from an attribute.
                            this.IsPKGenerated = bool.Parse(xmlNode.InnerText);
                            continue;
                        case "LastRevisionDate":
                            {
                                string firstAttributeValue9 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.LastRevisionDate = DateTime.ParseExact(firstAttributeValue9, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.LastRevisionDate = Convert.ToDateTime(firstAttributeValue9, invariantCulture);
                                }
                                continue;
                            }
                        case "AssemblyType":
                            // AssemblyType is cast from an integer with no check that the value
                            // names a member.
                            this.AssemblyType = (AssemblyTypes)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "limitations":
                            this.Limitations = xmlNode.InnerText;
                            continue;
                        case "limitationscomp":
                            // The check trims before testing the length, so a whitespace-only
                            // element is skipped. The decode itself uses the untrimmed text, which
                            // Convert.FromBase64String accepts because it ignores whitespace
                            // characters.
                            if (xmlNode.InnerText.Trim().Length > 0)
                            {
                                this.LimitationsNative = Convert.FromBase64String(xmlNode.InnerText);
                            }
                            continue;
                        case "lineitemname":
                            this.LineItemName = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "lineitemorder":
                            // LineItemOrder is a plain integer. Nothing here checks it against
                            // other lines or looks for duplicates.
                            this.LineItemOrder = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "description":
                            this.Description = xmlNode.InnerText;
                            continue;
                        case "productcode":
                            this.ProductCode = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "categorycode":
                            this.CategoryCode = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "configuratorid":
                            // ConfiguratorID requires GUID text, and ConfiguratorType on the next
                            // case is a cast integer.
                            this.ConfiguratorID = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "configuratortype":
                            this.ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderchangesdocument":
                            this.SpecialOrderChangesDocument = xmlNode.InnerText;
                            continue;
                        case "SpecialOrderChangesInternalNotes":
                            this.SpecialOrderChangesInternalNotes = xmlNode.InnerText;
                            continue;
                        case "specialorderunit":
                            // The special order flags use bool.Parse and require True or False
                            // text.
                            this.SpecialOrderUnit = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderapproval":
                            this.SpecialOrderApproval = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderexpiredate":
                            {
                                string firstAttributeValue10 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.SpecialOrderExpireDate = DateTime.ParseExact(firstAttributeValue10, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    // Without NewDateFormat, the special order dates use
                                    // DateTime.Parse with the chosen culture. This accepts the
                                    // same flexible forms as the Convert.ToDateTime calls
                                    // elsewhere.
                                    this.SpecialOrderExpireDate = DateTime.Parse(firstAttributeValue10, invariantCulture);
                                }
                                continue;
                            }
                        case "specialorderdate":
                            {
                                string firstAttributeValue11 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.SpecialOrderDate = DateTime.ParseExact(firstAttributeValue11, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.SpecialOrderDate = DateTime.Parse(firstAttributeValue11, invariantCulture);
                                }
                                continue;
                            }
                        case "specialorderchangesnotapproved":
                            this.SpecialOrderChangesNotApproved = xmlNode.InnerText;
                            continue;
                        case "specialorderemailsent":
                            {
                                string firstAttributeValue12 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    // Unlike orderdate, there is no fallback here. With
                                    // NewDateFormat set, a value that matches neither layout, such
                                    // as a bare date, throws and ends the load.
                                    this.SpecialOrderEmailSent = DateTime.ParseExact(firstAttributeValue12, orderDateFormats, invariantCulture, DateTimeStyles.None);
                                }
                                else
                                {
                                    this.SpecialOrderEmailSent = DateTime.Parse(firstAttributeValue12, invariantCulture);
                                }
                                continue;
                            }
                        case "specialorderopened":
                            this.SpecialOrderOpened = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialunitdrawingset":
                            this.SpecialUnitDrawingSet = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialordercancopy":
                            this.SpecialOrderCanCopy = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderbom":
                            this.SpecialOrderBOM = xmlNode.InnerText;
                            continue;
                        case "specialorderrouting":
                            this.SpecialOrderRouting = xmlNode.InnerText;
                            continue;
                        case "specialorderintegrationdata":
                            this.SpecialOrderIntegrationData = xmlNode.InnerText;
                            continue;
                        case "specialorderapprovaldate":
                            {
                                string firstAttributeValue13 = base.GetFirstAttributeValue(xmlNode);
                                if (newDateFormat)
                                {
                                    this.SpecialOrderApprovalDate = DateTime.ParseExact(firstAttributeValue13, "yyyy-MM-dd", invariantCulture);
                                }
                                else
                                {
                                    this.SpecialOrderApprovalDate = DateTime.Parse(firstAttributeValue13, invariantCulture);
                                }
                                continue;
                            }
                        case "specialorderstatus":
                            // The lower-case specialOrderStatus field is written directly, so any
                            // logic in a matching property does not run.
                            this.specialOrderStatus = (SpecialOrderStatus)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderstatusid":
                            // SpecialOrderStatusID is an integer kept apart from the
                            // specialorderstatus enum above, and specialorderstatusidoriginal
                            // loads a third value. None of them are checked against each other.
                            this.SpecialOrderStatusID = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderworkstatus":
                            this.SpecialOrderWorkStatus = (SpecialOrderWorkStatuses)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderschedulingtype":
                            this.SpecialOrderSchedulingType = (SpecialOrderSchedulingTypes)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderquantityreapproval":
                            this.SpecialOrderQuantityReapproval = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderextrafieldsxml":
                            // The special order extra fields are stored as raw attribute text and
                            // are not parsed here.
                            this.SpecialOrderExtraFieldsXml = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "pknotes":
                            this.PKNotes = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "specialorderprocesscomplete":
                            this.SpecialOrderProcessComplete = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialorderstatusidoriginal":
                            this.SpecialOrderStatusIDOriginal = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "specialordercustomfield1":
                            // specialordercustomfield1 is all lower case while
                            // SpecialOrderCustomField2 is mixed case. Both spellings must match
                            // the writer exactly.
                            this.SpecialOrderCustomField1 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "SpecialOrderCustomField2":
                            this.SpecialOrderCustomField2 = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "specialunitpricingset":
                            this.SpecialUnitPricingSet = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "twostepmarkupamt":
                            // The two-step markup amount and percentage are floats read with the
                            // chosen culture. The percentage is stored as given, not divided by
                            // 100.
                            this.TwoStepMarkupAmt = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "twostepmarkuppct":
                            this.TwoStepMarkupPct = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "tax1":
                            // Each tax amount from tax1 to tax4 is a double parsed on its own. The
                            // frozen flags for tax3 and tax4 are loaded from separate elements.
                            this.Tax1 = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "tax2":
                            this.Tax2 = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "manufacturerfreight":
                            // This value is parsed as a double and then narrowed to float, so
                            // digits beyond float precision are rounded away. The dealer freight,
                            // misc and handling values below parse straight to float.
                            this.ManufacturerFreight = (float)Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "tax3":
                            this.Tax3 = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "tax4":
                            this.Tax4 = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "Tax3Frozen":
                            this.Tax3Frozen = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "Tax4Frozen":
                            this.Tax4Frozen = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "dealerfreight":
                            this.DealerFreight = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealermisc":
                            this.DealerMisc = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealerhandling":
                            this.DealerHandling = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealerfreighttaxable":
                            // The taxable settings for freight, misc and handling are stored as
                            // TaxCalculationTypes integers and cast without validation.
                            this.DealerFreightTaxable = (TaxCalculationTypes)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "dealermisctaxable":
                            this.DealerMiscTaxable = (TaxCalculationTypes)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "dealerhandlingtaxable":
                            this.DealerHandlingTaxable = (TaxCalculationTypes)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "laborbucketamt":
                            this.LaborBucketAmt = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "laborbucketpct":
                            this.LaborBucketPct = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "labortaxable":
                            this.LaborTaxable = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "freightpct":
                            this.FreightPct = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "freighttaxable":
                            this.FreightTaxable = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "updateline":
                            // updateline and calculateprice are plain True or False flags read
                            // through Convert.ToBoolean.
                            this.UpdateLine = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "calculateprice":
                            this.CalculatePrice = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "OverrideDealerPrice":
                            this.OverrideDealerPrice = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "OverrideDealerDiscount":
                            this.OverrideDealerDiscount = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "OverrideCustomerPrice":
                            this.OverrideCustomerPrice = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "IsRemake":
                            this.IsRemake = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "OriginalOrderNumber":
                            this.OriginalOrderNumber = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "ZeroPrice":
                            this.ZeroPrice = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "integrationdata":
                            // Integration data has been saved in three shapes. In the first, the
                            // inner wrapper is escaped as text, &lt;integrationdata&gt;. In the
                            // second, the wrapper element is nested inside itself. In the third,
                            // the element holds its data directly. The StartsWith checks compare
                            // raw OuterXml, so a single attribute or a space inside the opening
                            // tag sends the value to the last branch.
                            if (xmlNode.OuterXml.StartsWith("<integrationdata>&lt;integrationdata&gt;"))
                            {
                                // InnerXml escapes the text content again, so the value still
                                // begins with the escaped wrapper. Because it contains no real
                                // opening tag, it is wrapped in one. Escaped content that ends
                                // with its escaped closing tag therefore becomes a real opening
                                // tag, then the escaped text, then a real closing tag.
                                this.IntegrationData = xmlNode.InnerXml;
                                if (this.IntegrationData.IndexOf("<integrationdata>") == -1)
                                {
                                    this.IntegrationData = "<integrationdata>" + this.IntegrationData + "</integrationdata>";
                                }
                            }
                            else if (xmlNode.OuterXml.StartsWith("<integrationdata><integrationdata>"))
                            {
                                string innerXml = xmlNode.InnerXml;
                                // Every literal opening and closing wrapper tag is removed at any
                                // depth, leaving only the payload. For the nested form around a
                                // payload element x, InnerXml is the inner wrapper around x, and
                                // after both replacements only the markup of x remains.
                                innerXml = innerXml.Replace("<integrationdata>", "");
                                innerXml = innerXml.Replace("</integrationdata>", "");
                                this.IntegrationData = innerXml;
                                // If the payload inside the nested wrapper was itself escaped, the
                                // escaped wrapper tags are turned back into real ones and the
                                // string is parsed; InnerText then decodes the remaining entities.
                                // An escaped &lt;x/&gt; inside escaped wrapper tags thus ends up
                                // as a real wrapper around a real x element. LoadXml throws an
                                // XmlException if the rebuilt text is not well formed.
                                if (this.IntegrationData.StartsWith("&lt;integrationdata&gt;"))
                                {
                                    this.IntegrationData = this.IntegrationData.Replace("&lt;integrationdata&gt;", "<integrationdata>");
                                    this.IntegrationData = this.IntegrationData.Replace("&lt;/integrationdata&gt;", "</integrationdata>");
                                    XmlDocument xmlDocument = new XmlDocument();
                                    xmlDocument.LoadXml(this.IntegrationData);
                                    this.IntegrationData = "<integrationdata>" + xmlDocument.DocumentElement.InnerText + "</integrationdata>";
                                }
                                // The payload is wrapped only when no real wrapper is present yet,
                                // so the decoded path above, which has already added one, is not
                                // wrapped twice.
                                if (this.IntegrationData.IndexOf("<integrationdata>") == -1)
                                {
                                    this.IntegrationData = "<integrationdata>" + this.IntegrationData + "</integrationdata>";
                                }
                            }
                            else
                            {
                                // The whole element is kept as the value, including its wrapper
                                // tag and any attributes.
                                this.IntegrationData = xmlNode.OuterXml;
                            }
                            // Clears data that holds only an empty wrapper. The search runs on
                            // lower-cased text and must find the self-closing form after position
                            // 0, which catches a nested empty wrapper. A wrapper around an empty
                            // self-closing wrapper goes to the last branch and contains the empty
                            // form at index 17. A bare self-closing element matches the second
                            // test exactly.
                            if (this.IntegrationData.ToLower().IndexOf("<integrationdata />") > 0 || this.IntegrationData == "<integrationdata />" || this.IntegrationData == "<integrationdata>&lt;integrationdata&gt;")
                            {
                                this.IntegrationData = "";
                                continue;
                            }
                            continue;
                        case "extradatacomp":
                            if (xmlNode.InnerText.Trim().Length > 0)
                            {
                                // The Base64 text is decoded only when something other than
                                // whitespace is present. An empty element keeps any earlier
                                // ExtraDataNative.
                                this.ExtraDataNative = Convert.FromBase64String(xmlNode.InnerText);
                            }
                            continue;
                        case "extradata":
                            // OuterXml keeps the extradata element itself around its content.
                            this.ExtraData = xmlNode.OuterXml;
                            continue;
                        case "room":
                            this.Room = xmlNode.InnerText;
                            continue;
                        case "quantity":
                            // Quantity and LineItemQuantity are floats parsed with the chosen
                            // culture. Neither is checked for zero or negative values here.
                            this.Quantity = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "lineitemquantity":
                            this.LineItemQuantity = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "quantitycanhavedecimal":
                            this.QuantityCanHaveDecimal = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "MarkupPctSetByConfigurator":
                            this.MarkupPctSetByConfigurator = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "markuppct":
                            // Markup percentages and amounts are doubles using the chosen
                            // culture's decimal separator. No relation between a percentage and
                            // its amount is enforced while loading.
                            this.MarkupPct = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "markupamt":
                            this.MarkupAmt = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealermarkuppct":
                            this.DealerMarkupPct = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealermarkupamt":
                            this.DealerMarkupAmt = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "freightcharge":
                            this.FreightCharge = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "listprice":
                            // All price fields from here on are stored exactly as saved. This
                            // method does not recompute extended prices from the unit price and
                            // quantity, so saved totals are kept as written.
                            this.ListPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "originallistprice":
                            this.OriginalListPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "originaldealerprice":
                            this.OriginalDealerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "overriddendealerprice":
                            this.OverriddenDealerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "applydisctooverriddendealerprice":
                            this.ApplyDiscToOverriddenDealerPrice = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "originalmanufacturerprice":
                            this.OriginalManufacturerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "manufacturercost":
                            this.ManufacturerCost = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "manufacturerextendedcost":
                            this.ManufacturerExtendedCost = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealerprice":
                            this.DealerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "dealerextendedprice":
                            this.DealerExtendedPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "twostepprice":
                            this.TwoStepPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CustomerListPrice":
                            // The customer list price and discountable amount are written to their
                            // backing fields directly.
                            this.m_dCustomerListPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CustomerDiscountableAmount":
                            this.m_dCustomerDiscountableAmount = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "startquotedate":
                            // The start and stop quote, order and ship dates use exact yyyy-MM-dd
                            // regardless of NewDateFormat. The one exception is stopshipdate
                            // below, which uses the flexible culture parse.
                            this.m_dtStartQuoteDate = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "startorderdate":
                            this.m_dtStartOrderDate = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "startshipdate":
                            this.m_dtStartShipDate = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "stopquotedate":
                            this.m_dtStopQuoteDate = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "stoporderdate":
                            this.m_dtStopOrderDate = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "stopshipdate":
                            // stopshipdate is the only one of these six dates that uses
                            // Convert.ToDateTime, so it accepts a time part or any other layout
                            // the culture recognises.
                            this.m_dtStopShipDate = Convert.ToDateTime(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "descriptionxml":
                            this.m_sDescriptionXML = xmlNode.InnerXml;
                            continue;
                        case "Backordered":
                            // The backorder flag is written to m_isBackordered directly with
                            // bool.Parse.
                            this.m_isBackordered = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "twostepextendedprice":
                            this.TwoStepExtendedPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "customerextendedprice":
                            this.CustomerExtendedPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "customerprice":
                            this.CustomerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "originalcustomerprice":
                            this.OriginalCustomerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "manufacturerprice":
                            this.ManufacturerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "manufacturerextendedprice":
                            this.ManufacturerExtendedPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "packingcharge":
                            this.PackingCharge = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "productionstatus":
                            this.productionStatus = (ProductionStatus)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "TouchQuote":
                            // This loads into the TouchQuote object the line item already holds.
                            // Unlike ClientSKU, no new instance is created, so a null TouchQuote
                            // would throw here.
                            this.TouchQuote.LoadSerialization(xmlNode);
                            continue;
                        case "TaskID":
                            // TaskID needs a whole integer in the current thread culture.
                            this.TaskID = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "deleted":
                            {
                                bool deleted;
                                // TryParse sets deleted to false when the text is missing or is
                                // not True or False, and its result is ignored. A bad value
                                // therefore marks the line as not deleted instead of stopping the
                                // load.
                                bool.TryParse(base.GetFirstAttributeValue(xmlNode), out deleted);
                                this.Deleted = deleted;
                                continue;
                            }
                        case "jambdepth":
                            // JambDepth is a float read with the chosen culture. jambdepthtext
                            // below keeps a separate text form that is not compared with it.
                            this.JambDepth = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "PKGeneratedLineID":
                            this.PKGeneratedLineID = xmlNode.InnerText;
                            continue;
                        case "ManufacturingBranchID":
                            // The branch identifiers come from the element text rather than an
                            // attribute. new Guid throws on empty or malformed text.
                            this.ManufacturingBranchID = new Guid(xmlNode.InnerText);
                            continue;
                        case "ShippingBranchID":
                            this.ShippingBranchID = new Guid(xmlNode.InnerText);
                            continue;
                        case "jambdepthtext":
                            this.JambDepthText = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "Taxable":
                            // These flags are stored as integers, so any non-zero number reads as
                            // true: 1 and 2 both give true, and 0 gives false. Text such as True
                            // throws a FormatException from int.Parse.
                            this.CustomerIsTaxable = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "DealerIsTaxable":
                            this.DealerIsTaxable = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "DealerTaxableLocked":
                            this.DealerTaxableLocked = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "CustomerTaxableLocked":
                            this.CustomerTaxableLocked = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "Discountable":
                            this.Discountable = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "Commissionable":
                            this.Commissionable = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "PreFinished":
                            this.PreFinished = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "RoughOpeningWidth":
                            // Rough opening width and height are floats read with the chosen
                            // culture.
                            this.RoughOpeningWidth = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "RoughOpeningHeight":
                            this.RoughOpeningHeight = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CreatedByInternalUser":
                            this.CreatedByInternalUser = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "IsManagedAccessory":
                            this.IsManagedAccessory = (int.Parse(base.GetFirstAttributeValue(xmlNode)) != 0);
                            continue;
                        case "ManagedAccessoryCode":
                            this.ManagedAccessoryCode = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "ManagedAccessoryCodeList":
                            // This list is cleared first, so it is replaced rather than appended
                            // to. Every child node is passed to GetFirstAttributeValue, whatever
                            // its node type.
                            this.ManagedAccessoryCodeList.Clear();
                            foreach (object obj2 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode2 = (XmlNode)obj2;
                                this.ManagedAccessoryCodeList.Add(base.GetFirstAttributeValue(xmlNode2));
                            }
                            continue;
                        case "ManagedAccessoryInformationList":
                            // The list is cleared and rebuilt. Each child node becomes a new
                            // LineItemManagedAccessoryInformation that loads itself from that
                            // node.
                            this.ManagedAccessoryInformationList.Clear();
                            foreach (object obj3 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode3 = (XmlNode)obj3;
                                LineItemManagedAccessoryInformation lineItemManagedAccessoryInformation = new LineItemManagedAccessoryInformation();
                                lineItemManagedAccessoryInformation.LoadSerialization(xmlNode3);
                                this.ManagedAccessoryInformationList.Add(lineItemManagedAccessoryInformation);
                            }
                            continue;
                        case "PackageSeparate":
                            // PackageSeparate and LockOutServiceFlag are written straight to their
                            // fields.
                            this.m_bPackageSeparate = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "LockOutServiceFlag":
                            this.m_bLockOutServiceFlag = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "NeedsCustomColor":
                            {
                                string firstAttributeValue14 = base.GetFirstAttributeValue(xmlNode);
                                // An empty attribute value leaves NeedsCustomColor as it was.
                                // Otherwise the integer rule applies, and any non-zero number
                                // means true.
                                if (firstAttributeValue14 != string.Empty)
                                {
                                    this.NeedsCustomColor = (int.Parse(firstAttributeValue14) != 0);
                                }
                                continue;
                            }
                        case "CustomColorType":
                            this.CustomColorType = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "ColorCodeData":
                            // Every element child is passed to the same CustomColor object in
                            // document order, so with several children each later one is applied
                            // after the earlier ones.
                            foreach (object obj4 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode4 = (XmlNode)obj4;
                                if (xmlNode4.NodeType == XmlNodeType.Element)
                                {
                                    this.CustomColor.LoadSerialization(xmlNode4);
                                }
                            }
                            continue;
                        case "CanHaveServiceCharge":
                            this.CanHaveServiceCharge = bool.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "LineLevel":
                            // LineLevel is a plain integer. Nothing here relates it to the
                            // Children element.
                            this.LineLevel = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "GLCode":
                            this.GLCode = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "RestockPct":
                            this.RestockPct = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "SourceLineItem":
                            this.SourceLineItem = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "BackorderSource":
                            this.BackorderSource = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "Installable":
                            // Installable is cast from the stored integer. The enum type and the
                            // property share the name Installable.
                            this.Installable = (Installable)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "OSMCount":
                            this.OSMCount = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "InstallationCharge":
                            this.InstallationCharge = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "IsDoor":
                            this.IsDoor = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "IsScreen":
                            this.IsScreen = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "DelayedReleaseStatus":
                            this.DelayedReleaseStatus = (DelayedReleaseStatus)Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "field1":
                            // Extra fields are only staged in the local array here. ExtraFields is
                            // assigned after the walk ends.
                            extraFieldValues[0] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field2":
                            extraFieldValues[1] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field3":
                            extraFieldValues[2] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field4":
                            extraFieldValues[3] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field5":
                            extraFieldValues[4] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field6":
                            extraFieldValues[5] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field7":
                            extraFieldValues[6] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field8":
                            extraFieldValues[7] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field9":
                            extraFieldValues[8] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field10":
                            extraFieldValues[9] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field11":
                            extraFieldValues[10] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "field12":
                            extraFieldValues[11] = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "discounts":
                            // Each child becomes a new clsNameValueVisible that is added to
                            // Discounts. The false argument differs from the true passed for the
                            // pricing, cost and customer pricing modifiers below. Nothing clears
                            // Discounts first, so the new entries join those already present.
                            foreach (object obj5 in xmlNode.ChildNodes)
                            {
                                XmlNode node = (XmlNode)obj5;
                                clsNameValueVisible clsNameValueVisible = new clsNameValueVisible();
                                clsNameValueVisible.LoadSerialization(node, false);
                                this.Discounts.Add(clsNameValueVisible);
                            }
                            continue;
                        case "pricemods":
                            foreach (object obj6 in xmlNode.ChildNodes)
                            {
                                XmlNode node2 = (XmlNode)obj6;
                                clsNameValueVisible clsNameValueVisible2 = new clsNameValueVisible();
                                // Pricing modifiers load with the true flag and are appended to
                                // PricingModifiers.
                                clsNameValueVisible2.LoadSerialization(node2, true);
                                this.PricingModifiers.Add(clsNameValueVisible2);
                            }
                            continue;
                        case "costmods":
                            foreach (object obj7 in xmlNode.ChildNodes)
                            {
                                XmlNode node3 = (XmlNode)obj7;
                                clsNameValueVisible clsNameValueVisible3 = new clsNameValueVisible();
                                clsNameValueVisible3.LoadSerialization(node3, true);
                                this.CostMods.Add(clsNameValueVisible3);
                            }
                            continue;
                        case "custpricemods":
                            foreach (object obj8 in xmlNode.ChildNodes)
                            {
                                XmlNode node4 = (XmlNode)obj8;
                                clsNameValueVisible clsNameValueVisible4 = new clsNameValueVisible();
                                clsNameValueVisible4.LoadSerialization(node4, true);
                                this.PricingModifiersCustomer.Add(clsNameValueVisible4);
                            }
                            continue;
                        case "discountcodes":
                            foreach (object obj9 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode5 = (XmlNode)obj9;
                                if (xmlNode5.NodeType == XmlNodeType.Element)
                                {
                                    this.discountcodes.LoadSerialization(xmlNode5);
                                    // Only the first element child is loaded. The break stops the
                                    // loop, so any further elements under discountcodes are
                                    // ignored.
                                    break;
                                }
                            }
                            continue;
                        case "linecolors":
                            foreach (object obj10 in xmlNode.ChildNodes)
                            {
                                XmlNode lcNode = (XmlNode)obj10;
                                // Each child should hold a value element. The first attribute of
                                // that value element becomes one color appended to LineColors.
                                this.LineColors.Add(base.GetFirstAttributeValue(lcNode.SelectSingleNode("value")));
                            }
                            continue;
                        case "serializeddrawingprimes":
                            {
                                string innerText = xmlNode.InnerText;
                                if (!string.IsNullOrEmpty(innerText))
                                {
                                    // The primes are marked as present before decoding. After
                                    // Write, the stream's Position sits at its end and the stream
                                    // is handed over in that state. Code that reads it from the
                                    // current position sees no data until it seeks back to the
                                    // start.
                                    this.m_bHasHadPrimesLoaded = true;
                                    byte[] array3 = Convert.FromBase64String(innerText);
                                    MemoryStream memoryStream = new MemoryStream();
                                    memoryStream.Write(array3, 0, array3.Length);
                                    this.SerializedDrawingPrimes = memoryStream;
                                }
                                continue;
                            }
                        case "serializeddrawingprimesnative":
                            {
                                string innerText = xmlNode.InnerText;
                                if (!string.IsNullOrEmpty(innerText))
                                {
                                    this.m_bHasHadPrimesLoaded = true;
                                    // The native form stores the decoded bytes directly instead of
                                    // a stream. Both primes cases set m_bHasHadPrimesLoaded.
                                    this.SerializedDrawingPrimesNative = Convert.FromBase64String(innerText);
                                }
                                continue;
                            }
                        case "drawing":
                            {
                                string innerText = xmlNode.InnerText;
                                if (!string.IsNullOrEmpty(innerText))
                                {
                                    byte[] array4 = Convert.FromBase64String(innerText);
                                    MemoryStream memoryStream2 = new MemoryStream();
                                    memoryStream2.Write(array4, 0, array4.Length);
                                    object @lock = this.m_oLock;
                                    // The swap of imDrawing happens under m_oLock, so code that
                                    // takes the same lock never sees the old bitmap after it has
                                    // been disposed. The memory stream is not disposed because a
                                    // GDI+ Bitmap built from a stream needs that stream for the
                                    // image's whole lifetime.
                                    lock (@lock)
                                    {
                                        if (this.imDrawing != null)
                                        {
                                            this.imDrawing.Dispose();
                                        }
                                        this.imDrawing = new Bitmap(memoryStream2);
                                    }
                                }
                                continue;
                            }
                        case "specialunitdrawing":
                            {
                                string innerText = xmlNode.InnerText;
                                if (!string.IsNullOrEmpty(innerText))
                                {
                                    byte[] array5 = Convert.FromBase64String(innerText);
                                    MemoryStream memoryStream3 = new MemoryStream();
                                    memoryStream3.Write(array5, 0, array5.Length);
                                    // The special unit drawing is kept as a MemoryStream
                                    // positioned at its end, the same as the drawing primes.
                                    this.SpecialUnitDrawing = memoryStream3;
                                }
                                continue;
                            }
                        case "specialunitdrawingnative":
                            {
                                string innerText = xmlNode.InnerText;
                                // This uses a plain Length test rather than IsNullOrEmpty. An
                                // empty element leaves SpecialUnitDrawingNative unchanged.
                                if (innerText.Length > 0)
                                {
                                    this.SpecialUnitDrawingNative = Convert.FromBase64String(innerText);
                                }
                                continue;
                            }
                        case "POLineItemData":
                            foreach (object obj11 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode6 = (XmlNode)obj11;
                                if (xmlNode6.NodeType == XmlNodeType.Element)
                                {
                                    // Each element child loads in turn into the single
                                    // m_oPOLineItem held by the line.
                                    this.m_oPOLineItem.LoadSerialization(xmlNode6);
                                }
                            }
                            continue;
                        case "Children":
                            foreach (object obj12 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode7 = (XmlNode)obj12;
                                if (xmlNode7.NodeType == XmlNodeType.Element)
                                {
                                    // The LineItems collection loads child line items from the
                                    // first element child only. The break ignores any later ones.
                                    this.LineItems.LoadSerialization(xmlNode7);
                                    break;
                                }
                            }
                            continue;
                        case "linotes":
                            // Unlike Comment, an empty linotes element leaves LINotes unchanged.
                            if (xmlNode.InnerText.Length > 0)
                            {
                                this.LINotes = xmlNode.InnerText;
                            }
                            continue;
                        case "maximumqty":
                            // MaximumQty is a float, and it is not compared with Quantity during
                            // the load.
                            this.MaximumQty = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "custlinetype":
                            // custlinetype and partnumber must be whole integers. A decimal or
                            // empty value throws.
                            this.CustomLineType = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "partnumber":
                            this.PartNumber = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ProductTypeID":
                            this.ProductTypeID = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "PriceAdjPct":
                            // The PriceAdjPct element fills PriceAdjustmentFactor. The stored
                            // float is used as it is, with no division by 100 here.
                            this.PriceAdjustmentFactor = float.Parse(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "PriceChangeType":
                            this.PriceChangeType = new Guid(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ReasonCode":
                            this.ReasonCode = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ResponsibilityCode":
                            this.ResponsibilityCode = int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ReasonCodeDate":
                            // ReasonCodeDate always uses exact yyyy-MM-dd, whatever NewDateFormat
                            // says.
                            this.ReasonCodeDate = DateTime.ParseExact(base.GetFirstAttributeValue(xmlNode), "yyyy-MM-dd", invariantCulture);
                            continue;
                        case "RefItemNum":
                            this.RefItemNum = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "RefOrderNum":
                            this.RefOrderNum = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "RefSequenceNum":
                            this.RefSequenceNum = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "RefSpacerNum":
                            this.RefSpacerNum = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "ServiceCharge":
                            this.ServiceCharge = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CachedCustomerExtendedPrice":
                            // The cached customer prices load as the saved doubles and are not
                            // checked against the live customer price fields.
                            this.CachedCustomerExtendedPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CachedCustomerPrice":
                            this.CachedCustomerPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CachedCustomerListPrice":
                            this.CachedCustomerListPrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "CachedDealerQuotePrice":
                            this.CachedDealerQuotePrice = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "AdditionalDrawings":
                            // The m_lDrawings collection loads additional drawings from the whole
                            // element. Touch times, warranties, installation charges, retentions
                            // and held items receive only the element's inner XML string.
                            this.m_lDrawings.LoadSerialization(xmlNode);
                            continue;
                        case "specialorderapprovalsaved":
                            this.m_bSpecialOrderApprovalSaved = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "OnceApprovedSpecialOrder":
                            this.m_bOnceApprovedSpecialOrder = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ManufacturingNotRequired":
                            this.m_bManufacturingNotRequired = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "HasPKCustomSetupCharge":
                            this.m_bHasPKCustomSetupCharge = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "UseLinealFeet":
                            this.m_bUseLinealFeet = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "TouchTimes":
                            this.m_lTouchTimes.LoadSerialization(xmlNode.InnerXml);
                            continue;
                        case "Warranties":
                            this.m_lWarranties.LoadSerialization(xmlNode.InnerXml);
                            continue;
                        case "UserContext":
                            // UserContext is cast from an integer without validation.
                            this.UserContext = (UserContexts)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "InstallationCharges":
                            this.m_oInstallationCharges.LoadSerialization(xmlNode.InnerXml);
                            continue;
                        case "LockType":
                            this.LockType = (LineItemLockType)int.Parse(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "WorkOrderPricingAdjusted":
                            this.WorkOrderPricingAdjusted = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ProductCodeLocked":
                            this.ProductCodeLocked = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "HiddenLine":
                            this.HiddenLine = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "IndependentCustomerPrice":
                            this.IndependentCustomerPrice = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "Retentions":
                            this.m_lRetentions.LoadSerialization(xmlNode.InnerXml);
                            continue;
                        case "HeldItems":
                            this.m_lHeldItems.LoadSerialization(xmlNode.InnerXml);
                            continue;
                        case "Tax1ClientsTaxCodeID":
                            // Each tax slot has its own tax code identifier, read as an integer
                            // with Convert.ToInt32.
                            this.Tax1ClientsTaxCodeID = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "Tax2ClientsTaxCodeID":
                            this.Tax2ClientsTaxCodeID = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "Tax3ClientsTaxCodeID":
                            this.Tax3ClientsTaxCodeID = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "Tax4ClientsTaxCodeID":
                            this.Tax4ClientsTaxCodeID = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ClientSKUID":
                            {
                                // The attribute named Value is read explicitly. If it is missing,
                                // the reset to 0 from before the walk stands.
                                XmlNode xmlNode8 = xmlNode.Attributes.GetNamedItem("Value");
                                if (xmlNode8 != null)
                                {
                                    this.ClientSKUID = Convert.ToInt32(xmlNode8.Value);
                                }
                                continue;
                            }
                        case "ClientSKUVersion":
                            {
                                XmlNode xmlNode9 = xmlNode.Attributes.GetNamedItem("Value");
                                if (xmlNode9 != null)
                                {
                                    this.ClientSKUVersion = Convert.ToInt32(xmlNode9.Value);
                                }
                                continue;
                            }
                        case "Invoiceable":
                            this.Invoiceable = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "PrintSuppressFlag":
                            this.PrintSuppressFlag = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "ContractAdjustedQuantity":
                            this.ContractAdjustedQuantity = Convert.ToDouble(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "TwoStepCompanyDiscounts":
                            foreach (object obj13 in xmlNode.ChildNodes)
                            {
                                XmlNode node5 = (XmlNode)obj13;
                                clsNameValueVisible clsNameValueVisible5 = new clsNameValueVisible();
                                clsNameValueVisible5.LoadSerialization(node5, false);
                                // Entries are appended with the false flag, the same as Discounts.
                                this.TwoStepCompanyDiscounts.Add(clsNameValueVisible5);
                            }
                            continue;
                        case "PKPreFinished":
                            this.PKPreFinished = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "PackageName":
                            this.PackageName = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "PackageNumber":
                            this.PackageNumber = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "SentToBackendSystem":
                            // The value is stored as an integer, and any non-zero number gives
                            // true.
                            this.SentToBackendSystem = Convert.ToInt32(base.GetFirstAttributeValue(xmlNode)) != 0;
                            continue;
                        case "EDIString":
                            this.EDIString = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "AppliedPromotions":
                            foreach (object obj14 in xmlNode.ChildNodes)
                            {
                                XmlNode xmlNode10 = (XmlNode)obj14;
                                if (xmlNode10.NodeType == XmlNodeType.Element)
                                {
                                    // Only the first element child is loaded, as with discount
                                    // codes.
                                    this.AppliedPromotions.LoadSerialization(xmlNode10);
                                    break;
                                }
                            }
                            continue;
                        case "PricingComplete":
                            // The writer stores the value as the element's text.
                            this.PricingComplete = Convert.ToBoolean(xmlNode.InnerText);
                            continue;
                        case "AppliedCustomerPromotionList":
                            // The promotion list loads from the whole element rather than from its
                            // first child.
                            this.AppliedCustomerPromotions.LoadSerialization(xmlNode);
                            continue;
                        case "CatalogItemType":
                            this.CatalogItemType = base.GetFirstAttributeValue(xmlNode);
                            continue;
                        case "FrameHeight":
                            // Frame height and width are floats read with the chosen culture.
                            this.FrameHeight = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "FrameWidth":
                            this.FrameWidth = Convert.ToSingle(base.GetFirstAttributeValue(xmlNode), invariantCulture);
                            continue;
                        case "ExtendedInstallWarranty":
                            this.ExtendedInstallWarranty = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "PKExtendedInstallWarranty":
                            this.PKExtendedInstallWarranty = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderGlass":
                            this.SpecialOrderGlass = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderWoodType":
                            this.SpecialOrderWoodType = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderSize":
                            this.SpecialOrderSize = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderGrilles":
                            this.SpecialOrderGrilles = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderAccessory":
                            this.SpecialOrderAccessory = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderOther":
                            this.SpecialOrderOther = Convert.ToBoolean(base.GetFirstAttributeValue(xmlNode));
                            continue;
                        case "SpecialOrderLeadTime":
                            {
                                XmlNode xmlNode11 = xmlNode.Attributes.GetNamedItem("Value");
                                // SpecialOrderLeadTime keeps its previous value when the Value
                                // attribute is missing or empty. Otherwise it becomes a nullable
                                // int holding the parsed number.
                                if (xmlNode11 != null && !string.IsNullOrEmpty(xmlNode11.Value))
                                {
                                    this.SpecialOrderLeadTime = new int?(Convert.ToInt32(xmlNode11.Value));
                                }
                                continue;
                            }
                    }
                }
            }
            // A new ArrayList is built on every call, so the extra fields list never carries
            // entries from an earlier load.
            this.alExtraFields = new ArrayList();
            foreach (string value in extraFieldValues)
            {
                this.alExtraFields.Add(value);
            }
            // ExtraFields is assigned only after the list is complete, so it always receives the
            // twelve values in field order.
            this.ExtraFields = this.alExtraFields;
        }
    }
}
