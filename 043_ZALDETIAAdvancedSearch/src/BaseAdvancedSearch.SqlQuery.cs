/*
 * Builds the SqlSearchParameters for the advanced quote search: WHERE fragments, typed SQL
 * parameters, join flags and an ORDER BY. BuildSqlQuery first walks every FieldNameType value and
 * asks GetFilterValueForField for its text. Each non-empty value is parked in a local variable or
 * on one of five address objects. It then reads the configuration and the user's security string,
 * and turns each collected value into clauses. Those clauses are prefixed either by the live
 * Quotes table or by an archive search table. Clauses on other tables raise local booleans, which
 * are OR-ed into RequiredJoins only after every clause exists, so that step must stay last.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.WebCommon;
using System;
using System.Data;
using System.Globalization;
using System.Windows.Forms;

namespace ZALDETIA.AdvancedSearch
{
    public partial class BaseAdvancedSearch : IAdvancedSearch
    {
        /// <summary>
        /// Builds the SqlQuery
        /// </summary>
        /// <returns>the search parameters that make up the sql query</returns>
        public virtual SqlSearchParameters BuildSqlQuery()
        {
            // Each flag records that at least one clause names a column of a table other than the
            // main quote table. At the end each raised flag sets its bit in
            // searchParams.RequiredJoins, and that bit is this method's only signal that the table
            // is needed. A new clause on another table therefore needs a flag set next to it and a
            // matching step in the join section at the bottom.
            bool bHasClientStatement = false;
            bool bHasDealerVendorStatement = false;
            bool bHasLineItemDealerVendorStatement = false;
            bool bHasDealerVendorQuoteStatement = false;
            bool bHasQuoteShippingAddress = false;
            bool bHasShippingAddressStatement = false;
            bool bHasQuoteBillingAddress = false;
            bool bHasSoldToBillingAddress = false;
            bool bHasJobInfoAddressStatement = false;
            bool bHasUserStatement = false;
            bool bHasCategoryStatement = false;
            bool bHasJobStatement = false;

            // An empty string means the field was not filled in. Each later block tests Length or
            // Trim().Length and adds nothing while the value stays empty, so these defaults must
            // remain empty strings and never null.
            string sClient = string.Empty;
            string sUser = string.Empty;
            string sPONumber = string.Empty;
            string sDealerPONumber = string.Empty;
            string sIntegrationID = string.Empty;
            string sIntegrationID2 = string.Empty;
            string sClientIntegrationID = string.Empty;
            string sClientIntegrationID2 = string.Empty;

            // -1 marks "no filter": the status and child-type blocks run only for values above -1.
            // A parsed negative number such as -5 therefore adds no clause, just like a missing
            // one.
            int iStatus = -1;
            int iChildType = -1;

            // Guid.Empty marks that no explicit two-step company was chosen, which lets the later
            // two-step block fall back to the user's own company list.
            Guid twoStepCompanyID = Guid.Empty;

            // Loaded on every call, before the loop. It is read only when no TwoStepCompanyID
            // filter was given, and its Count then decides whether any two-step restriction is
            // added.
            UserToTwoStepCompanyList twoStepCompaniesForUser = m_oDataAccess.GetTwoStepCompaniesForUser(m_gUserID);

            BaseAdvancedSearch.FieldNameType fieldToSearch;

            string sQuoteNumber = string.Empty;
            string sProjectName = string.Empty;
            string sQuoteName = string.Empty;
            string sQuoteAddress = string.Empty;
            // None is both the default and the result for an unrecognised status name. The later
            // check adds a Field1 clause only for values greater than None.
            CustomQuoteStatus eCustomStatus = CustomQuoteStatus.None;
            // Kept as text and converted by bool.Parse only when its clause is built, so a value
            // other than True or False throws there and not in the loop.
            string sHasLinesThatHaveNotBeenOrdered = string.Empty;
            // Set from the UpdatingProjectTree filter. After the loop it decides which security
            // right governs the viewable-rights restriction.
            bool bUpdatingProjectTree = false;

            string sContactName = string.Empty;
            // Guid.Empty means no contact was chosen; the CustomerContactID clause is added only
            // for a non-empty GUID.
            Guid gCustomerContactID = Guid.Empty;

            // Lot, Block, Model and Field4 are matched against the quote table's generic Field1 to
            // Field4 columns, in that order.
            string sLot = string.Empty;
            string sBlock = string.Empty;
            string sModel = string.Empty;
            string sField4 = string.Empty;
            string sVendorName = string.Empty;
            string sVendorQuoteNumber = string.Empty;

            // LastServerUpdate and CreationDate hold range text that is split on spaces later.
            // Their end dates are widened differently from the other date ranges.
            string sLastServerUpdate = string.Empty;
            string sTeamMember = string.Empty;
            // DateTime.MaxValue is the "not set" marker. The EarliestLRD clause and its parameter
            // are emitted only when the parsed value differs from it.
            DateTime earliestLRD = DateTime.MaxValue;
            string sCreationDate = string.Empty;
            string sHasNoManufacturerLines = string.Empty;

            // QuoteShell is converted with bool.Parse when its clause is built. TabletQuoteType is
            // compared as text, and the two "Within" values plus YearBuilt are range strings.
            string sQuoteShell = string.Empty;
            string sTabletQuoteType = string.Empty;
            string sSiteMeasurementDateWithin = string.Empty;
            string sFollowupDateWithin = string.Empty;
            string sYearBuilt = string.Empty;
            string sIntegrationSpecialConsiderations = string.Empty;
            string sIntegrationNotes = string.Empty;
            string sProductCategory = string.Empty;

            // Every Job field is matched against a column of CustomerProjectInformation. Each one
            // that is used raises the same left-join flag.
            string sJobName = string.Empty;
            string sJobName2 = string.Empty;
            string sJobAddress = string.Empty;
            string sJobAddress2 = string.Empty;
            string sJobCity = string.Empty;
            string sJobState = string.Empty;
            string sJobZip = string.Empty;
            string sJobPhone = string.Empty;
            string sJobBusinessPhone = string.Empty;
            string sJobBusinessPhone2 = string.Empty;
            string sJobMobilePhone = string.Empty;
            string sJobMobilePhone2 = string.Empty;
            string sJobFax = string.Empty;
            string sJobEmail = string.Empty;

            // These hold two quote-level addresses, billing and shipping, and three AddressInfo
            // objects for the sold-to billing, sold-to shipping and job-info addresses. The loop
            // fills their properties one field at a time, and they are turned into clauses only
            // after all filters are read.
            QuoteBillingInfo oBillAddress = new QuoteBillingInfo();
            QuoteShippingInfo oShippingAddress = new QuoteShippingInfo();
            AddressInfo oQBI_Address = new AddressInfo();
            AddressInfo oQSI_Address = new AddressInfo();
            AddressInfo oJobInfo_Address = new AddressInfo();

            // The table name prefixes almost every clause, so the query that consumes these
            // parameters must expose a table or alias with the same name.
            string archiveTable = "Quotes";
            if (m_bSearchArchive)
            {
                archiveTable = "ArchiveQuoteSearch";
                // A live search uses Quotes. An archive search uses ArchiveQuoteSearch, or
                // ArchiveQuoteSearchCustom when QuoteArchiveSearchFields holds any text.
                if (!string.IsNullOrEmpty(m_oAppConfig.QuoteArchiveSearchFields))
                {
                    archiveTable += "Custom";
                }
            }

            // Enum.GetValues yields every defined FieldNameType value. A newly added enum member
            // is therefore read here, but it has no effect until the switch gets a case for it.
            foreach (int i in Enum.GetValues(typeof(BaseAdvancedSearch.FieldNameType)))
            {
                // The integer is turned back into the enum through its decimal text: the value 5
                // becomes "5", and Enum.Parse maps that to the member whose value is 5.
                fieldToSearch = (BaseAdvancedSearch.FieldNameType)Enum.Parse(typeof(BaseAdvancedSearch.FieldNameType), i.ToString());

                // The switch runs only for non-empty values, so each local keeps its default
                // unless the form supplied text for that field.
                string sFilterValueForField = GetFilterValueForField(fieldToSearch);
                if (sFilterValueForField.Length > 0)
                {
                    switch (fieldToSearch)
                    {
                        case BaseAdvancedSearch.FieldNameType.EarliestLRD:
                            // Parsed with the invariant culture, so the stored text must use an
                            // invariant date format. Text that does not parse throws
                            // FormatException and aborts the whole build before any clause exists.
                            earliestLRD = DateTime.Parse(sFilterValueForField, CultureInfo.InvariantCulture);
                            break;
                        case BaseAdvancedSearch.FieldNameType.CustomerContactID:
                            // The Guid constructor throws FormatException on malformed text, which
                            // ends BuildSqlQuery with no result.
                            gCustomerContactID = new Guid(sFilterValueForField.ToString());
                            break;
                        case BaseAdvancedSearch.FieldNameType.Status:
                            // int.Parse throws on non-numeric text. The parsed number is used as a
                            // raw status code by the status block after the loop.
                            iStatus = int.Parse(sFilterValueForField.ToString());
                            break;
                        case BaseAdvancedSearch.FieldNameType.UpdatingProjectTree:
                            // Only the exact string "1" sets the flag; "true" or "01" leave it
                            // false.
                            bUpdatingProjectTree = (sFilterValueForField == "1");
                            break;
                        case BaseAdvancedSearch.FieldNameType.ClientID:
                            // ClientID may hold either a GUID or a client name. The choice between
                            // matching ClientID and matching Clients.ClientName is made after the
                            // loop by CheckIfGuid.
                            sClient = sFilterValueForField.ToString();
                            break;
                        case BaseAdvancedSearch.FieldNameType.UserID:
                            // Like ClientID, the user value may be a GUID or a user name, and the
                            // two are handled differently later.
                            sUser = sFilterValueForField.ToString();
                            break;
                        case BaseAdvancedSearch.FieldNameType.PONumber:
                            sPONumber = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.DealerPONumber:
                            sDealerPONumber = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.IntegrationID:
                            sIntegrationID = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.IntegrationID2:
                            sIntegrationID2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.CustomQuoteStatus:
                            // Enum.IsDefined with a string tests member names only. The exact name
                            // of a member is parsed, while numeric text or a name in a different
                            // letter case falls back to None and adds no clause.
                            if (!string.IsNullOrEmpty(sFilterValueForField) && Enum.IsDefined(typeof(CustomQuoteStatus), sFilterValueForField))
                            {
                                eCustomStatus = (CustomQuoteStatus)Enum.Parse(typeof(CustomQuoteStatus), sFilterValueForField);
                            }
                            else
                            {
                                eCustomStatus = CustomQuoteStatus.None;
                            }
                            break;
                        case BaseAdvancedSearch.FieldNameType.QuoteNumber:
                            sQuoteNumber = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.ProjectName:
                            sProjectName = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QuoteName:
                            sQuoteName = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QuoteAddress:
                            sQuoteAddress = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.ClientIntegrationID:
                            sClientIntegrationID = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.ClientIntegrationID2:
                            sClientIntegrationID2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.Lot:
                            sLot = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.Block:
                            sBlock = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.Model:
                            sModel = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.Field4: //sField4
                            sField4 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.CreationDate:
                            // Holds the raw creation-date range text. It needs at least three
                            // space-separated tokens to produce a clause.
                            sCreationDate = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.HasLinesThatHaveNotBeenOrdered:
                            sHasLinesThatHaveNotBeenOrdered = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.HasNoManufacturerLines:
                            sHasNoManufacturerLines = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.ContactName:
                            sContactName = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.LastServerUpdate:
                            sLastServerUpdate = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.TeamMember:
                            sTeamMember = sFilterValueForField;
                            break;

                        //vendor
                        case BaseAdvancedSearch.FieldNameType.VendorName:
                            sVendorName = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.VendorQuoteNumber:
                            sVendorQuoteNumber = sFilterValueForField;
                            break;

                        //sold to  //---------------------------------------------
                        case BaseAdvancedSearch.FieldNameType.QSAName:
                            // QSA fields fill the quote-level shipping address. After the loop,
                            // HasShippingFields decides whether any of them produce clauses and
                            // the QuoteShippingAddress join.
                            oShippingAddress.Name = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAAddress:
                            oShippingAddress.Address1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAAddress2:
                            oShippingAddress.Address2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAAddress3:
                            oShippingAddress.Address3 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSACity:
                            oShippingAddress.City = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSACounty:
                            oShippingAddress.County = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAPostalCode:
                            oShippingAddress.PostalCode = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAState:
                            oShippingAddress.State = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSACountry:
                            oShippingAddress.Country = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAFax:
                            oShippingAddress.Fax = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAPhone:
                            oShippingAddress.Phone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAMobile:
                            oShippingAddress.MobilePhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSAEmail:
                            oShippingAddress.Email = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSALot:
                            oShippingAddress.Lot = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSACustomField1:
                            oShippingAddress.CustomField1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSACustomField2:
                            oShippingAddress.CustomField2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSACustomField3:
                            oShippingAddress.CustomField3 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAName:
                            // QBA fields fill the quote-level billing address. After the loop,
                            // HasBillingInfo turns it into QuoteBillingAddress clauses and a join
                            // flag.
                            oBillAddress.Name = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAAddress1:
                            oBillAddress.Address1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAAddress2:
                            oBillAddress.Address2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAAddress3:
                            oBillAddress.Address3 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBACity:
                            oBillAddress.City = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBACounty:
                            oBillAddress.County = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAPostalCode:
                            oBillAddress.PostalCode = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAState:
                            oBillAddress.State = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBACountry:
                            oBillAddress.Country = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAFax:
                            oBillAddress.Fax = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAPhone:
                            oBillAddress.Phone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAMobile:
                            oBillAddress.MobilePhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBAEmail:
                            oBillAddress.Email = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBACustomField1:
                            oBillAddress.CustomField1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBACustomField2:
                            oBillAddress.CustomField2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QBACustomField3:
                            oBillAddress.CustomField3 = sFilterValueForField;
                            break;

                        case BaseAdvancedSearch.FieldNameType.TwoStepCompanyID:
                            // A malformed GUID throws here. A valid one takes precedence over the
                            // user's two-step company list when the two-step clause is built.
                            twoStepCompanyID = new Guid(sFilterValueForField.ToString());
                            break;
                        case BaseAdvancedSearch.FieldNameType.QuoteShell:
                            sQuoteShell = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.TabletQuoteType:
                            sTabletQuoteType = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.SiteMeasurementDate:
                            // The site measurement, follow-up and year-built values keep their raw
                            // range text. Each is later split on spaces into a start and an end
                            // value.
                            sSiteMeasurementDateWithin = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.FollowupDate:
                            sFollowupDateWithin = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.YearBuilt:
                            sYearBuilt = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.IntegrationSpecialConsiderations:
                            sIntegrationSpecialConsiderations = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.IntegrationNotes:
                            sIntegrationNotes = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.ProductCategory:
                            sProductCategory = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobName:
                            sJobName = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobName2:
                            sJobName2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobAddress:
                            sJobAddress = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobAddress2:
                            sJobAddress2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobCity:
                            sJobCity = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobState:
                            sJobState = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobZip:
                            sJobZip = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobPhone:
                            sJobPhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobBusinessPhone:
                            sJobBusinessPhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobBusinessPhone2:
                            sJobBusinessPhone2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobMobilePhone:
                            sJobMobilePhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobMobilePhone2:
                            sJobMobilePhone2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobFax:
                            sJobFax = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.JobEmail:
                            sJobEmail = sFilterValueForField;
                            break;

                        case BaseAdvancedSearch.FieldNameType.QSBAName:
                            // QSBA fields go into oQBI_Address, which is later passed to
                            // BuildSoldToAddressSQL with the QuoteSoldToBillingAddress table name.
                            oQBI_Address.Name = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAAddress1:
                            oQBI_Address.Address1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAAddress2:
                            oQBI_Address.Address2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBACity:
                            oQBI_Address.City = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAEmail:
                            oQBI_Address.Email = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAMobile:
                            oQBI_Address.MobilePhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAPhone:
                            oQBI_Address.Phone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAPostalCode:
                            oQBI_Address.PostalCode = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSBAState:
                            oQBI_Address.State = sFilterValueForField;
                            break;


                        case BaseAdvancedSearch.FieldNameType.QSSAName:
                            // QSSA fields feed oQSI_Address, which is later matched against the
                            // QuoteSoldToShippingAddress table.
                            oQSI_Address.Name = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAAddress1:
                            oQSI_Address.Address1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAAddress2:
                            oQSI_Address.Address2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSACity:
                            oQSI_Address.City = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAEmail:
                            oQSI_Address.Email = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAMobile:
                            oQSI_Address.MobilePhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAPhone:
                            oQSI_Address.Phone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAPostalCode:
                            oQSI_Address.PostalCode = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSSAState:
                            oQSI_Address.State = sFilterValueForField;
                            break;

                        case BaseAdvancedSearch.FieldNameType.QSJIAName:
                            // QSJIA fields feed oJobInfo_Address, which is later matched against
                            // the QuoteSoldToJobInfoAddress table.
                            oJobInfo_Address.Name = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAAddress1:
                            oJobInfo_Address.Address1 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAAddress2:
                            oJobInfo_Address.Address2 = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIACity:
                            oJobInfo_Address.City = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAEmail:
                            oJobInfo_Address.Email = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAMobile:
                            oJobInfo_Address.MobilePhone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAPhone:
                            oJobInfo_Address.Phone = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAPostalCode:
                            oJobInfo_Address.PostalCode = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.QSJIAState:
                            oJobInfo_Address.State = sFilterValueForField;
                            break;
                        case BaseAdvancedSearch.FieldNameType.ChildType:
                            // int.Parse throws on non-numeric text. As with Status, a value below
                            // 0 adds no clause.
                            iChildType = int.Parse(sFilterValueForField.ToString());
                            break;
                    }
                }
            }

            //add where statements that are from the users choices in the forum
            //-------------------------------------------------------------
            SqlSearchParameters searchParams = new SqlSearchParameters();
            // This user ID also becomes the value of the @UserID parameter added by the brand
            // access check further down.
            searchParams.UserID = this.m_gUserID;
            searchParams.SearchArchive = this.SearchArchive;

            // A missing configuration object turns both options off instead of throwing.
            searchParams.AllowParallelism = (m_oAppConfig != null) && m_oAppConfig.AllowParallelismInFindQuote;
            searchParams.ShowAggregateQuoteStatuses = (m_oAppConfig != null) && m_oAppConfig.ShowAggregateQuoteStatuses;

            searchParams.ShowWorkflowQuotesAsOrdered = m_AppObject != null && m_AppObject.User.ValidateSecurity("OrderStartWorkflow");

            // This step must come after the loop, because bUpdatingProjectTree is known only once
            // the UpdatingProjectTree filter has been read. It chooses which right in the security
            // string controls SearchWithinViewableRights.
            string sSearchWithinViewableRightsCheck = bUpdatingProjectTree ? "ApplyViewableRightsToProjectTree" : "MayOnlySearchWithinViewableRights";
            searchParams.SearchWithinViewableRights = ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_sUserSecurity, sSearchWithinViewableRightsCheck);
            searchParams.ImportAllQuotes = ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_sUserSecurity, "ImportAllQuotes");
            // This value comes from the security string. It decides whether searches for status 4
            // and status 0 also look at WorkflowQueueStatus in the status branches below.
            searchParams.ShowWorkflowQuotesAsOrdered = ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_sUserSecurity, "OrderStartWorkflow");

            // The status block produces either one combined clause or two separate clauses,
            // depending on the status code and the workflow right.
            if (iStatus > -1)
            {
                // The basic clause compares the raw status number on the chosen table. For
                // example, iStatus 2 on a live search gives Quotes.Status = 2.
                string statusExpression = $"{archiveTable}.Status = {iStatus.ToString()}";
                // With aggregate statuses on, outside the ROVendorQuotes and ChangeOrders
                // contexts, the plain match also requires ManufacturingStatus to be null or 0. The
                // example above then becomes Quotes.Status = 2 AND
                // ISNULL(Quotes.ManufacturingStatus, 0) = 0, which leaves out quotes with a
                // nonzero manufacturing status.
                if (searchParams.ShowAggregateQuoteStatuses &&
                    SearchContext != QuoteSearchContext.ROVendorQuotes &&
                    SearchContext != QuoteSearchContext.ChangeOrders)
                {
                    statusExpression += $" AND ISNULL({archiveTable}.ManufacturingStatus, 0) = 0";
                }
                // This code does not compare Status with 7. It adds two separate clauses instead:
                // Status equal to Ordered, and ManufacturingStatus equal to Manufacturing.
                if (iStatus == 7) // In Process
                {
                    searchParams.WhereClauses.Add($"{archiveTable}.Status = {((int)QuoteStatus.Ordered).ToString()}");
                    searchParams.WhereClauses.Add($"{archiveTable}.ManufacturingStatus = {((int)ManufacturingStatus.Manufacturing).ToString()}");
                }
                else if (iStatus == 13) // On Hold
                {
                    // The same two-clause shape, with the Hold manufacturing status in place of
                    // Manufacturing.
                    searchParams.WhereClauses.Add($"{archiveTable}.Status = {((int)QuoteStatus.Ordered).ToString()}");
                    searchParams.WhereClauses.Add($"{archiveTable}.ManufacturingStatus = {((int)ManufacturingStatus.Hold).ToString()}");
                }
                else if (iStatus == 16) // Compl && invoiced
                {
                    // This builds one parenthesised OR. On the live table with aggregates off, the
                    // first half is (Quotes.Status = 16) and the second requires Status Ordered
                    // together with ManufacturingStatus CompleteInvoiced, so a row qualifies
                    // through either half.
                    var completedAndInvoicedClause = " ((" + statusExpression + ")";
                    completedAndInvoicedClause += " OR (" + archiveTable + ".Status = " + ((int)QuoteStatus.Ordered).ToString();
                    completedAndInvoicedClause += " AND " + archiveTable + ".ManufacturingStatus = " + ((int)ManufacturingStatus.CompleteInvoiced).ToString() + ")) ";
                    searchParams.WhereClauses.Add(completedAndInvoicedClause);
                }
                else if (iStatus == 4 && searchParams.ShowWorkflowQuotesAsOrdered) // Ordered && can see workflows
                {
                    // With the workflow right, a quote also counts under status 4 while its
                    // WorkflowQueueStatus is above 0, whatever its Status. The aggregate
                    // ManufacturingStatus condition is not added in this branch.
                    searchParams.WhereClauses.Add("(" + archiveTable + ".Status = " + ((int)QuoteStatus.Ordered).ToString() + " OR " + archiveTable + ".WorkflowQueueStatus > 0)");
                }
                else if (iStatus == 0 && searchParams.ShowWorkflowQuotesAsOrdered) // Open && can see workflows
                {
                    // The status 0 search keeps only Status None quotes with a WorkflowQueueStatus
                    // of 0 or null. A None-status quote whose queue status is above 0 is therefore
                    // found under status 4 and not here.
                    searchParams.WhereClauses.Add("(" + archiveTable + ".Status = " + ((int)QuoteStatus.None).ToString() + " AND (" + archiveTable + ".WorkflowQueueStatus = 0 OR " + archiveTable + ".WorkflowQueueStatus IS NULL))");
                }
                else
                {
                    // Every other code, including 4 or 0 without the workflow right, uses
                    // statusExpression as built above, with or without the aggregate suffix.
                    searchParams.WhereClauses.Add(statusExpression);
                }
            }

            if (sClient != string.Empty)
            {
                // A GUID is matched against ClientID on the quote table itself, so no client join
                // is needed. Any other text is treated as a client name.
                if (CheckIfGuid(sClient))
                {
                    searchParams.WhereClauses.Add($"{archiveTable}.ClientID = '{sClient}'");
                }
                else
                {
                    // SQLHelper.NeedsLikeClause decides between LIKE and =. The value then passes
                    // through an SQLHelper method before it is placed between single quotes, and
                    // this LIKE-or-equals shape repeats for nearly every text field below.
                    if (SQLHelper.NeedsLikeClause(sClient))
                    {
                        searchParams.WhereClauses.Add("(Clients.ClientName) LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(sClient).Trim() + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("(Clients.ClientName) = '" + SQLHelper.MakeSQLStatementForWildCardSearch(sClient).Trim() + "'");
                    }
                    // Clients.ClientName is outside the quote table, so the client join flag is
                    // raised. The GUID path leaves it untouched.
                    bHasClientStatement = true;
                }
            }

            // --- vendor name
            if (!m_bSearchArchive)
            {
                // Vendor filters apply only to live searches. In archive mode the vendor name and
                // the vendor quote number are both ignored.
                if (sVendorName.Length > 0)
                {
                    int iVendorID;
                    // Numeric text is taken as a dealer-vendor ID and not as a vendor name.
                    if (Int32.TryParse(sVendorName, out iVendorID))
                    {
                        // The vendor's type picks the table. A TwoStepDealer is matched through
                        // DealerVendorQuotes and any other type through LineItemMaster, and each
                        // path raises its own join flag.
                        if (m_oDataAccess.GetAllDealerVendors().GetVendor(int.Parse(sVendorName)).Type == DealerVendorType.TwoStepDealer)
                        {
                            searchParams.WhereClauses.Add("DealerVendorQuotes.DealerVendorID = " + "'" + sVendorName.Trim() + "'");
                            bHasDealerVendorQuoteStatement = true;
                        }
                        else
                        {
                            searchParams.WhereClauses.Add("LineItemMaster.DealerVendorID = " + "'" + sVendorName.Trim() + "'");
                            bHasLineItemDealerVendorStatement = true;
                        }

                    }
                    else
                    {
                        // Non-numeric text is matched against DealerVendors.Name with the
                        // LIKE-or-equals choice, which needs the dealer-vendors join.
                        bHasDealerVendorStatement = true;
                        if (SQLHelper.NeedsLikeClause(sVendorName))
                        {
                            searchParams.WhereClauses.Add("(DealerVendors.Name) LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(sVendorName).Trim() + "'");
                        }
                        else
                        {
                            searchParams.WhereClauses.Add("(DealerVendors.Name) = '" + SQLHelper.MakeSQLStatementForWildCardSearch(sVendorName).Trim() + "'");
                        }
                    }
                }

                //dealer vendor quote number
                if (sVendorQuoteNumber.Length > 0)
                {
                    // The vendor quote number is matched on DealerVendorQuotes. It therefore
                    // raises the same join flag as the two-step vendor ID path.
                    if (SQLHelper.NeedsLikeClause(sVendorQuoteNumber))
                    {
                        searchParams.WhereClauses.Add("DealerVendorQuotes.DealerVendorQuoteNumber LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(sVendorQuoteNumber).Trim() + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("DealerVendorQuotes.DealerVendorQuoteNumber = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sVendorQuoteNumber.Trim()) + "'");
                    }
                    bHasDealerVendorQuoteStatement = true;
                }
            }

            //two step dealer
            if (twoStepCompanyID != Guid.Empty)
            {
                // An explicitly chosen company restricts the results to that single
                // TwoStepCompanyID, and the user's company list is not consulted.
                searchParams.WhereClauses.Add(archiveTable + ".TwoStepCompanyID = '" + twoStepCompanyID.ToString() + "'");
            }
            else if (twoStepCompaniesForUser.Count > 0)
            {
                // GetTwoStepCompanyIDsForSQL supplies the text placed inside IN ( ... ), built for
                // SqlServer. When the user has no two-step companies and none was chosen, no
                // two-step clause is added.
                string sInIDs = twoStepCompaniesForUser.GetTwoStepCompanyIDsForSQL(DataProviderType.SqlServer);
                if (!m_bIsTwoStepUser)
                {
                    // Users who are not two-step users themselves also see quotes with no two-step
                    // company, alongside quotes of their listed companies.
                    searchParams.WhereClauses.Add("(" + archiveTable + ".TwoStepCompanyID IS NULL OR " + archiveTable + ".TwoStepCompanyID IN (" + sInIDs + ")) ");
                }
                else
                {
                    // Two-step users see only quotes that belong to one of their listed companies;
                    // quotes with a null TwoStepCompanyID are left out.
                    searchParams.WhereClauses.Add(archiveTable + ".TwoStepCompanyID IN (" + sInIDs + ") ");
                }
            }

            if (sUser != string.Empty)
            {
                // A GUID is compared with UserID on the chosen quote table, which needs no join
                // and works for live and archive searches alike.
                if (CheckIfGuid(sUser))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".UserID = " + "'" + sUser + "'");
                }
                else if (!m_bSearchArchive)
                {
                    // The name match and the Users join flag are produced only for live searches.
                    // In archive mode a non-GUID user value adds no clause.
                    if (SQLHelper.NeedsLikeClause(sUser))
                    {
                        searchParams.WhereClauses.Add("Users.UserName LIKE " + "'" + SQLHelper.MakeSQLStatementForWildCardSearch(sUser).Trim() + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("Users.UserName = " + "'" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sUser.Trim()) + "'");
                    }
                    bHasUserStatement = true;
                }
            }
            // Trim().Length ignores a value made only of spaces. This and the following
            // quote-level text fields compare columns of the chosen quote table directly, so they
            // raise no join flag.
            if (sPONumber.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sPONumber))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".PONumber LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(sPONumber).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".PONumber = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sPONumber.Trim()) + "'");
                }
            }

            // Same LIKE-or-equals pattern on the DealerPONumber column of the chosen table.
            if (sDealerPONumber.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sDealerPONumber))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".DealerPONumber LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(sDealerPONumber).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".DealerPONumber = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sDealerPONumber.Trim()) + "'");
                }
            }

            // ------------------
            if (sIntegrationID.Trim().Length > 0)
            {
                // On the LIKE branch the value passes through MakeSQLStatementForWildCardSearch
                // before trimming. The equality branch trims first and uses
                // MakeSQLStatementSafeQuotesAllowed, a shape shared by most quote-level fields
                // that follow.
                if (SQLHelper.NeedsLikeClause(sIntegrationID))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationID LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sIntegrationID)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationID = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sIntegrationID.Trim()) + "'");
                }
            }

            // IntegrationID2 follows the same two branches on its own column.
            if (sIntegrationID2.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sIntegrationID2))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationID2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sIntegrationID2)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationID2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sIntegrationID2.Trim()) + "'");
                }
            }

            // ------------------
            if (eCustomStatus > CustomQuoteStatus.None)
            {
                // The custom status is written into Field1 by its enum member name, so a member
                // named Sold yields Field1 = 'Sold'. Field1 is also the column the Lot filter
                // compares.
                searchParams.WhereClauses.Add(archiveTable + ".Field1 = '" + eCustomStatus.ToString().Trim() + "'");
            }
            // ------------------

            if (sQuoteNumber.Trim().Length > 0)
            {
                // The clause is built into a local first and then added once, whichever branch
                // produced it.
                string quoteNumberWhere;
                if (SQLHelper.NeedsLikeClause(sQuoteNumber))
                {
                    quoteNumberWhere = archiveTable + ".QuoteNumber LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sQuoteNumber)).Trim() + "'";
                }
                else
                {
                    quoteNumberWhere = archiveTable + ".QuoteNumber = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sQuoteNumber.Trim()) + "'";
                }
                searchParams.WhereClauses.Add(quoteNumberWhere);
            }

            // ProjectName is matched on the chosen quote table with the same two branches.
            if (sProjectName.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sProjectName))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".ProjectName LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sProjectName)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".ProjectName = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sProjectName.Trim()) + "'");
                }
            }

            if (sTabletQuoteType.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sTabletQuoteType))
                {
                    // ISNULL maps a null TabletQuoteType to 0 before comparing, so a search for 0
                    // also returns quotes that have no tablet type.
                    searchParams.WhereClauses.Add("ISNULL(" + archiveTable + ".TabletQuoteType,0) LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sTabletQuoteType)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("ISNULL(" + archiveTable + ".TabletQuoteType,0) = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sTabletQuoteType.Trim()) + "'");
                }
            }

            // TeamMember is a column of the chosen quote table, so this filter needs no join.
            if (sTeamMember.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sTeamMember))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".TeamMember LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sTeamMember)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".TeamMember = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sTeamMember.Trim()) + "'");
                }
            }


            // Special considerations and notes below use the same LIKE-or-equals shape on their
            // own quote-table columns.
            if (sIntegrationSpecialConsiderations.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sIntegrationSpecialConsiderations))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationSpecialConsiderations LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sIntegrationSpecialConsiderations)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationSpecialConsiderations = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sIntegrationSpecialConsiderations.Trim()) + "'");
                }
            }

            if (sIntegrationNotes.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sIntegrationNotes))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationNotes LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sIntegrationNotes)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".IntegrationNotes = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sIntegrationNotes.Trim()) + "'");
                }
            }

            if (sProductCategory.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sProductCategory))
                {
                    // Product category lives in WBCProductCategoryToQuote. Either branch raises
                    // bHasCategoryStatement, which becomes a left join and not an inner join.
                    searchParams.WhereClauses.Add("WBCProductCategoryToQuote.ProductCategory LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sProductCategory)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(" WBCProductCategoryToQuote.ProductCategory = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sProductCategory.Trim()) + "'");
                }
                bHasCategoryStatement = true;
            }

            // Each job field below compares a CustomerProjectInformation column and raises the
            // same bHasJobStatement flag. Any number of job filters therefore still leads to a
            // single left-join bit.
            if (sJobName.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobName))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobName LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobName)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobName = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobName.Trim()) + "'");
                }
                bHasJobStatement = true;
            }



            // Same as JobName, on the JobName2 column.
            if (sJobName2.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobName2))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobName2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobName2)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobName2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobName2.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            // Address, city, state and zip fields repeat the shape on their own
            // CustomerProjectInformation columns.
            if (sJobAddress.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobAddress))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobAddress LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobAddress)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobAddress = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobAddress.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobAddress2.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobAddress2))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobAddress2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobAddress2)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobAddress2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobAddress2.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobCity.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobCity))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobCity LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobCity)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobCity = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobCity.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobState.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobState))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobState LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobState)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobState = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobState.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobZip.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobZip))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobZip LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobZip)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobZip = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobZip.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            // The phone, fax and email job fields follow the identical pattern, each raising
            // bHasJobStatement.
            if (sJobPhone.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobPhone))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobPhone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobPhone)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobPhone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobPhone.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobBusinessPhone.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobBusinessPhone))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobBusinessPhone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobBusinessPhone)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobBusinessPhone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobBusinessPhone.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobBusinessPhone2.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobBusinessPhone2))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobBusinessPhone2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobBusinessPhone2)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobBusinessPhone2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobBusinessPhone2.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobMobilePhone.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobMobilePhone))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobMobilePhone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobMobilePhone)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobMobilePhone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobMobilePhone.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobMobilePhone2.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobMobilePhone2))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobMobilePhone2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobMobilePhone2)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobMobilePhone2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobMobilePhone2.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobFax.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobFax))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobFax LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobFax)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobFax = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobFax.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            if (sJobEmail.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sJobEmail))
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobEmail LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sJobEmail)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add("CustomerProjectInformation.JobEmail = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sJobEmail.Trim()) + "'");
                }
                bHasJobStatement = true;
            }

            // Adds a site measurement date range, passed as two DateTime parameters and not as
            // literal text.
            if (sSiteMeasurementDateWithin.Trim().Length > 0)
            {
                // The text is split on single spaces and needs at least three tokens. Token 0 is
                // the start, token 2 is the end and token 1 is skipped, so "a to b" works, while a
                // single date adds no clause.
                string[] moveDateStrings = sSiteMeasurementDateWithin.Trim().Split(' ');

                if (moveDateStrings.Length > 2)
                {
                    // Convert.ToDateTime uses the current culture and throws FormatException on a
                    // token it cannot read.
                    DateTime dtStart = Convert.ToDateTime(moveDateStrings[0]);
                    DateTime dtEnd = Convert.ToDateTime(moveDateStrings[2]);

                    // When the end's default string form shows midnight as "12:00:00 AM", the
                    // replacement re-parses it as 11:59:59 PM. The inclusive range then covers the
                    // whole end day; if the text differs, dtEnd stays at midnight.
                    dtEnd = Convert.ToDateTime(dtEnd.ToString().Replace("12:00:00 AM", "11:59:59 PM"));

                    // The parameter names here must match those in the Between clause added below.
                    // Each range uses its own names, so several ranges can appear in one query
                    // without clashing.
                    SqlParameterInfo parameterInfo = new SqlParameterInfo();

                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@SiteMeasurementStartDate";
                    parameterInfo.Value = dtStart;
                    searchParams.SqlParameters.Add(parameterInfo);

                    parameterInfo = new SqlParameterInfo();
                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@SiteMeasurementEndDate";
                    parameterInfo.Value = dtEnd;
                    searchParams.SqlParameters.Add(parameterInfo);

                    // Between is inclusive at both ends, so both the start at midnight and the
                    // adjusted end match.
                    searchParams.WhereClauses.Add(archiveTable + ".SiteMeasurementDate Between @SiteMeasurementStartDate AND @SiteMeasurementEndDate");
                }
            }

            // The follow-up range uses the same three-token format and end-of-day handling, with
            // its own @Followup parameter names.
            if (sFollowupDateWithin.Trim().Length > 0)
            {
                string[] moveDateStrings = sFollowupDateWithin.Trim().Split(' ');

                if (moveDateStrings.Length > 2)
                {
                    DateTime dtStart = Convert.ToDateTime(moveDateStrings[0]);
                    DateTime dtEnd = Convert.ToDateTime(moveDateStrings[2]);

                    dtEnd = Convert.ToDateTime(dtEnd.ToString().Replace("12:00:00 AM", "11:59:59 PM"));

                    SqlParameterInfo parameterInfo = new SqlParameterInfo();

                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@FollowupStartDate";
                    parameterInfo.Value = dtStart;
                    searchParams.SqlParameters.Add(parameterInfo);

                    parameterInfo = new SqlParameterInfo();
                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@FollowupEndDate";
                    parameterInfo.Value = dtEnd;
                    searchParams.SqlParameters.Add(parameterInfo);

                    searchParams.WhereClauses.Add(archiveTable + ".FollowupDate Between @FollowupStartDate AND @FollowupEndDate");
                }
            }


            // YearBuilt is filtered as a full date range in the same three-token format, so a lone
            // year with no spaces adds no clause.
            if (sYearBuilt.Trim().Length > 0)
            {
                string[] moveDateStrings = sYearBuilt.Trim().Split(' ');

                if (moveDateStrings.Length > 2)
                {
                    DateTime dtStart = Convert.ToDateTime(moveDateStrings[0]);
                    DateTime dtEnd = Convert.ToDateTime(moveDateStrings[2]);

                    dtEnd = Convert.ToDateTime(dtEnd.ToString().Replace("12:00:00 AM", "11:59:59 PM"));

                    SqlParameterInfo parameterInfo = new SqlParameterInfo();

                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@YearBuiltStartDate";
                    parameterInfo.Value = dtStart;
                    searchParams.SqlParameters.Add(parameterInfo);

                    parameterInfo = new SqlParameterInfo();
                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@YearBuiltEndDate";
                    parameterInfo.Value = dtEnd;
                    searchParams.SqlParameters.Add(parameterInfo);

                    searchParams.WhereClauses.Add(archiveTable + ".YearBuilt Between @YearBuiltStartDate AND @YearBuiltEndDate");
                }
            }

            //----------------------

            if (sQuoteName.Trim().Length > 0)
            {
                // QuoteName and QuoteAddress use the same two branches on columns of the chosen
                // quote table.
                if (SQLHelper.NeedsLikeClause(sQuoteName))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".QuoteName LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sQuoteName)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".QuoteName = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sQuoteName.Trim()) + "'");
                }
            }
            if (sQuoteAddress.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sQuoteAddress))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".QuoteAddress LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sQuoteAddress)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".QuoteAddress = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sQuoteAddress.Trim()) + "'");
                }
            }

            // Here the test is negated, so the equality branch comes first. Both branches raise
            // the client join flag because the column belongs to Clients.
            if (sClientIntegrationID.Trim().Length > 0)
            {
                if (!SQLHelper.NeedsLikeClause(sClientIntegrationID))
                {
                    // The N prefix makes the literal a Unicode string in SQL Server; the trailing
                    // space is part of the clause text.
                    searchParams.WhereClauses.Add("Clients.IntegrationID = N'" +
                        SQLHelper.MakeSQLStatementSafeQuotesAllowed(sClientIntegrationID.Trim()) + "' ");
                }
                else
                {
                    searchParams.WhereClauses.Add("Clients.IntegrationID LIKE N'" +
                        SQLHelper.MakeSQLStatementForWildCardSearch(sClientIntegrationID).Trim() + "' ");
                }
                bHasClientStatement = true;
            }
            if (sClientIntegrationID2.Trim().Length > 0)
            {
                if (!SQLHelper.NeedsLikeClause(sClientIntegrationID2))
                {
                    searchParams.WhereClauses.Add("Clients.IntegrationID2 = N'" +
                        SQLHelper.MakeSQLStatementSafeQuotesAllowed(sClientIntegrationID2.Trim()) + "' ");
                }
                else
                {
                    searchParams.WhereClauses.Add("Clients.IntegrationID2 LIKE N'" +
                        SQLHelper.MakeSQLStatementForWildCardSearch(sClientIntegrationID2).Trim() + "' ");
                }
                bHasClientStatement = true;
            }

            // Lot is compared with Field1, the same column the custom quote status uses, so both
            // filters may constrain Field1 in one search.
            if (sLot.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sLot))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field1 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sLot)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field1 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sLot.Trim()) + "'");
                }
            }
            if (sBlock.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sBlock))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sBlock)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sBlock.Trim()) + "'");
                }
            }
            if (sModel.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sModel))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field3 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sModel)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field3 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sModel.Trim()) + "'");
                }
            }
            if (sField4.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sField4))
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field4 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementForWildCardSearch(sField4)).Trim() + "'");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".Field4 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sField4.Trim()) + "'");
                }
            }
            // The creation-date range uses the generic @StartDate and @EndDate names; nothing else
            // in this method adds parameters under those names.
            if (sCreationDate.Trim().Length > 0)
            {
                string[] moveDateStrings = sCreationDate.Trim().Split(' ');

                if (moveDateStrings.Length > 2)
                {
                    DateTime dtStart = Convert.ToDateTime(moveDateStrings[0]);
                    DateTime dtEnd = Convert.ToDateTime(moveDateStrings[2]);
                    // Adding one day and subtracting one second turns a midnight end into 23:59:59
                    // of the same day, so quotes created at any time on the end day fall inside
                    // the range.
                    dtEnd = dtEnd.AddDays(1).AddSeconds(-1);

                    SqlParameterInfo parameterInfo = new SqlParameterInfo();

                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@StartDate";
                    parameterInfo.Value = dtStart;
                    searchParams.SqlParameters.Add(parameterInfo);

                    parameterInfo = new SqlParameterInfo();
                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@EndDate";
                    parameterInfo.Value = dtEnd;
                    searchParams.SqlParameters.Add(parameterInfo);

                    searchParams.WhereClauses.Add(archiveTable + ".CreationDate Between @StartDate AND @EndDate");
                }
            }

            // The last-server-update range has the same three-token format but widens its end
            // differently.
            if (sLastServerUpdate.Trim().Length > 0)
            {
                string[] moveDateStrings = sLastServerUpdate.Trim().Split(' ');

                if (moveDateStrings.Length > 2)
                {
                    DateTime dtStart = Convert.ToDateTime(moveDateStrings[0]);
                    DateTime dtEnd = Convert.ToDateTime(moveDateStrings[2]);
                    // The end moves a full day forward to the next midnight. Because Between
                    // includes its end, a row stamped exactly at that midnight also matches.
                    dtEnd = dtEnd.AddDays(1);

                    SqlParameterInfo parameterInfo = new SqlParameterInfo();

                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@LastUpdatedStartDate";
                    parameterInfo.Value = dtStart;
                    searchParams.SqlParameters.Add(parameterInfo);

                    parameterInfo = new SqlParameterInfo();
                    parameterInfo.Type = SqlDbType.DateTime;
                    parameterInfo.Name = "@LastUpdatedEndDate";
                    parameterInfo.Value = dtEnd;
                    searchParams.SqlParameters.Add(parameterInfo);

                    searchParams.WhereClauses.Add(archiveTable + ".LastServerUpdate Between @LastUpdatedStartDate AND @LastUpdatedEndDate");
                }
            }

            // This filter does not depend on archive mode and is passed as a DateTime parameter.
            if (earliestLRD != DateTime.MaxValue)
            {
                SqlParameterInfo parameterInfo = new SqlParameterInfo();
                parameterInfo.Type = SqlDbType.DateTime;
                parameterInfo.Name = "@EarliestLRD";
                parameterInfo.Value = earliestLRD;
                searchParams.SqlParameters.Add(parameterInfo);
                // The NOT ... < form keeps rows whose EarliestLRD is on or after the filter value.
                // Rows with a null EarliestLRD are kept through the IS NULL test.
                searchParams.WhereClauses.Add("(" + archiveTable + ".EarliestLRD is null or (not " + archiveTable + ".EarliestLRD < @EarliestLRD)) ");
            }

            if (sHasLinesThatHaveNotBeenOrdered.Trim().Length > 0)
            {
                // bool.Parse accepts True or False in any letter case, and Convert.ToInt32 turns
                // the result into 1 or 0 for the comparison. Any other text throws
                // FormatException.
                searchParams.WhereClauses.Add(" " + archiveTable + ".HasLinesThatHaveNotBeenOrdered = " + Convert.ToInt32(bool.Parse(sHasLinesThatHaveNotBeenOrdered)) + " ");
            }

            if (sHasNoManufacturerLines.Trim().Length > 0)
            {
                // Same True/False to 1/0 conversion for HasNoManufacturerLines.
                searchParams.WhereClauses.Add(" " + archiveTable + ".HasNoManufacturerLines = " + Convert.ToInt32(bool.Parse(sHasNoManufacturerLines)) + " ");
            }

            if (sContactName.Trim().Length > 0)
            {
                if (SQLHelper.NeedsLikeClause(sContactName))
                {
                    // The contact name is upper-cased before it is matched, in both branches.
                    searchParams.WhereClauses.Add(archiveTable + ".ContactName LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(sContactName).ToUpper().Trim() + "' ");
                }
                else
                {
                    searchParams.WhereClauses.Add(archiveTable + ".ContactName = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(sContactName.ToUpper().Trim()) + "' ");
                }
            }

            if (gCustomerContactID != Guid.Empty)
            {
                // The GUID is written in its default hyphenated form inside single quotes.
                searchParams.WhereClauses.Add(archiveTable + ".CustomerContactID = '" + gCustomerContactID.ToString() + "' ");
            }

            if (sQuoteShell.Trim().Length > 0)
            {
                // QuoteShell uses the same bool.Parse conversion to 1 or 0, and the same exception
                // on other text.
                searchParams.WhereClauses.Add(" " + archiveTable + ".QuoteShell = " + Convert.ToInt32(bool.Parse(sQuoteShell)) + " ");
            }

            //--------------------------
            //Brand Permissions
            //---------------------------
            if (!m_bSearchArchive)
            {
                // The brand check runs only for live searches, and only when the user's security
                // string carries HideLinesForInaccessibleBrands. Its subquery is tied to
                // Quotes.QuoteID by name.
                if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(m_sUserSecurity, "HideLinesForInaccessibleBrands")) //has brand item security
                {
                    // Without a configuration object the filter type is None, which skips the
                    // check.
                    BrandFilterType brandFilter = m_oAppConfig != null ? m_oAppConfig.BrandFilter : BrandFilterType.None;
                    if (brandFilter != BrandFilterType.None)
                    {
                        // Brand access is restricted. Don't show quotes that don't have any lines the user has access to.
                        string accessCheckWhereClause = "EXISTS (SELECT 1 FROM LineItemMaster LIMACCCHECK WHERE LIMACCCHECK.QuoteID = Quotes.QuoteID ";

                        // Only these two filter types add the brand test. For any other non-None
                        // type, the EXISTS only requires the quote to have at least one line item.
                        if (brandFilter == BrandFilterType.ShowItemsWithNoBrands_RestrictedToAssociatedBrands ||
                            brandFilter == BrandFilterType.ShowOnlyAssociatedBrands)
                        {
                            // A line with no BrandID is compared as 0. The subquery lists the
                            // brand IDs linked to the searching user in UsersToBrands.
                            accessCheckWhereClause += " AND " +
                            "ISNULL(LIMACCCHECK.BrandID, 0) IN (SELECT BrandID FROM UsersToBrands WHERE UserID = @UserID) ";

                            // The user ID travels as a UniqueIdentifier parameter. Its value is
                            // the UserID stored on searchParams near the top.
                            SqlParameterInfo parameterInfo = new SqlParameterInfo();
                            parameterInfo.Type = SqlDbType.UniqueIdentifier;
                            parameterInfo.Name = "@UserID";
                            parameterInfo.Value = searchParams.UserID;
                            searchParams.SqlParameters.Add(parameterInfo);
                        }

                        // The closing parenthesis ends the EXISTS subquery opened above, in both
                        // the branded and the unbranded form.
                        accessCheckWhereClause += ")";

                        searchParams.WhereClauses.Add(accessCheckWhereClause);
                    }
                }
            }


            if (iChildType > -1)
            {
                // ChildType is matched exactly, using the integer parsed in the loop.
                searchParams.WhereClauses.Add(archiveTable + ".ChildType = " + iChildType.ToString());
            }

            // HasShippingFields decides whether any shipping clause is built. When it reports
            // true, the QuoteShippingAddress join flag is raised even in archive mode.
            if (oShippingAddress.HasShippingFields())
            {
                bHasQuoteShippingAddress = true;

                if (oShippingAddress.Name.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Name))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Name LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Name.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Name = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Name.Trim()) + "'");
                    }
                }

                if (oShippingAddress.Address1.Length > 0)
                {
                    // In archive mode, Address1 is matched against the single QuoteShippingAddress
                    // column of the archive table. Live searches use
                    // QuoteShippingAddress.Address1.
                    if (m_bSearchArchive)
                    {
                        if (SQLHelper.NeedsLikeClause(oShippingAddress.Address1))
                        {
                            searchParams.WhereClauses.Add(archiveTable + ".QuoteShippingAddress LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Address1.Trim()) + "'");
                        }
                        else
                        {
                            searchParams.WhereClauses.Add(archiveTable + ".QuoteShippingAddress = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Address1.Trim()) + "'");
                        }
                    }
                    else
                    {
                        if (SQLHelper.NeedsLikeClause(oShippingAddress.Address1))
                        {
                            searchParams.WhereClauses.Add("QuoteShippingAddress.Address1 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Address1.Trim()) + "'");
                        }
                        else
                        {
                            searchParams.WhereClauses.Add("QuoteShippingAddress.Address1 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Address1.Trim()) + "'");
                        }
                    }
                }
                // The remaining shipping fields compare QuoteShippingAddress columns, with the
                // value trimmed before it reaches SQLHelper.
                if (oShippingAddress.Address2.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Address2))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Address2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Address2.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Address2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Address2.Trim()) + "'");
                    }
                }
                if (oShippingAddress.Address3.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Address3))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Address3 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Address3.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Address3 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Address3.Trim()) + "'");
                    }
                }
                if (oShippingAddress.City.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.City))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.City LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.City.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.City = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.City.Trim()) + "'");
                    }
                }
                if (oShippingAddress.County.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.County))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.County LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.County.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.County = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.County.Trim()) + "'");
                    }
                }
                if (oShippingAddress.PostalCode.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.PostalCode))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.PostalCode LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.PostalCode.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.PostalCode = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.PostalCode.Trim()) + "'");
                    }
                }
                if (oShippingAddress.State.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.State))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.State LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.State.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.State = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.State.Trim()) + "'");
                    }
                }
                if (oShippingAddress.Country.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Country))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Country LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Country.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Country = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Country.Trim()) + "'");
                    }
                }
                if (oShippingAddress.Phone.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Phone))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Phone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Phone.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Phone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Phone.Trim()) + "'");
                    }
                }
                if (oShippingAddress.MobilePhone.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.MobilePhone))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.MobilePhone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.MobilePhone.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.MobilePhone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.MobilePhone.Trim()) + "'");
                    }
                }
                if (oShippingAddress.Email.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Email))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Email LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Email.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Email = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Email.Trim()) + "'");
                    }
                }
                if (oShippingAddress.Fax.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.Fax))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Fax LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Fax.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.Fax = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Fax.Trim()) + "'");
                    }
                }
                if (oShippingAddress.Lot.Length > 0)
                {
                    // Lot follows the same split: archive searches use the Lot column of the
                    // archive table, and live searches use QuoteShippingAddress.Lot.
                    if (m_bSearchArchive)
                    {
                        if (SQLHelper.NeedsLikeClause(oShippingAddress.Lot))
                        {
                            searchParams.WhereClauses.Add(archiveTable + ".Lot LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Lot.Trim()) + "'");
                        }
                        else
                        {
                            searchParams.WhereClauses.Add(archiveTable + ".Lot = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Lot.Trim()) + "'");
                        }
                    }
                    else
                    {
                        if (SQLHelper.NeedsLikeClause(oShippingAddress.Lot))
                        {
                            searchParams.WhereClauses.Add("QuoteShippingAddress.Lot LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.Lot.Trim()) + "'");
                        }
                        else
                        {
                            searchParams.WhereClauses.Add("QuoteShippingAddress.Lot = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.Lot.Trim()) + "'");
                        }
                    }
                }
                if (oShippingAddress.CustomField1.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.CustomField1))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.CustomField1 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.CustomField1.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.CustomField1 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.CustomField1.Trim()) + "'");
                    }
                }
                if (oShippingAddress.CustomField2.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.CustomField2))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.CustomField2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.CustomField2.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.CustomField2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.CustomField2.Trim()) + "'");
                    }
                }
                if (oShippingAddress.CustomField3.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oShippingAddress.CustomField3))
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.CustomField3 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oShippingAddress.CustomField3.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteShippingAddress.CustomField3 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oShippingAddress.CustomField3.Trim()) + "'");
                    }
                }
            }

            // HasBillingInfo gates the billing clauses and the QuoteBillingAddress join flag, in
            // the same way HasShippingFields does for shipping.
            if (oBillAddress.HasBillingInfo)
            {
                bHasQuoteBillingAddress = true;

                if (oBillAddress.Name.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Name))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Name LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Name.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Name = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Name.Trim()) + "'");
                    }
                }
                if (oBillAddress.Address1.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Address1))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Address1 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Address1.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Address1 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Address1.Trim()) + "'");
                    }
                }
                if (oBillAddress.Address2.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Address2))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Address2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Address2.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Address2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Address2.Trim()) + "'");
                    }
                }
                if (oBillAddress.Address3.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Address3))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Address3 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Address3.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Address3 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Address3.Trim()) + "'");
                    }
                }
                if (oBillAddress.City.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.City))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.City LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.City.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.City = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.City.Trim()) + "'");
                    }
                }
                if (oBillAddress.County.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.County))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.County LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.County.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.County = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.County.Trim()) + "'");
                    }
                }
                if (oBillAddress.PostalCode.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.PostalCode))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.PostalCode LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.PostalCode.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.PostalCode = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.PostalCode.Trim()) + "'");
                    }
                }
                if (oBillAddress.State.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.State))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.State LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.State.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.State = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.State.Trim()) + "'");
                    }
                }
                if (oBillAddress.Country.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Country))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Country LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Country.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Country = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Country.Trim()) + "'");
                    }
                }
                if (oBillAddress.Phone.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Phone))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Phone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Phone.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Phone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Phone.Trim()) + "'");
                    }
                }
                if (oBillAddress.MobilePhone.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.MobilePhone))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.MobilePhone LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.MobilePhone.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.MobilePhone = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.MobilePhone.Trim()) + "'");
                    }
                }
                if (oBillAddress.Email.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Email))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Email LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Email.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Email = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Email.Trim()) + "'");
                    }
                }
                if (oBillAddress.Fax.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.Fax))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Fax LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.Fax.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.Fax = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.Fax.Trim()) + "'");
                    }
                }
                if (oBillAddress.CustomField1.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.CustomField1))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.CustomField1 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.CustomField1.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.CustomField1 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.CustomField1.Trim()) + "'");
                    }
                }
                if (oBillAddress.CustomField2.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.CustomField2))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.CustomField2 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.CustomField2.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.CustomField2 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.CustomField2.Trim()) + "'");
                    }
                }
                if (oBillAddress.CustomField3.Length > 0)
                {
                    if (SQLHelper.NeedsLikeClause(oBillAddress.CustomField3))
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.CustomField3 LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(oBillAddress.CustomField3.Trim()) + "'");
                    }
                    else
                    {
                        searchParams.WhereClauses.Add("QuoteBillingAddress.CustomField3 = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(oBillAddress.CustomField3.Trim()) + "'");
                    }
                }
            }


            // BuildSoldToAddressSQL adds clauses for the given table and AddressInfo. Its bool
            // result becomes the join flag for that table, so the three calls must finish before
            // the join flags are applied.
            bHasSoldToBillingAddress = BuildSoldToAddressSQL(searchParams, "QuoteSoldToBillingAddress", oQBI_Address);
            bHasShippingAddressStatement = BuildSoldToAddressSQL(searchParams, "QuoteSoldToShippingAddress", oQSI_Address);
            bHasJobInfoAddressStatement = BuildSoldToAddressSQL(searchParams, "QuoteSoldToJobInfoAddress", oJobInfo_Address);



            // Each raised flag adds its bit with OR, so several joins accumulate. These steps run
            // last so that every clause above has had the chance to set its flag.
            if (bHasClientStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_CLIENTS;
            }
            if (bHasDealerVendorStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_DEALER_VENDORS;
            }
            if (bHasLineItemDealerVendorStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_LINE_ITEM_MASTER;
            }
            if (bHasDealerVendorQuoteStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_DEALER_VENDOR_QUOTES;
            }
            if (bHasQuoteShippingAddress)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SHIPPING_ADDRESS;
            }
            if (bHasShippingAddressStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_SHIPPING_ADDRESS;
            }
            if (bHasQuoteBillingAddress)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_BILLING_ADDRESS;
            }
            if (bHasSoldToBillingAddress)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_BILLING_ADDRESS;
            }
            if (bHasUserStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_USERS;
            }
            if (bHasCategoryStatement)
            {
                // Product category and customer project information are left joins. The other
                // flagged tables use inner joins, according to their SearchJoins names.
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.LEFT_JOIN_PRODUCT_CATEGORY_TO_QUOTE;
            }
            if (bHasJobStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.LEFT_JOIN_CUSTOMER_PROJECT_INFORMATION;
            }
            if (bHasJobInfoAddressStatement)
            {
                searchParams.RequiredJoins |= SqlSearchParameters.SearchJoins.INNER_JOIN_QUOTE_SOLD_TO_JOB_INFO_ADDRESS;
            }
            // Results are ordered newest first by CreationDate of the chosen quote table.
            searchParams.OrderByClause = " Order By " + archiveTable + ".CreationDate DESC ";

            // The caller receives clauses, parameters, join bits and ordering; the query text
            // itself is not assembled here.
            return searchParams;
        }
    }
}
