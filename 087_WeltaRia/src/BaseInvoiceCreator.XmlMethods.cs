/*
 * Reads quote data out of XML strings and data-access result sets into the plain structures this
 * class builds its output from. It covers the quote header, the six quote notes, per-line extra
 * data, a window list for reports, the client's shipping address and extra ship-to addresses, and
 * company details for a user. GetAttrValue is the shared helper: most fields are taken from an
 * element's attribute by position, and it returns an empty string when that position is absent.
 * Some methods also write instance state instead of only returning a value: GetClientShipping sets
 * DSAInstructions and m_lstClientShippingExtraFields, SetClientShippingAddress copies its result
 * into the DSA fields, and SetAdditionalShipAddresses rebuilds m_lClientShipAddresses. The
 * remaining helpers sum value-add child prices into a parent line's prices and join the PKNotes
 * text of a line-item tree.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Globalization;
using System.Xml;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
        #region XML Methods
        /// <summary>
        /// Retrieves quote header information from the QuoteHeaderData section in the xml.
        /// </summary>
        /// <param name="sXML">Entire quote XML</param>
        /// <returns>A structure containing quote header data</returns>
        protected QuoteHeaderData GetQuoteHeaderData(string sXML)
        {
            // Returns a default QuoteHeaderData, with no fields set, when sXML is null or empty.
            QuoteHeaderData QuoteHeader = new QuoteHeaderData();
            XmlDocument xDoc = new XmlDocument();
            XmlNode xHeaderDataNode;
            string transValue;
            double numValue;
            DateTime dateValue;

            if (sXML != null && sXML.Length > 0)
            {
                // Numbers and dates are parsed with the invariant culture unless the QuoteHeader
                // element has a CultureInfo attribute. That attribute replaces the provider for
                // the tax and date fields below.
                IFormatProvider formatProvider = CultureInfo.InvariantCulture;
                xDoc.LoadXml(sXML);

                // Header fields are looked up under QuoteHeaderData/QuoteHeader beneath the
                // document element. Each field below is optional, and a missing element leaves its
                // property at the default.
                xHeaderDataNode = xDoc.DocumentElement.SelectSingleNode("QuoteHeaderData");
                XmlNode oNode = xHeaderDataNode.SelectSingleNode("QuoteHeader");

                if (oNode.Attributes != null)
                {
                    xHeaderDataNode = oNode.Attributes.GetNamedItem("CultureInfo");
                    if (xHeaderDataNode != null)
                    {
                        // Passing true as the second argument lets a user's overridden settings
                        // apply when the named culture is the current user culture.
                        formatProvider = new CultureInfo(xHeaderDataNode.Value, true);
                    }
                }

                xHeaderDataNode = oNode.SelectSingleNode("shippingmethod");
                // Carrier is the element's second attribute, at position 1. GetAttrValue returns
                // "" rather than null when that position is missing, so an element with a single
                // attribute sets Carrier to "".
                if (xHeaderDataNode != null && GetAttrValue(xHeaderDataNode, 1) != null)
                {
                    QuoteHeader.Carrier = GetAttrValue(xHeaderDataNode, 1);
                }

                xHeaderDataNode = oNode.SelectSingleNode("ponumber");
                if (xHeaderDataNode != null)
                {
                    // Values are taken by attribute position, not by attribute name, so the order
                    // of attributes in the source XML decides which value is read.
                    QuoteHeader.PONumber = GetAttrValue(xHeaderDataNode, 0);
                }

                xHeaderDataNode = oNode.SelectSingleNode("tax1");
                if (xHeaderDataNode != null)
                {
                    transValue = GetAttrValue(xHeaderDataNode, 0);
                    try
                    {
                        // With CultureInfo "de-DE" and a tax1 value of "7,5", parsing gives 7.5.
                        // ToString() then writes it in the thread's current culture, for example
                        // "7.5" under en-US. Text that does not parse, including "", is stored
                        // unchanged by the catch.
                        numValue = double.Parse(transValue, formatProvider);
                        QuoteHeader.Tax1 = numValue.ToString();
                    }
                    catch { QuoteHeader.Tax1 = transValue; }
                }

                xHeaderDataNode = oNode.SelectSingleNode("tax2");
                if (xHeaderDataNode != null)
                {
                    transValue = GetAttrValue(xHeaderDataNode, 0);
                    try
                    {
                        // Same conversion as tax1: the value is parsed with the header culture and
                        // rewritten in the current culture, or the raw text is kept when parsing
                        // fails.
                        numValue = double.Parse(transValue, formatProvider);
                        QuoteHeader.Tax2 = numValue.ToString();
                    }
                    catch { QuoteHeader.Tax2 = transValue; }
                }

                xHeaderDataNode = oNode.SelectSingleNode("dateneeded");
                if (xHeaderDataNode != null)
                {
                    transValue = GetAttrValue(xHeaderDataNode, 0);
                    try
                    {
                        // The parsed date is written back with DateTime.ToString(), which uses the
                        // current culture's general format. The stored layout can therefore differ
                        // from the input, while text that does not parse is stored as given.
                        dateValue = DateTime.Parse(transValue, formatProvider);
                        QuoteHeader.DateNeeded = dateValue.ToString();
                    }
                    catch { QuoteHeader.DateNeeded = transValue; }
                }

                xHeaderDataNode = oNode.SelectSingleNode("pricecode");
                if (xHeaderDataNode != null)
                {
                    QuoteHeader.PriceCode = GetAttrValue(xHeaderDataNode, 0);
                }

                xHeaderDataNode = oNode.SelectSingleNode("discount");
                if (xHeaderDataNode != null)
                {
                    QuoteHeader.Discount = GetAttrValue(xHeaderDataNode, 0);
                }
                xHeaderDataNode = oNode.SelectSingleNode("customdiscount");
                if (xHeaderDataNode != null)
                {
                    QuoteHeader.CustomDiscount = GetAttrValue(xHeaderDataNode, 0);
                }

                xHeaderDataNode = oNode.SelectSingleNode("shippingzone");
                if (xHeaderDataNode != null)
                {
                    QuoteHeader.ShippingZone = GetAttrValue(xHeaderDataNode, 0);
                }

                xHeaderDataNode = oNode.SelectSingleNode("shippingbranch");
                if (xHeaderDataNode != null)
                {
                    // shippingbranch carries two positional attributes. Position 0 becomes the
                    // branch ID and position 1 the branch name; either one is "" when its position
                    // is absent.
                    if (GetAttrValue(xHeaderDataNode, 0) != null)
                    {
                        QuoteHeader.ShippingBranchID = GetAttrValue(xHeaderDataNode, 0);
                    }
                    if (GetAttrValue(xHeaderDataNode, 1) != null)
                    {
                        QuoteHeader.ShippingBranch = GetAttrValue(xHeaderDataNode, 1);
                    }
                }

                xHeaderDataNode = oNode.SelectSingleNode("comment");
                if (xHeaderDataNode != null)
                {
                    QuoteHeader.Comment = GetAttrValue(xHeaderDataNode, 0);
                }

                xHeaderDataNode = oNode.SelectSingleNode("salesterms");
                if (xHeaderDataNode != null)
                {
                    QuoteHeader.SalesTerms = GetAttrValue(xHeaderDataNode, 0);
                }
            }

            return QuoteHeader;
        }

        /// <summary>
        /// Get quote notes data from the xml.
        /// </summary>
        /// <param name="sNotesXML">the quotenotes section of the xml</param>
        /// <returns>a structure containing the quote notes data</returns>
        protected QuoteNotesData GetQuoteNotesData(string sNotesXML)
        {
            
            // Reads up to six notes from elements note1 to note6 under the document element. Each
            // note's text is the element's InnerText, and its optional audit attributes fill the
            // matching LastModifiedDate and LastModifiedUser fields.
            QuoteNotesData QuoteNoteStruct = new QuoteNotesData();

            XmlDocument xDoc = new XmlDocument();
            XmlNode xNode;
            XmlNode xDateNode = null;
            XmlNode xUserNode = null;
            // These two attribute names are shared by all six note elements.
            string sDateAttribute = "lastmodifieddatetime";
            string sUserAttribute = "lastmodifiedusername";

            // When the XML is empty no notes are read, but the configured note names further down
            // are still filled in.
            if (sNotesXML.Length > 0)
            {

                xDoc.LoadXml(sNotesXML);
                XmlElement root = xDoc.DocumentElement;

                // Modified date and user are read from the attributes of each note.
                xNode = root.SelectSingleNode("note1");
                if ( xNode != null )
                {
                    QuoteNoteStruct.QuoteNote1 = xNode.InnerText;
                    // Attributes[name] gives the attribute node itself, or null when the attribute
                    // is absent. For an attribute, InnerText equals Value.
                    xDateNode = xNode.Attributes[sDateAttribute];
                    xUserNode = xNode.Attributes[sUserAttribute];
                    // A missing attribute and an attribute with an empty value both leave the
                    // field unset.
                    if (xDateNode != null && !string.IsNullOrEmpty(xDateNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedDate1 = xDateNode.InnerText;
                    }
                    if (xUserNode != null && !string.IsNullOrEmpty(xUserNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedUser1 = xUserNode.InnerText;
                    }
                }

                xNode = root.SelectSingleNode("note2");
                if (xNode != null)
                {
                    QuoteNoteStruct.QuoteNote2 = xNode.InnerText;
                    // Both attribute nodes are reassigned for every note. A note missing an
                    // attribute gets null here, never the node left over from the previous note.
                    xDateNode = xNode.Attributes[sDateAttribute];
                    xUserNode = xNode.Attributes[sUserAttribute];
                    if (xDateNode != null && !string.IsNullOrEmpty(xDateNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedDate2 = xDateNode.InnerText;
                    }
                    if (xUserNode != null && !string.IsNullOrEmpty(xUserNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedUser2 = xUserNode.InnerText;
                    }
                }

                xNode = root.SelectSingleNode("note3");
                if (xNode != null)
                {
                    QuoteNoteStruct.QuoteNote3 = xNode.InnerText;
                    xDateNode = xNode.Attributes[sDateAttribute];
                    xUserNode = xNode.Attributes[sUserAttribute];
                    if (xDateNode != null && !string.IsNullOrEmpty(xDateNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedDate3 = xDateNode.InnerText;
                    }
                    if (xUserNode != null && !string.IsNullOrEmpty(xUserNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedUser3 = xUserNode.InnerText;
                    }
                }

                xNode = root.SelectSingleNode("note4");
                if (xNode != null)
                {
                    QuoteNoteStruct.QuoteNote4 = xNode.InnerText;
                    xDateNode = xNode.Attributes[sDateAttribute];
                    xUserNode = xNode.Attributes[sUserAttribute];
                    if (xDateNode != null && !string.IsNullOrEmpty(xDateNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedDate4 = xDateNode.InnerText;
                    }
                    if (xUserNode != null && !string.IsNullOrEmpty(xUserNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedUser4 = xUserNode.InnerText;
                    }
                }

                xNode = root.SelectSingleNode("note5");
                if (xNode != null)
                {
                    QuoteNoteStruct.QuoteNote5 = xNode.InnerText;
                    xDateNode = xNode.Attributes[sDateAttribute];
                    xUserNode = xNode.Attributes[sUserAttribute];
                    if (xDateNode != null && !string.IsNullOrEmpty(xDateNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedDate5 = xDateNode.InnerText;
                    }
                    if (xUserNode != null && !string.IsNullOrEmpty(xUserNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedUser5 = xUserNode.InnerText;
                    }
                }


                xNode = root.SelectSingleNode("note6");
                if (xNode != null)
                {
                    QuoteNoteStruct.QuoteNote6 = xNode.InnerText;
                    xDateNode = xNode.Attributes[sDateAttribute];
                    xUserNode = xNode.Attributes[sUserAttribute];
                    if (xDateNode != null && !string.IsNullOrEmpty(xDateNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedDate6 = xDateNode.InnerText;
                    }
                    if (xUserNode != null && !string.IsNullOrEmpty(xUserNode.Value))
                    {
                        QuoteNoteStruct.LastModifiedUser6 = xUserNode.InnerText;
                    }
                }
            }

            // Note names map by position: configuration entries 0 to 5 become QuoteNoteName1 to
            // QuoteNoteName6. QuoteNoteConfigs therefore needs at least six entries whenever it is
            // set.
            if (this.m_oAppConfig != null && this.m_oAppConfig.QuoteNoteConfigs != null)
            {
                QuoteNoteStruct.QuoteNoteName1 = this.m_oAppConfig.QuoteNoteConfigs[0].Name;
                QuoteNoteStruct.QuoteNoteName2 = this.m_oAppConfig.QuoteNoteConfigs[1].Name;
                QuoteNoteStruct.QuoteNoteName3 = this.m_oAppConfig.QuoteNoteConfigs[2].Name;
                QuoteNoteStruct.QuoteNoteName4 = this.m_oAppConfig.QuoteNoteConfigs[3].Name;
                QuoteNoteStruct.QuoteNoteName5 = this.m_oAppConfig.QuoteNoteConfigs[4].Name;
                QuoteNoteStruct.QuoteNoteName6 = this.m_oAppConfig.QuoteNoteConfigs[5].Name;
            }
            
            return QuoteNoteStruct;
        }
		
        /// <summary>
        /// Retrieves attribute value from an xml node.
        /// </summary>
        /// <param name="node">The node containing the attribute.</param>
        /// <param name="Count">the index of the attribute.</param>
        /// <returns>The attribute value.</returns>
        protected string GetAttrValue(XmlNode node, int Count)
        {
            // Starts as "" so callers get an empty string, never null, when the node has no
            // attribute collection or fewer than Count + 1 attributes.
            string attrValue = "";
            if (node.Attributes != null)
            {
                XmlNamedNodeMap oNodeMap = node.Attributes;
                // XmlNamedNodeMap.Item returns null for an index outside the collection, for
                // example Item(1) on an element that has only one attribute.
                if (oNodeMap.Item(Count) != null)
                {
                    attrValue = oNodeMap.Item(Count).Value;
                }
            }
            return attrValue;
        }






        #endregion


        /// <summary>
        /// Uses only the first row of the first table returned for the user. A DBNull column leaves
        /// that field at its default, and a non-null column is cast straight to string, so those
        /// columns must hold string values. With no rows, an empty UserCompanyInfo is returned.
        /// </summary>
        public UserCompanyInfo GetUserCompanyInfo(Guid UserID, ZALDETIA.IDataAccess.IDataAccess DA)
        {
            UserCompanyInfo compInfo = new UserCompanyInfo();

            DataSet ds = DA.GetUserCompanyInfo(UserID);

            if (ds.Tables[0].Rows.Count > 0)
            {
                if (ds.Tables[0].Rows[0].IsNull("CompanyAddress1") == false) { compInfo.CompanyAddress1 = (string)ds.Tables[0].Rows[0]["CompanyAddress1"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyAddress2") == false) { compInfo.CompanyAddress2 = (string)ds.Tables[0].Rows[0]["CompanyAddress2"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyAddress3") == false) { compInfo.CompanyAddress3 = (string)ds.Tables[0].Rows[0]["CompanyAddress3"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyCity") == false) { compInfo.CompanyCity = (string)ds.Tables[0].Rows[0]["CompanyCity"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyEmail") == false) { compInfo.CompanyEmail = (string)ds.Tables[0].Rows[0]["CompanyEmail"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyFax") == false) { compInfo.CompanyFax = (string)ds.Tables[0].Rows[0]["CompanyFax"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyName") == false) { compInfo.CompanyName = (string)ds.Tables[0].Rows[0]["CompanyName"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyPhone") == false) { compInfo.CompanyPhone = (string)ds.Tables[0].Rows[0]["CompanyPhone"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyState") == false) { compInfo.CompanyState = (string)ds.Tables[0].Rows[0]["CompanyState"]; }
                if (ds.Tables[0].Rows[0].IsNull("CompanyZip") == false) { compInfo.CompanyZip = (string)ds.Tables[0].Rows[0]["CompanyZip"]; }
            }

            return compInfo;
        }

        /// <summary>
        /// Builds one dictionary per child of the windows element found under the document element,
        /// in document order. Null or empty XML, or a document without a windows element, gives an
        /// empty list.
        /// </summary>
        private List<Dictionary<string, string>> GetWindowDataForReports(string sXML)
        {
            
            List<Dictionary<string, string>> oWindowDataForReportsList = new List<Dictionary<string, string>>();

            XmlDocument xDoc = new XmlDocument();
            

            if (sXML != null && sXML.Length > 0)
            {
                xDoc.LoadXml(sXML);

                XmlNode xReq = xDoc.DocumentElement;
                if (xReq != null)
                {
                    XmlNode xWindows = xReq.SelectSingleNode("windows");
                    if (xWindows != null)
                    {
                        // Every child node becomes a list entry, so a list index matches the
                        // child's position in the XML.
                        foreach (XmlNode xWindow in xWindows.ChildNodes)
                        {
                            Dictionary<string, string> oWindowData = new Dictionary<string, string>();

                            // Each dictionary always gets all six keys, with "" for any child
                            // element that is missing. Readers can therefore index these keys
                            // without checking that they exist.
                            ProcessWindowWorkNode(oWindowData, "ID", xWindow);
                            ProcessWindowWorkNode(oWindowData, "ProductCode", xWindow);
                            ProcessWindowWorkNode(oWindowData, "ProductLine", xWindow);
                            ProcessWindowWorkNode(oWindowData, "WarehouseLocation", xWindow);
                            ProcessWindowWorkNode(oWindowData, "WID", xWindow);
                            ProcessWindowWorkNode(oWindowData, "SeqID", xWindow);

                            oWindowDataForReportsList.Add(oWindowData);                            
                        }
                    }
                }
            }

            return oWindowDataForReportsList;
        }

        /// <summary>
        /// The child element is looked up by the lower-cased name, for example "WarehouseLocation"
        /// becomes "warehouselocation", but the value is stored under the original casing.
        /// Dictionary.Add throws on a repeated key, so each name may be passed only once per
        /// dictionary.
        /// </summary>
        private void ProcessWindowWorkNode(Dictionary<string, string> windowData, string nodeName, XmlNode windowNode)
        {

            XmlNode foundNode = windowNode.SelectSingleNode(nodeName.ToLower());
            if (foundNode != null)
            {
                windowData.Add(nodeName, foundNode.InnerText);
            }
            else
            {
                windowData.Add(nodeName, "");
            }
        }


        /// <summary>
        /// Fills a LineItemExtraData from the line item's extra XML. Any field whose element is
        /// absent stays at its default.
        /// </summary>
        public LineItemExtraData GetLineItemExtraData(clsLineItem oLI)
        {
            
            LineItemExtraData LI = new LineItemExtraData();
                
            XmlDocument xDoc = new XmlDocument();
            
            // Parsing is gated on ExtraDataNative being non-empty, while the XML itself is loaded
            // from ExtraData.
            if (oLI.ExtraDataNative != null && oLI.ExtraDataNative.Length != 0)
            {
                xDoc.LoadXml(oLI.ExtraData);

                IFormatProvider formatProvider = CultureInfo.InvariantCulture;

                XmlNode xRoot = xDoc.DocumentElement;
                if (xRoot != null)
                {
                    XmlNode oNode;

                    if (xRoot.Attributes != null)
                    {
                        oNode = xRoot.Attributes.GetNamedItem("CultureInfo");
                        if (oNode != null)
                        {
                            formatProvider = new CultureInfo(oNode.Value, true);
                        }
                    }

                    // roheight and rowidth are read from the element's first attribute. A value
                    // such as "36.50" is parsed with the invariant culture to 36.5 and rewritten
                    // as "36.5" in the current culture. Text such as "36 1/2" fails TryParse and
                    // is kept verbatim.
                    oNode = xRoot.SelectSingleNode("roheight");
                    if (oNode != null)
                    {
                        string sValues = GetAttrValue(oNode, 0);
                        float tmpValue;
                        // float keeps about seven significant digits, so a longer numeric value
                        // comes back rounded after this round trip.
                        if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                        {
                            sValues = tmpValue.ToString();
                        }
                        LI.RoughOpeningHeight = sValues;
                    }
                    oNode = xRoot.SelectSingleNode("rowidth");
                    if (oNode != null)
                    {
                        string sValues = GetAttrValue(oNode, 0);
                        float tmpValue;
                        if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                        {
                            sValues = tmpValue.ToString();
                        }
                        LI.RoughOpeningWidth = sValues;
                    }

                    // Unlike the rough-opening sizes, the brickmould sizes come from the element's
                    // text rather than an attribute. They go through the same numeric
                    // normalization.
                    oNode = xRoot.SelectSingleNode("oabrickmouldheight");
                    if (oNode != null)
                    {
                        string sValues = oNode.InnerText;
                        float tmpValue;
                        if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                        {
                            sValues = tmpValue.ToString();
                        }
                        LI.BrickmouldHeight = sValues;
                    }
                    oNode = xRoot.SelectSingleNode("oabrickmouldwidth");
                    if (oNode != null)
                    {
                        string sValues = oNode.InnerText;
                        float tmpValue;
                        if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                        {
                            sValues = tmpValue.ToString();
                        }
                        LI.BrickmouldWidth = sValues;
                    }

                    // overallunitsize is taken from an attribute and overallro from element text.
                    // Neither value is normalized.
                    oNode = xRoot.SelectSingleNode("overallunitsize");
                    if (oNode != null)
                    {
                        LI.OverAllUnitSize = GetAttrValue(oNode, 0);
                    }

                    oNode = xRoot.SelectSingleNode("overallro");
                    if (oNode != null)
                    {
                        LI.OverallRO = oNode.InnerText;
                    }

                    oNode = xRoot.SelectSingleNode("uvalue");
                    if (oNode != null)
                    {
                        // uvalue and dprating accept two encodings. If the element has any
                        // attribute, its first attribute wins; otherwise the element's text is
                        // used.
                        if (oNode.Attributes.Count > 0)
                        {
                            LI.UValue = GetAttrValue(oNode, 0);
                        }
                        else
                        {
                            LI.UValue = oNode.InnerText;
                        }
                    }

                    oNode = xRoot.SelectSingleNode("dprating");
                    if (oNode != null)
                    {
                        if (oNode.Attributes.Count > 0)
                        {
                            LI.DPRating = GetAttrValue(oNode, 0);
                        }
                        else
                        {
                            LI.DPRating = oNode.InnerText;
                        }
                    }

                    // The solar, light-transmittance and air-infiltration values are copied as raw
                    // strings from the first attribute, without numeric normalization.
                    oNode = xRoot.SelectSingleNode("solarheatgain");
                    if (oNode != null)
                    {
                        LI.SolarHeatGain = GetAttrValue(oNode, 0);
                    }
                    oNode = xRoot.SelectSingleNode("solarheatgain2");
                    if (oNode != null)
                    {
                        LI.SolarHeatGain2 = GetAttrValue(oNode, 0);
                    }
                    oNode = xRoot.SelectSingleNode("visiblelighttransmittance");
                    if (oNode != null)
                    {
                        LI.VisibleLightTransmittance = GetAttrValue(oNode, 0);
                    }
                    oNode = xRoot.SelectSingleNode("visiblelighttransmittance2");
                    if (oNode != null)
                    {
                        LI.VisibleLightTransmittance2 = GetAttrValue(oNode, 0);
                    }
                    oNode = xRoot.SelectSingleNode("airinfiltration1");
                    if (oNode != null)
                    {
                        LI.AirInfiltration1 = GetAttrValue(oNode, 0);
                    }
                    oNode = xRoot.SelectSingleNode("airinfiltration2");
                    if (oNode != null)
                    {
                        LI.AirInfiltration2 = GetAttrValue(oNode, 0);
                    }

                    oNode = xRoot.SelectSingleNode("longconfigdesc");
                    if (oNode != null)
                    {
                        LI.LongConfigDesc = oNode.InnerText;
                    }

                    oNode = xRoot.SelectSingleNode("shortconfigdesc");
                    if (oNode != null)
                    {
                        LI.ShortConfigDesc = oNode.InnerText;
                    }

                    oNode = xRoot.SelectSingleNode("longdescription");
                    if (oNode != null)
                    {
                        LI.LongDescription = oNode.InnerText;
                    }

                    oNode = xRoot.SelectSingleNode("warehouselocation");
                    if (oNode != null)
                    {
                        LI.WarehouseLocation = GetAttrValue(oNode, 0);

                    }

                    // Both collections are always created, so callers get an empty, non-null
                    // collection when the element is missing.
                    LI.ExtraFields = new clsNameValueList();
                    oNode = xRoot.SelectSingleNode("extrafields");
                    if (oNode != null)
                    {
                        string sExtraFields = oNode.InnerText;
                        // The serialized name/value text is stored as the element's inner text and
                        // handed to the collection to load.
                        LI.ExtraFields.LoadSerialization(sExtraFields);
                    }

                    LI.CustomFieldCollection = new clsNameValueLists();
                    oNode = xRoot.SelectSingleNode("customfields");
                    if (oNode != null)
                    {
                        string sCustomFields = oNode.InnerText;
                        LI.CustomFieldCollection.LoadSerialization(sCustomFields);
                    }

                    // DEC DATA
                    oNode = xRoot.SelectSingleNode("windowsets");
                    // The Dec fields are read only when windowsets has exactly one child. Zero or
                    // several children leave all of them unset, including FrameHeight and
                    // FrameWidth.
                    if ((oNode != null) && (oNode.ChildNodes.Count == 1))
                    {
                        XmlNode oDec = oNode.ChildNodes[0];
                        XmlNode oDecNode = oDec.SelectSingleNode("tiptotiptype");
                        if (oDecNode != null)
                        {
                            LI.DecTipToTiptype = oDecNode.InnerText;
                        }
                        oDecNode = oDec.SelectSingleNode("brickmouldheight");
                        if (oDecNode != null)
                        {
                            // Same normalization as the outer brickmould sizes: invariant parse,
                            // current-culture output, and unparseable text kept as is.
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.DecBrickmouldHeight = sValues;
                        }
                        oDecNode = oDec.SelectSingleNode("brickmouldwidth");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.DecBrickmouldWidth = sValues;
                        }
                        oDecNode = oDec.SelectSingleNode("masonryheight");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.DecMasonryHeight = sValues;
                        }
                        oDecNode = oDec.SelectSingleNode("masonrywidth");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.DecMasonryWidth = sValues;
                        }
                        oDecNode = oDec.SelectSingleNode("roughopeningheight");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.DecRoughOpeningHeight = sValues;
                        }
                        oDecNode = oDec.SelectSingleNode("roughopeningwidth");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.DecRoughOpeningWidth = sValues;
                        }
                        // Frame sizes come from the same single windowsets child as the Dec
                        // values, so they are set only in the one-child case.
                        oDecNode = oDec.SelectSingleNode("frameheight");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.FrameHeight = sValues;
                        }
                        oDecNode = oDec.SelectSingleNode("framewidth");
                        if (oDecNode != null)
                        {
                            string sValues = oDecNode.InnerText;
                            float tmpValue;
                            if (sValues.Length > 0 && float.TryParse(sValues, NumberStyles.Float, CultureInfo.InvariantCulture, out tmpValue))
                            {
                                sValues = tmpValue.ToString();
                            }
                            LI.FrameWidth = sValues;
                        }

                    }

                }
            }
            
            return LI;
        }
        
        protected virtual void SetClientShippingAddress( clsQuotation QuoteData )
        {
            // Runs only when the quote has header XML. Otherwise every DSA field keeps whatever
            // value it already had. The GetClientShipping call also updates DSAInstructions and
            // m_lstClientShippingExtraFields as side effects.
            if (QuoteData.QuoteHeader.QuoteHeaderXML != null && QuoteData.QuoteHeader.QuoteHeaderXML.Length > 0)
            {
                ClientAddress clientShip = this.GetClientShipping(QuoteData.QuoteHeader.QuoteHeaderXML);
                DSAIntegrationID = clientShip.IntegrationID;
                // ClientID is not read from the XML by GetClientShipping, so this holds the string
                // form of ClientAddress's own ClientID value.
                DSADealerID = clientShip.ClientID.ToString();
                DSADealerName = clientShip.ClientName;
                DSAName = clientShip.Name;
                DSAAddress1 = clientShip.Address1;
                DSAAddress2 = clientShip.Address2;
                DSAAddress3 = clientShip.Address3;
                DSACity= clientShip.City;
                DSAState= clientShip.State;
                DSAZip= clientShip.Zip;
                DSACountry= clientShip.Country;
                DSAPhone= clientShip.Phone;
                DSAMobilePhone = clientShip.MobilePhone;
                DSAEmail = clientShip.Email; 
                DSAFax= clientShip.Fax;
            }
        }

        /// <summary>
        /// Each call replaces the whole list, so afterwards it holds only this client's rows. A
        /// null or empty result leaves it empty.
        /// </summary>
        protected void SetAdditionalShipAddresses(clsQuotation quoteData)
        {
            // Set up the address list
            m_lClientShipAddresses = new ClientAddressList();

            // Get Additional Ship To Addresses
            using (DataSet dsTemp = m_oDataAccess.GetClientShipping(quoteData.ClientID))
            {
                // The using block disposes the DataSet once the rows have been copied into
                // ClientAddress objects.
                if (dsTemp != null && dsTemp.Tables.Count>0 && dsTemp.Tables[0].Rows.Count > 0)
                {
                    foreach (DataRow dr in dsTemp.Tables[0].Rows)
                    {
                        ClientAddress ca = new ClientAddress();

                        // Columns are accessed by name, so the result table must contain every
                        // column read here. A DBNull value just leaves that ClientAddress field at
                        // its default.
                        if (dr["TwoStep"] != DBNull.Value)
                        {
                            // Convert.ToBoolean accepts both numeric and boolean column values;
                            // any nonzero number gives true.
                            ca.TwoStep = System.Convert.ToBoolean(dr["TwoStep"]);
                        }

                        if (dr["Name"] != DBNull.Value)
                        {
                            ca.Name = System.Convert.ToString(dr["Name"]);
                        }
                        if (dr["Address1"] != DBNull.Value)
                        {
                            ca.Address1 = System.Convert.ToString(dr["Address1"]);
                        }

                        if (dr["Address2"] != DBNull.Value)
                        {
                            ca.Address2 = System.Convert.ToString(dr["Address2"]);
                        }

                        if (dr["Address3"] != DBNull.Value)
                        {
                            ca.Address3 = System.Convert.ToString(dr["Address3"]);
                        }

                        if (dr["City"] != DBNull.Value)
                        {
                            ca.City = System.Convert.ToString(dr["City"]);
                        }

                        if (dr["State"] != DBNull.Value)
                        {
                            ca.State = System.Convert.ToString(dr["State"]);
                        }

                        if (dr["County"] != DBNull.Value)
                        {
                            ca.County = System.Convert.ToString(dr["County"]);
                        }

                        if (dr["Zip"] != DBNull.Value)
                        {
                            ca.Zip = System.Convert.ToString(dr["Zip"]);
                        }

                        if (dr["Fax"] != DBNull.Value)
                        {
                            ca.Fax = System.Convert.ToString(dr["Fax"]);
                        }

                        if (dr["Phone"] != DBNull.Value)
                        {
                            ca.Phone = System.Convert.ToString(dr["Phone"]);
                        }

                        if (dr["Email"] != DBNull.Value)
                        {
                            ca.Email = System.Convert.ToString(dr["Email"]);
                        }

                        if (dr["MobilePhone"] != DBNull.Value)
                        {
                            ca.MobilePhone = System.Convert.ToString(dr["MobilePhone"]);
                        }

                        if (dr["Country"] != DBNull.Value)
                        {
                            ca.Country = System.Convert.ToString(dr["Country"]);
                        }

                        m_lClientShipAddresses.Add(ca);
                    }
                }
            }
        }
        
        /// <summary>
        /// Reads the Shipping/ShippingAddress element under the document element. Every address
        /// field comes from the first attribute of its child element, and a missing child leaves
        /// the field at its default.
        /// </summary>
        protected ClientAddress GetClientShipping(string sXML)
        {
            ClientAddress clientShipping = new ClientAddress();
            XmlDocument xDoc = new XmlDocument();
            XmlNode xNode;
            XmlNode xHeaderDataNode;
            
            if (sXML.Length > 0)
            {
                xDoc.LoadXml(sXML);

                XmlNode xReq = xDoc.DocumentElement.SelectSingleNode("Shipping");

                if (xReq != null)
                {
                    xNode = xReq.SelectSingleNode("ShippingAddress");
                    if (xNode != null)
                    {
                        xHeaderDataNode = xNode.SelectSingleNode("name");
                        if (xHeaderDataNode != null)
                        {
                            // Name and ClientName are both filled from the same name attribute.
                            clientShipping.Name = GetAttrValue(xHeaderDataNode, 0);
                            clientShipping.ClientName = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("address1");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Address1 = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("address2");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Address2 = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("address3");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Address3 = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("city");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.City = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("state");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.State = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("zip");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Zip = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("country");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Country = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("phone");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Phone = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("mobilephone");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.MobilePhone = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("email");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Email = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("fax");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.Fax = GetAttrValue(xHeaderDataNode, 0);
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("integrationid");
                        if (xHeaderDataNode != null)
                        {
                            clientShipping.IntegrationID = GetAttrValue(xHeaderDataNode, 0);
                        }

                        // The capitalized Instructions element is read from its text and written
                        // directly to DSAInstructions, not returned. When it is absent, the
                        // previous DSAInstructions value stays.
                        if (xNode.SelectSingleNode("Instructions") != null)
                        {
                            this.DSAInstructions = xNode.SelectSingleNode("Instructions").InnerText;
                        }

                        xHeaderDataNode = xNode.SelectSingleNode("shipid");
                        if (xHeaderDataNode != null)
                        {
                            
                            // The first attribute of shipid must be a GUID string, or the Guid
                            // constructor throws FormatException. The extra fields fetched for
                            // that ID are stored on the instance, not on the returned address.
                            this.m_lstClientShippingExtraFields = this.DataAccessObject.GetClientShippingExtraFields(new Guid(xHeaderDataNode.Attributes[0].Value));

                        }
                    }
                }
            }

            return clientShipping;
        }

        protected void GetLineItemValueAddAmounts(clsLineItem li, ref double listPrice, ref double dealerPrice,
            ref double dealerExtPrice, ref double customerListPrice, ref double customerPrice, ref double customerExtPrice)
        {
            // All six ref values are overwritten from li before any addition, so whatever the
            // caller passes in is ignored.
            dealerPrice = li.DealerPrice;
            customerPrice = li.CustomerPrice;

            dealerExtPrice = li.DealerExtendedPrice;
            customerExtPrice = li.CustomerExtendedPrice;


            listPrice = li.ListPrice;
            customerListPrice = li.CustomerListPrice;

            // get each value add component, if it exists add to dealerprice & customerprice
            for (int i = 0; i < li.LineItems.Count; i++)
            {
                //check if the line item is Value Add
                if (li.LineItems[i].ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {

                    // Each total takes its addition from a different child field. Dealer and list
                    // prices add the child's DealerExtendedPrice, customer unit and customer list
                    // prices add CustomerListPrice, and the customer extended price adds
                    // CustomerListPrice × Quantity. Example: a parent with DealerPrice 100,
                    // CustomerPrice 150 and CustomerExtendedPrice 300, plus one child with
                    // DealerExtendedPrice 20, CustomerListPrice 30 and Quantity 2, gives
                    // dealerPrice 120, customerPrice 180 and customerExtPrice 360.
                    dealerPrice = dealerPrice + li.LineItems[i].DealerExtendedPrice;
                    customerPrice = customerPrice + li.LineItems[i].CustomerListPrice;

                    dealerExtPrice = dealerExtPrice + li.LineItems[i].DealerExtendedPrice;
                    customerExtPrice = customerExtPrice + (li.LineItems[i].CustomerListPrice * li.LineItems[i].Quantity);

                    listPrice = listPrice + li.LineItems[i].DealerExtendedPrice;
                    customerListPrice = customerListPrice + li.LineItems[i].CustomerListPrice;
                }
            }

             
        }

        private bool HasValueAddItems(clsLineItem li)
        {
            // Checks direct children only and stops at the first ValueAdd child found.
            bool hasValueAdd = false;
            for (int i = 0; i < li.LineItems.Count; i++)
            {
                //check if the line item is Value Add
                if (li.LineItems[i].ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {
                    hasValueAdd = true;
                    break;
                }
            }

            return hasValueAdd;
        }

        private void GeneratePKNotes(clsLineItem LI,ref string sPKNotes)
        {
                       
            // Walks the tree depth-first, adding a line's own notes before its children's. A line
            // with Number 0 adds nothing itself, but its children are still visited.
            if (LI.Number != 0)
            {
                if (LI.PKNotes.Length > 0)
                {
                    // "\n" is inserted only between entries, never before the first one. Example:
                    // starting from "", a root with Number 0 and children whose notes are "A" and
                    // "B" produces "A\nB". sPKNotes and every PKNotes must be non-null.
                    if (sPKNotes.Length > 0)
                    {
                        sPKNotes = sPKNotes + "\n" ;
                    }
 
                    sPKNotes = sPKNotes + LI.PKNotes;
                }
            }

            foreach (clsLineItem li in LI.LineItems)
            {
                GeneratePKNotes(li, ref sPKNotes);
            }
        }

        protected virtual void SetupCustomDataXML()
        {
            // The default is an empty string; derived classes can override this to supply their
            // own custom data XML.
            this.CustomDataXML = "";
        }

        protected virtual void SetUpABTestCodeXML( ZALDETIA.CommonLibrary.Quotation.clsQuotation QuoteData )
        {
            // Stores the quote's test codes in their serialized form; derived classes can override
            // how this is built.
            this.ABTestCodeXML = QuoteData.TestCodes.GetSerialization();
        }
    }
}
