/*
 * Turns a list of quote search rows into display rows for an advanced search screen, and exposes
 * the search and result field collections that screen works with. ComputeResult walks each
 * QuoteSearchResult and builds a FieldCollection of named string fields. Many of those fields
 * appear only when flags on m_oAppConfig allow them, and blank values are shown as "None". Each
 * row is added to a SearchResult, whose fields are then ordered by m_alResultFieldOrder.
 * SearchObject and ResultObject must be assigned before ComputeResult runs, because it
 * dereferences both for the Field4 visibility check.
 */
using System;
using System.Collections;
using System.Linq;
using System.Data.SqlClient;
using System.Reflection;
using System.Resources;
using System.Globalization;
using System.Threading;

using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;

using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using CommonLibraryResources;

namespace ZALDETIA.AdvancedSearch
{
    /// <summary>
    /// Summary description for BaseAdvancedSearch.
    /// </summary>
    public partial class BaseAdvancedSearch: IAdvancedSearch
    {
        #region Properties

        /// <summary>
        /// The search fields selected by the user
        /// </summary>
        public virtual FieldCollection SearchObject
        {
            get{ return m_oSearch;}
            // Replacing this collection changes the Field4 visibility that ComputeResult reads
            // from m_oSearch.
            set{m_oSearch = value;}
        }

        /// <summary>
        /// The result fields set by Paradigm
        /// </summary>
        public virtual FieldCollection ResultObject
        {
            get{ return m_oResult;}
            // ComputeResult reads this collection (m_oResult) for the Field4 check, so a null
            // value makes that check throw.
            set{m_oResult = value;}
        }

        /// <summary>
        /// The results returned from the database search
        /// </summary>
        public virtual SearchResult SearchResultList
        {
            // Read-only here; ComputeResult returns its SearchResult to the caller and does not
            // store it in m_oResults.
            get{ return m_oResults;}
        }

        /// <summary>
        /// The users returned from the database
        /// </summary>
        public virtual UserDataMgtList Users
        {
            // Read-only view of m_alUsers; nothing in this part of the class fills it.
            get{ return m_alUsers;}
        }

        /// <summary>
        /// The Clients returned from the database
        /// </summary>
        public virtual NameGUIDList Clients
        {
            // Read-only view of m_alClients; nothing in this part of the class fills it.
            get{ return m_alClients;}
        }

        public virtual ArrayList ExtraField1
        {
            // Each read builds a new empty list, so items added to the returned list are not kept
            // for the next read.
            get{ return new ArrayList();}
        }

        public virtual NameGUIDList ExtraField2
        {
            // Like ExtraField1, each read returns a new empty NameGUIDList.
            get{ return new NameGUIDList();}
        }

        #region Maximum Results

        public virtual void BuildTopClause(SqlSearchParameters SearchParams)
        {
            // Non-positive limits collapse to 0, for example MaxResults -5 gives 0 and 200 gives
            // 200.
            SearchParams.MaxNumberOfResults = (MaxResults > 0)
                                            ? MaxResults
                                            : 0;
        }

        #endregion

        #endregion

        #region Private Helpers
        /// <summary>
        /// Formats with the "d" short-date pattern. An empty or whitespace culture name falls back
        /// to the current thread culture; a null name throws on Trim, and an unknown name makes the
        /// CultureInfo constructor throw.
        /// </summary>
        private string ConvertToDateTime(DateTime oDateTime, string sCultureInfo)
        {
            CultureInfo oCultureInfo = null;

            if (sCultureInfo.Trim() == string.Empty)
                oCultureInfo = Thread.CurrentThread.CurrentCulture;
            else
                oCultureInfo = new CultureInfo(sCultureInfo);

            return oDateTime.ToString("d", oCultureInfo);

        }
        #region Compute Results

        /// <summary>
        /// Builds one FieldCollection per quote, choosing which fields to emit from m_oAppConfig,
        /// m_AppObject, m_sUserSecurity and the Field4 visibility in m_oResult and m_oSearch.
        /// </summary>
        public virtual SearchResult ComputeResult(QuoteSearchResultList alQuotesResult)
        {
            SearchResult oSearchResults = new SearchResult();
            GuidNameList alColorVendors = new GuidNameList();
            

            // An empty input skips the loop but still reaches the sort, and an empty SearchResult
            // is returned.
            if (alQuotesResult.Count > 0)
            {
                for (int ctrpos = 0; ctrpos < alQuotesResult.Count; ctrpos++)
                {
                    // The cast throws if the list holds anything other than a QuoteSearchResult.
                    QuoteSearchResult oResult = (QuoteSearchResult)(alQuotesResult[ctrpos]);

                    //Pass all the infomration to the screen
                    FieldCollection fields = new FieldCollection();

                    fields.Add(new Field("QuoteID",
                                         oResult.QuotationID.ToString()));

                    #region for QuoteNumber
                    // Null, empty and whitespace-only quote numbers all display as "None".
                    if (oResult.QuoteNumber == null || oResult.QuoteNumber.Trim().Length == 0)
                    {
                        fields.Add(new Field("QuoteNumber", "None"));
                    }
                    else
                    {
                        fields.Add(new Field("QuoteNumber",
                                             oResult.QuoteNumber));
                    }
                    #endregion

                    #region for IntegrationID
                    // With no configuration, or with the flag off, the field is left out entirely
                    // rather than shown as "None".
                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowIntegrationIDOnSearchForm)
                    {
                        if (oResult.IntegrationID == null || oResult.IntegrationID.Trim().Length == 0)
                        {
                            fields.Add(new Field("IntegrationID", "None"));
                        }
                        else
                        {
                            fields.Add(new Field("IntegrationID",
                                                 oResult.IntegrationID));
                        }
                    }
                    #endregion

                    #region for IntegrationID2
                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowIntegrationID2OnSearchForm)
                    {
                        if (oResult.IntegrationID2 == null || oResult.IntegrationID2.Trim().Length == 0)
                        {
                            fields.Add(new Field("IntegrationID2", "None"));
                        }
                        else
                        {
                            fields.Add(new Field("IntegrationID2",
                                                 oResult.IntegrationID2));
                        }
                    }
                    #endregion

                    #region for PONumber
                    // PONumber appears only outside dealer systems, while DealerPONumber below has
                    // its own switch, so a row can carry both.
                    if (m_oAppConfig != null
                        && !m_oAppConfig.DealerSystem)
                    {
                        if (oResult.PONumber == null || oResult.PONumber.Trim().Length == 0)
                        {
                            fields.Add(new Field("PONumber", "None"));
                        }
                        else
                        {
                            fields.Add(new Field("PONumber", oResult.PONumber));
                        }
                    }
                    #endregion

                    #region for DealerPONumber
                    // Any control state other than Hidden, including read-only states, makes the
                    // dealer PO column appear.
                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowPONumberFieldInQuoteSoldToTab
                        != ControlStateEnum.Hidden)
                    {
                        if (oResult.DealerPONumber == null || oResult.DealerPONumber.Trim().Length == 0)
                        {
                            fields.Add(new Field("DealerPONumber", "None"));
                        }
                        else
                        {
                            fields.Add(new Field("DealerPONumber", oResult.DealerPONumber));
                        }
                    }
                    #endregion
                                           
                    #region for Status
                        if (m_oAppConfig != null
                            && m_oAppConfig.ShowQuoteStatusTab)
                        {
                        // The branches are tried in order and the first match wins. A quote
                        // waiting in a workflow queue is shown as bQSInProgress when the user
                        // holds the OrderStartWorkflow right, unless it is already Ordered. For
                        // example, an Ordered quote with WorkflowQueueStatus 2 falls through and
                        // shows "Ordered".
                        if (oResult.WorkflowQueueStatus > 0 && UserSecurityParser.ValidateSecurity(m_sUserSecurity, "OrderStartWorkflow") && oResult.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Ordered)
                        {
                            fields.Add(new Field("Status", ZALDETIA.CommonLibrary.Quotation.QuoteStatus.bQSInProgress.ToString()));
                        }
                        else if (oResult.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None)
                        {
                            // The open status (None) is shown under the label "Active" instead of its
                            // enum name.
                            fields.Add(new Field("Status", "Active"));
                        }
                        else if (oResult.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.bQSInProgress && oResult.ManufacturingStatus == ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus.Released)
                        {
                            // An in-progress quote whose manufacturing schedule is Released is
                            // reported as InProduction.
                            fields.Add(new Field("Status", ZALDETIA.CommonLibrary.Quotation.QuoteStatus.InProduction.ToString()));
                        }
                        else if (oResult.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.bQSInProgress && oResult.ManufacturingStatus == ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus.WOStart)
                        {
                            // An in-progress quote whose work order has only started (WOStart) is
                            // reported as bQSPartial.
                            fields.Add(new Field("Status", ZALDETIA.CommonLibrary.Quotation.QuoteStatus.bQSPartial.ToString()));
                        }
                        else
                        {
                            fields.Add(new Field("Status", oResult.Status.ToString()));
                        }
                    }

                    #endregion

                    #region for CustomQuoteStatus

                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowCustomQuoteStatusTab)
                    {
                        // The custom status text is read from the first slot of ExtraFields.
                        if (oResult.ExtraFields[0] == null || oResult.ExtraFields[0].Trim().Length == 0)
                        {
                            fields.Add(new Field("CustomQuoteStatus", "None"));
                        }
                        else
                        {
                            fields.Add(new Field("CustomQuoteStatus",
                                                 oResult.ExtraFields[0]));
                        }
                    }

                    #endregion

                    #region for ProjectName
                    // Project and quote names are passed through unchanged, with no "None"
                    // substitution for blanks.
                    fields.Add(new Field("ProjectName", oResult.ProjectName));
                    #endregion

                    #region for Quote Name
                    fields.Add(new Field("QuoteName", oResult.QuotationName));
                    #endregion

                    #region for Quote Address
                    string sShipAddr1 = "";
                    // When clientinfo is present its ShipAddr1 must not be null, since Trim is
                    // called on it directly.
                    if (oResult.clientinfo != null
                        && oResult.clientinfo.ShipAddr1.Trim().Length > 0)
                    {
                        sShipAddr1 = oResult.clientinfo.ShipAddr1.Trim();
                    }

                    // The client integration ID is always emitted, but the second ID depends on
                    // its own configuration flag.
                    fields.Add(new Field("ClientIntegrationID", oResult.ClientIntegrationID));

                    if (m_oAppConfig != null 
                    && m_oAppConfig.ShowClientIntegrationID2FieldInAdvancedSearch)
                    {
                        fields.Add(new Field("ClientIntegrationID2", oResult.ClientIntegrationID2));
                    }

                    // A quote with no client info or a blank ship address shows "None".
                    if (sShipAddr1.Length > 0)
                    {
                        fields.Add(new Field("QuoteAddress", oResult.clientinfo.ShipAddr1.Trim()));
                    }
                    else
                    {
                        fields.Add(new Field("QuoteAddress", "None"));
                    }

                    #endregion

                    #region for New ShippingInfo

                    // This block runs only when the header configuration exists and the latest
                    // schema flag is on. It dereferences quoteShippingInfo without a null check,
                    // so that object must be present.
                    if (m_oAppConfig != null 
                        && m_oAppConfig.baseQuoteHeaderConfiguration != null 
                        && m_oAppConfig.SwitchToLatestDBSchemaVersion)
                    {
                        //Passing common and mandatory request parameters for all the integrations
                        fields.Add(new Field("Address1", oResult.quoteShippingInfo.Address1));//For mandatory fields, no need to check for its config availability

                        //Check for Parameter Availability
                        if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingLot"))
                        {
                            // The lot field needs only the ShippingLot key to exist, whereas each
                            // custom field below also needs a non-null configured value.
                            fields.Add(new Field("QuoteLot", oResult.quoteShippingInfo.Lot));
                        }

                        //Passing parameters config based
                        if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingCustomField1")
                            && m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShippingCustomField1"] != null)
                        {
                            fields.Add(new Field("QSACustomField1", oResult.quoteShippingInfo.CustomField1));
                        }

                        if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingCustomField2")
                            && m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShippingCustomField2"] != null)
                        {
                            fields.Add(new Field("QSACustomField2", oResult.quoteShippingInfo.CustomField2));
                        }

                        if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("ShippingCustomField3")
                            && m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues["ShippingCustomField3"] != null)
                        {
                            fields.Add(new Field("QSACustomField3", oResult.quoteShippingInfo.CustomField3));
                        }
                    }

                    #endregion

                    #region for CreationDate
                    // The date is converted with the thread's current culture and flagged IsDate
                    // for the display layer to handle.
                    Field creationDateField = new Field("CreationDate", oResult.CreationDate.ToString());
                    creationDateField.IsDate = true;
                    // This switch is read from m_AppObject.AppConfig, not m_oAppConfig; with no
                    // application object it defaults to false, so the full date and time are kept.
                    creationDateField.DatePartOnly = (m_AppObject != null && m_AppObject.AppConfig.AdvancedSearchCreationDateOnlyShowDatePart);
                    fields.Add(creationDateField);
                    #endregion

                    #region for LastServerUpdate
                    Field serverUpdateField = null;
                    // DateTime.MinValue marks a quote never updated on the server; that case shows
                    // "None" and is not flagged as a date.
                    if (oResult.LastServerUpdate != DateTime.MinValue)
                    {
                        serverUpdateField = new Field("LastServerUpdate", oResult.LastServerUpdate.ToString());
                        serverUpdateField.IsDate = true;
                        serverUpdateField.DatePartOnly = false;
                    }
                    else
                    {
                        serverUpdateField = new Field("LastServerUpdate", "None");
                    }

                    fields.Add(serverUpdateField);
                    #endregion

                    #region for Lot
                    // Lot, Block and Model each follow their own search-form flag and pass values
                    // through without a "None" fallback.
                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowLotSearchForm)
                    {
                        fields.Add(new Field("Lot", oResult.Lot));
                    }
                    #endregion

                    #region for Block
                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowBlockSearchForm)
                    {
                        fields.Add(new Field("Block", oResult.Block));
                    }
                    #endregion

                    #region for Model
                    if (m_oAppConfig != null
                        && m_oAppConfig.ShowModelSearchForm)
                    {
                        fields.Add(new Field("Model", oResult.Model));
                    }
                    #endregion

                    #region for ClientName
                    fields.Add(new Field("ClientName", oResult.ClientName));
                    #endregion

                    #region Add UserName to output
                    fields.Add(new Field("UserName", oResult.UserName));
                    #endregion

                    #region for Color Vendor
                    // Field4 is emitted when it is visible in either the result or the search
                    // collection. It is taken from ExtraFields[3], which must then be non-null for
                    // ToString to succeed.
                    if (m_oResult.GetField("Field4").Visible
                        || m_oSearch.GetField("Field4").Visible)
                    {
                        fields.Add(new Field("Field4", oResult.ExtraFields[3].ToString()));
                    }
                    #endregion

                    #region for ContactName
                    // The contact name is picked by priority. When ForceUseOfQuoteContactName is
                    // set, ContactName wins; otherwise the first non-empty of BillName, then
                    // ShipName, is used, and ContactName is the fallback. For example, an empty
                    // BillName with ShipName "X" gives "X".
                    string sContactName = "";

                    if (oResult.clientinfo != null)
                    {
                        if (m_oAppConfig != null
                            && m_oAppConfig.ForceUseOfQuoteContactName)
                        {
                            sContactName = oResult.clientinfo.ContactName;
                        }
                        else if (oResult.clientinfo.BillName != null && oResult.clientinfo.BillName.Length > 0)
                        {
                            sContactName = oResult.clientinfo.BillName;
                        }
                        else if (oResult.clientinfo.ShipName != null && oResult.clientinfo.ShipName.Length > 0)
                        {
                            sContactName = oResult.clientinfo.ShipName;
                        }
                        else
                        {
                            sContactName = oResult.clientinfo.ContactName;
                        }
                    }

                    // The name is worked out in every case, but it is emitted only for non-dealer
                    // systems, and a null or empty result becomes "None".
                    if (m_oAppConfig != null
                        && !m_oAppConfig.DealerSystem)
                    {
                        // A null or empty chosen ContactName is shown as "None".
                        if (string.IsNullOrEmpty(sContactName))
                        {
                            fields.Add(new Field("ContactName", "None"));
                        }
                        else
                        {
                            fields.Add(new Field("ContactName", sContactName));
                        }
                    }
                    #endregion

                    #region DealerVendorQuote Information

                    // In dealer systems the field value is the vendor quote count, and the Tag
                    // carries the serialized vendor list. With no vendor list the value is "0" and
                    // the Tag is null.
                    if (m_oAppConfig != null
                        && m_oAppConfig.DealerSystem)
                    {
                        int iVendorQuotesCount = 0;
                        if (oResult.DealerVendors != null)
                        {
                            iVendorQuotesCount = oResult.DealerVendors.Count;
                        }
                        Field field = new Field("VendorQuotes", iVendorQuotesCount.ToString());
                        field.Tag = (oResult.DealerVendors != null) ? oResult.DealerVendors.GetSerialization() : null;
                        fields.Add(field);
                    }

                    #endregion

                    #region for ChildType
                    // The child type is shown through its localized name, looked up in the common
                    // library's string resources.
                    fields.Add(new Field("ChildType", EnumUIStaticLibrary.GetLocalizedName(
                        oResult.ChildType, CommonLibraryResources.Strings.ResourceManager)));
                    #endregion

                    oSearchResults.Add(fields);
                }
            }

            // Field order is applied once, after all rows are built, using the order held in
            // m_alResultFieldOrder.
            oSearchResults.SortFields(m_alResultFieldOrder);

            return oSearchResults;
        }

        #endregion

        #endregion
    }
}
