/*
 * Wraps a set of remote data calls for quotes, configurators, clients, messages of the day, tax
 * codes and lookups, so that each call survives one token failure. Most public overrides call
 * SetContext and then a same-named method ending in P. They then ask InvalidToken whether that
 * call was rejected. If it was, they call InitializeRemoteComponent(true) and repeat the P call
 * once, and a second rejection throws the exception built by
 * CommonFunctions.CreateInvalidTokenMessageException. A few overrides skip this path: some return
 * a fresh object when handed an empty id or zero, and some call m_oRemoteDataAccessSQL directly
 * without the token check.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.IDataAccess;
using System.Data;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL
        , ZALDETIA.UserManagement.IUserManagementDataAccess
    {
        #region Config Functions
        /// <summary>
        /// Returns the configurator list, passing IncludeTestPK and LCID unchanged to the
        /// two-argument GetAllConfiguratorsP; LCID is nullable and a null is forwarded as is.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK, int? LCID)
        {
            // Each wrapper in this class that calls a P method calls SetContext before the first
            // attempt, so new wrappers should keep that order.
            SetContext();
            ZALDETIA.CommonLibrary.ConfiguratorStructList returnValue = GetAllConfiguratorsP(IncludeTestPK, LCID);
            // InvalidToken takes no arguments and is not given returnValue, so it reports state
            // left behind by the call just made; the first result is kept only when this returns
            // false.
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                // Second and last attempt, made after InitializeRemoteComponent(true); its result
                // replaces the first one, which is dropped.
                returnValue = GetAllConfiguratorsP(IncludeTestPK, LCID);
                if (InvalidToken())
                {
                    // Reached only when both attempts report an invalid token, so a single public
                    // call makes at most two P calls before the caller gets an exception instead
                    // of a value.
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        #endregion
        #region Config Functions
        /// <summary>
        /// A bare null argument binds to the single int? overload below, because the other overload
        /// also needs a bool, so this is the same as asking for all configurators with no LCID.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators()
        {
            return GetAllConfigurators(null);
        }

        /// <summary>
        /// Calls the single-argument GetAllConfiguratorsP, not the overload that takes
        /// IncludeTestPK, so no test flag is passed from here.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(int? LCID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.ConfiguratorStructList returnValue = GetAllConfiguratorsP(LCID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                // The retry uses the same LCID as the first attempt, null included.
                returnValue = GetAllConfiguratorsP(LCID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        #endregion

        #region Lookup Functions

        /// <summary>
        /// Runs the advanced quote search through SearchForQuoteP; the same SearchParams instance
        /// is passed to both attempts.
        /// </summary>
        public override ZALDETIA.CommonLibrary.AdvancedSearch.QuoteSearchResultList SearchForQuote(ZALDETIA.CommonLibrary.AdvancedSearch.SqlSearchParameters SearchParams)
        {
            SetContext();
            // The first result is replaced if the token check fails, so a caller never sees the
            // list returned by a rejected call.
            ZALDETIA.CommonLibrary.AdvancedSearch.QuoteSearchResultList returnValue = SearchForQuoteP(SearchParams);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = SearchForQuoteP(SearchParams);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        #endregion
        #region Security Functions
        /// <summary>
        /// Returns the string from GetUserSecurityP; no user id is passed from here, and a null or
        /// empty string from that method is returned unchanged.
        /// </summary>
        public override string GetUserSecurity()
        {
            SetContext();
            string returnValue = GetUserSecurityP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetUserSecurityP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Same flow as GetUserSecurity, scoped by ClientID; unlike GetCompanyList, a Guid.Empty
        /// ClientID is not filtered here and reaches GetUserClientSecurityP.
        /// </summary>
        public override string GetUserClientSecurity(Guid ClientID)
        {
            SetContext();
            string returnValue = GetUserClientSecurityP(ClientID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetUserClientSecurityP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;

        }
        #endregion
        #region Quote/Order Functions
        /// <summary>
        /// Returns the bool from CheckForPKVersionP for VersionID; a false from a rejected first
        /// attempt is not trusted and the check is repeated after reconnecting.
        /// </summary>
        public override bool CheckForPKVersion(System.Guid VersionID)
        {
            SetContext();
            bool returnValue = CheckForPKVersionP(VersionID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = CheckForPKVersionP(VersionID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// List overload: QuoteIDs goes to BuildQuoteTreeP unchanged, with no null or empty check
        /// here, and loadChildren is forwarded to both attempts.
        /// </summary>
        public override QuoteLimitedInfoList BuildQuoteTree(List<Guid> QuoteIDs, bool loadChildren)
        {
            SetContext();
            ZALDETIA.IDataAccess.QuoteLimitedInfoList returnValue = BuildQuoteTreeP(QuoteIDs, loadChildren);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = BuildQuoteTreeP(QuoteIDs, loadChildren);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// All four arguments go unchanged to both attempts; numberOfQuotesLimit is not checked
        /// here, so zero or a negative value reaches LoadQuoteDisplayInfoP as given.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, int numberOfQuotesLimit, List<Guid> QuoteIDs, bool loadRelatedQuotes)
        {
            SetContext();
            CommonLibrary.Quotation.ProjectGridDisplayQuoteInfoList returnValue = LoadQuoteDisplayInfoP(metaData, numberOfQuotesLimit, QuoteIDs, loadRelatedQuotes);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = LoadQuoteDisplayInfoP(metaData, numberOfQuotesLimit, QuoteIDs, loadRelatedQuotes);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Single-quote overload of BuildQuoteTree that returns one QuoteLimitedInfo instead of a
        /// list; QuoteID is not checked against Guid.Empty.
        /// </summary>
        public override QuoteLimitedInfo BuildQuoteTree(Guid QuoteID, bool loadChildren)
        {
            SetContext();
            QuoteLimitedInfo returnValue = BuildQuoteTreeP(QuoteID, loadChildren);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = BuildQuoteTreeP(QuoteID, loadChildren);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        #endregion
        #region MessageOfTheDay
        /// <summary>
        /// Loads the full message-of-the-day list from GetAllMessageOfTheDayP with no filter
        /// arguments.
        /// </summary>
        public override CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList GetAllMessageOfTheDay()
        {
            SetContext();
            CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList returnValue = GetAllMessageOfTheDayP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetAllMessageOfTheDayP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Returns nothing, so any effect comes from what GetMessageOfTheDayToApplicationsP does
        /// with MOTDList.
        /// </summary>
        public override void GetMessageOfTheDayToApplications(CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList MOTDList)
        {
            // A null list or one with Count 0 returns at once, so neither SetContext nor any
            // remote call runs; for example an empty list makes this a no-op.
            if (MOTDList != null && MOTDList.Count > 0)
            {
                SetContext();
                GetMessageOfTheDayToApplicationsP(MOTDList);
                if (InvalidToken())
                {
                    //reconnect and retry
                    this.InitializeRemoteComponent(true);
                    // The retry passes the same MOTDList instance that the first attempt received.
                    GetMessageOfTheDayToApplicationsP(MOTDList);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
            }
        }
        #endregion
        /// <summary>
        /// Returns the int count from MessageOfTheDayCountP for userID; an int cannot be null, so
        /// the caller always gets a number or an exception.
        /// </summary>
        public override int MessageOfTheDayCount(Guid userID)
        {
            SetContext();
            int returnValue = MessageOfTheDayCountP(userID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = MessageOfTheDayCountP(userID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        #region MessageOfTheDay
        /// <summary>
        /// Write operation: when the first attempt reports an invalid token,
        /// AddEditMessageOfTheDayP is called a second time with the same MOTD after reconnecting,
        /// so the write is issued twice in that case.
        /// </summary>
        public override void AddEditMessageOfTheDay(CommonLibrary.MessageOfTheDay.clsMessageOfTheDay MOTD)
        {
            SetContext();
            AddEditMessageOfTheDayP(MOTD);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                AddEditMessageOfTheDayP(MOTD);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Delete by MessageID; as with the other void wrappers, a rejected first attempt leads to
        /// a second DeleteMessageOfTheDayP call with the same id.
        /// </summary>
        public override void DeleteMessageOfTheDay(Guid MessageID)
        {
            SetContext();
            DeleteMessageOfTheDayP(MessageID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                DeleteMessageOfTheDayP(MessageID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        /// <summary>
        /// Takes no arguments; the P method is called once, or twice when the first call reports an
        /// invalid token.
        /// </summary>
        public override void UpdateLastMsgOfTheDayUpdated()
        {
            SetContext();
            UpdateLastMsgOfTheDayUpdatedP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                UpdateLastMsgOfTheDayUpdatedP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        #endregion
        #region Archive/Restore
        /// <summary>
        /// Returns the string from GetArchiveQuoteNumberP for QuoteID; it is returned unchanged, so
        /// the caller gets a null or empty string if that method produces one.
        /// </summary>
        public override string GetArchiveQuoteNumber(Guid QuoteID)
        {
            SetContext();
            string returnValue = GetArchiveQuoteNumberP(QuoteID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetArchiveQuoteNumberP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return 
                returnValue;
        }

        /// <summary>
        /// Both attempts call RestoreQuoteFromArchiveP with QuoteNumber, and its bool result is the
        /// return value.
        /// </summary>
        public override bool RestoreQuoteFromArchive(string QuoteNumber, int? ThreadID, List<string> DatabasesWithStoredProcedureAlreadyGenerated)
        {
            SetContext();
            bool returnValue = RestoreQuoteFromArchiveP(QuoteNumber);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = RestoreQuoteFromArchiveP(QuoteNumber);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        #endregion
        #region GetQuoteInfo
        /// <summary>
        /// DateTime is a value type, so this never returns null; whatever GetShipDateP yields for
        /// the quote, including a default value, is returned as is.
        /// </summary>
        public override DateTime GetShipDate(Guid QuoteID)
        {
            SetContext();
            DateTime returnValue = GetShipDateP(QuoteID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetShipDateP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        /// <summary>
        /// Same flow as GetShipDate, reading the requested date through GetDateRequestedP.
        /// </summary>
        public override DateTime GetDateRequested(Guid QuoteID)
        {
            SetContext();
            DateTime returnValue = GetDateRequestedP(QuoteID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetDateRequestedP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Same flow as GetShipDate, reading the order date through GetOrderDateP.
        /// </summary>
        public override DateTime GetOrderDate(Guid QuoteID)
        {
            SetContext();
            DateTime returnValue = GetOrderDateP(QuoteID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetOrderDateP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        #endregion
        #region Configurator Functions


        /// <summary>
        /// Returns the ClientInfo from GetConfiguratorClientInfoP; a Guid.Empty ClientID is not
        /// intercepted here.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientInfo GetConfiguratorClientInfo(Guid ClientID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.ClientInfo returnValue = GetConfiguratorClientInfoP(ClientID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetConfiguratorClientInfoP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        /// <summary>
        /// Looks up shipping data by ShippingID through GetConfiguratorClientShippingInfoP, without
        /// the Guid.Empty guard used by GetDefaultShippingMethod.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientShippingInfo GetConfiguratorClientShippingInfo(Guid ShippingID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.ClientShippingInfo returnValue = GetConfiguratorClientShippingInfoP(ShippingID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetConfiguratorClientShippingInfoP(ShippingID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        /// <summary>
        /// All six arguments go unchanged to both attempts; forcedPromotions is not checked for
        /// null here, and EffectiveDate is passed as given.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientInformationPassedToConfigurator GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo, DateTime EffectiveDate, bool LoadWarranties, List<int> forcedPromotions)
        {
            SetContext();
            ZALDETIA.CommonLibrary.ClientInformationPassedToConfigurator returnValue = GetClientInformationPassedToConfiguratorP(ClientID, ClientShippingID, GetClientShippingInfo, EffectiveDate, LoadWarranties, forcedPromotions);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetClientInformationPassedToConfiguratorP(ClientID, ClientShippingID, GetClientShippingInfo, EffectiveDate, LoadWarranties, forcedPromotions);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        #endregion
        #region Users/Security Functions
        /// <summary>
        /// Forwards to the single-argument overload, so this call also gets SetContext and the
        /// reconnect-and-retry handling from that overload.
        /// </summary>
        public override string GetUserName(Guid UserID, SqlConnection conn, SqlTransaction trans)
        {
            return GetUserName(UserID);
        }

        /// <summary>
        /// Returns the name string from GetUserNameP; both overloads end here.
        /// </summary>
        public override string GetUserName(Guid UserID)
        {
            SetContext();
            string returnValue = GetUserNameP(UserID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetUserNameP(UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Write operation: categories for quoteID are saved through
        /// SaveTouchQuoteProductCategoriesP, and a rejected first attempt leads to a second save
        /// with the same arguments.
        /// </summary>
        public override void SaveTouchQuoteProductCategories(Guid quoteID, CommonLibrary.Quotation.TouchQuoteProductCategories categories)
        {
            SetContext();
            SaveTouchQuoteProductCategoriesP(quoteID, categories);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                SaveTouchQuoteProductCategoriesP(quoteID, categories);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }


        #endregion
        #region Global Common Functions
        /// <summary>
        /// Returns the MarkupTypes value from GetClientMarkupTypeP; being an enum, the result is
        /// never null.
        /// </summary>
        public override CommonLibrary.Quotation.MarkupTypes GetClientMarkupType(Guid ClientID)
        {
            SetContext();
            CommonLibrary.Quotation.MarkupTypes returnValue = GetClientMarkupTypeP(ClientID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetClientMarkupTypeP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }
        /// <summary>
        /// Returns the StatusTypes value from GetClientStatusP for ClientID, retried once on an
        /// invalid token.
        /// </summary>
        public override ZALDETIA.CommonLibrary.StatusTypes GetClientStatus(Guid ClientID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.StatusTypes returnValue = GetClientStatusP(ClientID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetClientStatusP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// SetContext runs before the guard, so it is called even when ShippingID is Guid.Empty and
        /// no remote call follows.
        /// </summary>
        public override System.Guid GetDefaultShippingMethod(System.Guid ShippingID)
        {
            SetContext();
            // A Guid.Empty ShippingID returns Guid.Empty without calling
            // GetDefaultShippingMethodP, so the caller cannot tell an empty input from an empty
            // result.
            if (ShippingID != Guid.Empty)
            {
                System.Guid returnValue = GetDefaultShippingMethodP(ShippingID);
                if (InvalidToken())
                {
                    //reconnect and retry
                    this.InitializeRemoteComponent(true);
                    returnValue = GetDefaultShippingMethodP(ShippingID);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return returnValue;
            }
            else
                return Guid.Empty;
        }

        /// <summary>
        /// Returns brands from GetAllBrandsP; ActiveBrandsOnly is forwarded unchanged to both
        /// attempts.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Brands.CPBrandList GetAllBrands(bool ActiveBrandsOnly)
        {
            SetContext();
            ZALDETIA.CommonLibrary.Brands.CPBrandList returnValue = GetAllBrandsP(ActiveBrandsOnly);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetAllBrandsP(ActiveBrandsOnly);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// All three int arguments go to GetBrandNameP in the same order on both attempts; none of
        /// them is range-checked here.
        /// </summary>
        public override string GetBrandName(Int32 ConfiguratorType, Int32 PKVersion, Int32 BrandID)
        {
            SetContext();
            string returnValue = GetBrandNameP(ConfiguratorType, PKVersion, BrandID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetBrandNameP(ConfiguratorType, PKVersion, BrandID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;
        }

        /// <summary>
        /// SetContext is called before the guard, as in GetDefaultShippingMethod.
        /// </summary>
        public override WeltaRia.WebCommon.TwoStepCompanyDataList GetCompanyList(Guid ClientID)
        {
            SetContext();
            // A Guid.Empty ClientID returns a new empty TwoStepCompanyDataList without a remote
            // call, so callers get an empty list rather than null for that input.
            if (ClientID != Guid.Empty)
            {
                WeltaRia.WebCommon.TwoStepCompanyDataList returnValue = GetCompanyListP(ClientID);
                if (InvalidToken())
                {
                    //reconnect and retry
                    this.InitializeRemoteComponent(true);
                    returnValue = GetCompanyListP(ClientID);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return returnValue;
            }
            else
                return new WeltaRia.WebCommon.TwoStepCompanyDataList();
        }
        /// <summary>
        /// SetContext is called first, whatever CompanyID holds.
        /// </summary>
        public override WeltaRia.WebCommon.TwoStepCompanyData GetCompany(Guid CompanyID)
        {
            SetContext();
            // A Guid.Empty CompanyID returns a newly constructed TwoStepCompanyData instead of
            // null, with no call to GetCompanyP.
            if (CompanyID!=Guid.Empty)
            {
                WeltaRia.WebCommon.TwoStepCompanyData returnValue = GetCompanyP(CompanyID);
                if (InvalidToken())
                {
                    //reconnect and retry
                    this.InitializeRemoteComponent(true);
                    returnValue = GetCompanyP(CompanyID);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return returnValue;
            }
            else
                return new WeltaRia.WebCommon.TwoStepCompanyData();
        }


        #region TwoStepPunchOut Functions
        /// <summary>
        /// Returns the hash code list for the line item masters of QuoteID, taken from
        /// GetHashCodesForLineItemMastersP.
        /// </summary>
        public override WeltaRia.WebCommon.LineItemMasterHashCodeList GetHashCodesForLineItemMasters(Guid QuoteID)
        {
            SetContext();
            WeltaRia.WebCommon.LineItemMasterHashCodeList returnValue = GetHashCodesForLineItemMastersP(QuoteID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetHashCodesForLineItemMastersP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Single-entry form of the method above, keyed by LineItemMasterID rather than by quote.
        /// </summary>
        public override WeltaRia.WebCommon.LineItemMasterHashCode GetHashCodeEntryForLineItemMaster(Guid LineItemMasterID)
        {
            SetContext();
            WeltaRia.WebCommon.LineItemMasterHashCode returnValue = GetHashCodeEntryForLineItemMasterP(LineItemMasterID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetHashCodeEntryForLineItemMasterP(LineItemMasterID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        #endregion
        /// <summary>
        /// Returns a DayOfWeek from GetShipDayP, a value type, so the result is never null.
        /// </summary>
        public override DayOfWeek GetShipDay(Guid ShippingID)
        {
            SetContext();
            DayOfWeek returnValue = GetShipDayP(ShippingID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetShipDayP(ShippingID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Returns the bool from HasShippingDayP for ShippingID; with no Guid.Empty guard here,
        /// that input reaches the P method.
        /// </summary>
        public override bool HasShippingDay(Guid ShippingID)
        {
            SetContext();
            bool returnValue = HasShippingDayP(ShippingID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = HasShippingDayP(ShippingID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Name and BrandID go to GetDiscountCodeDescriptionP unchanged; Name is not checked for
        /// null or empty here.
        /// </summary>
        public override string GetDiscountCodeDescription(string Name, int BrandID)
        {
            SetContext();
            string returnValue = GetDiscountCodeDescriptionP(Name, BrandID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetDiscountCodeDescriptionP(Name, BrandID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the job site list for ClientID from GetJobSitesForClientP.
        /// </summary>
        public override ZALDETIA.CommonLibrary.JobSiteList GetJobSitesForClient(Guid ClientID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.JobSiteList returnValue = GetJobSitesForClientP(ClientID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetJobSitesForClientP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Returns a single JobSite by JobSiteID from GetJobSiteP.
        /// </summary>
        public override ZALDETIA.CommonLibrary.JobSite GetJobSite(Guid JobSiteID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.JobSite returnValue = GetJobSiteP(JobSiteID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetJobSiteP(JobSiteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns a dictionary with string keys and lists of effective dates as values, exactly as
        /// GetClientDiscountEffectiveDatesP builds it.
        /// </summary>
        public override Dictionary<string, List<ZALDETIA.CommonLibrary.ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDates(Guid clientId)
        {
            SetContext();
            Dictionary<string, List<ZALDETIA.CommonLibrary.ClientDiscountEffectiveDate>> returnValue = GetClientDiscountEffectiveDatesP(clientId);

            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetClientDiscountEffectiveDatesP(clientId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the effective dates list for presetId from GetEffectiveDatesForPresetDiscountP.
        /// </summary>
        public override CommonLibrary.PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscount(Guid presetId)
        {
            SetContext();
            CommonLibrary.PresetDiscountEffectiveDateList returnValue = GetEffectiveDatesForPresetDiscountP(presetId);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetEffectiveDatesForPresetDiscountP(presetId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Write operation: sets the changed flag for QuoteID to Changed, and a rejected first
        /// attempt leads to a second SetQuoteChangedFlagP call with the same values.
        /// </summary>
        public override void SetQuoteChangedFlag(Guid QuoteID, bool Changed)
        {
            SetContext();
            SetQuoteChangedFlagP(QuoteID, Changed);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                SetQuoteChangedFlagP(QuoteID, Changed);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        #endregion
        #region System wide getter functions
        /// <summary>
        /// Resolves the Guid for a ConfiguratorTypes value through GetConfiguratorIDP; the enum
        /// value is passed without a range check.
        /// </summary>
        public override Guid GetConfiguratorID(ZALDETIA.CommonLibrary.ConfiguratorTypes type)
        {
            SetContext();
            Guid returnValue = GetConfiguratorIDP(type);

            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetConfiguratorIDP(type);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the full client tax code list from GetClientTaxCodesP, which takes no arguments.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientTaxCodeList GetClientTaxCodes()
        {
            SetContext();
            ZALDETIA.CommonLibrary.ClientTaxCodeList returnValue = GetClientTaxCodesP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetClientTaxCodesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// SetContext runs before the ID check, so it is called even when no remote lookup follows.
        /// </summary>
        public override CommonLibrary.ClientTaxCode GetClientTaxCode(int ID)
        {
            SetContext();
            // Only a positive ID is looked up; 0 or a negative value such as -3 returns a new
            // ClientTaxCode without calling GetClientTaxCodeP.
            if (ID > 0)
            {
                ZALDETIA.CommonLibrary.ClientTaxCode returnValue = GetClientTaxCodeP(ID);
                if (InvalidToken())
                {
                    //reconnect and retry
                    this.InitializeRemoteComponent(true);
                    returnValue = GetClientTaxCodeP(ID);
                    if (InvalidToken())
                    {
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                    }
                }
                return returnValue;
            }
            else
                return new ZALDETIA.CommonLibrary.ClientTaxCode();
        }

        #endregion
        #region Group/User Getter Functions
        public override CommonLibrary.GroupList GetAllGroups()
        {
            return new CommonLibrary.GroupList();
        }

        public override IEnumerable<ZALDETIA.User.clsUser> GetAllUsersForSync()
        {
            return null;
        }

        /// <summary>
        /// Returns the sales territory list from GetSalesTerritoriesP, which takes no arguments.
        /// </summary>
        public override ZALDETIA.CommonLibrary.SalesTerritoryList GetSalesTerritories()
        {
            SetContext();
            ZALDETIA.CommonLibrary.SalesTerritoryList returnValue = GetSalesTerritoriesP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetSalesTerritoriesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return returnValue;



        }


        /// <summary>
        /// Returns the bool from UpdateUserRecentQuotesTableP; after a rejected first attempt the
        /// update runs a second time with the same gQuoteID and gUserID.
        /// </summary>
        public override bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID)
        {
            SetContext();
            bool returnValue = UpdateUserRecentQuotesTableP(gQuoteID,gUserID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = UpdateUserRecentQuotesTableP(gQuoteID,gUserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the GuidNameList from GetLimitedUserListP, which takes no arguments.
        /// </summary>
        public override ZALDETIA.CommonLibrary.NameValue.GuidNameList GetLimitedUserList()
        {
            SetContext();
            ZALDETIA.CommonLibrary.NameValue.GuidNameList returnValue = GetLimitedUserListP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetLimitedUserListP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        #endregion

        /// <summary>
        /// Returns line-item status codes from GetPOLineItemStatusCodesP.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOLineItemStatusCodes()
        {
            SetContext();
            ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList returnValue = GetPOLineItemStatusCodesP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetPOLineItemStatusCodesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Header status codes are returned in the same POLineItemStatusCodeList type as the
        /// line-item codes, but come from GetPOHeaderStatusCodesP.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOHeaderStatusCodes()
        {
            SetContext();
            ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList returnValue = GetPOHeaderStatusCodesP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetPOHeaderStatusCodesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the payment term list for ClientID from GetDealerCustomerPaymentTermsP.
        /// </summary>
        public override CommonLibrary.DealerCustomerPaymentTermList GetDealerCustomerPaymentTerms(Guid ClientID)
        {
            SetContext();
            CommonLibrary.DealerCustomerPaymentTermList returnValue = GetDealerCustomerPaymentTermsP(ClientID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetDealerCustomerPaymentTermsP(ClientID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Calls m_oRemoteDataAccessSQL directly, without SetContext or the InvalidToken retry, so
        /// the single-term lookup does not reconnect when the token is rejected.
        /// </summary>
        public override CommonLibrary.DealerCustomerPaymentTerm GetDealerCustomerPaymentTerm(int paymentTermID)
        {
            return m_oRemoteDataAccessSQL.GetDealerCustomerPaymentTerm(paymentTermID);
        }

        /// <summary>
        /// Returns the business segments for UserID from GetBusinessSegmentsForUserP.
        /// </summary>
        public override CommonLibrary.BusinessSegmentList GetBusinessSegmentsForUser(Guid UserID)
        {
            SetContext();
            CommonLibrary.BusinessSegmentList returnValue = GetBusinessSegmentsForUserP(UserID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetBusinessSegmentsForUserP(UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the business segments matching Code; Code is forwarded unchanged, null included.
        /// </summary>
        public override CommonLibrary.BusinessSegmentList GetBusinessSegments(string Code)
        {
            SetContext();
            CommonLibrary.BusinessSegmentList returnValue = GetBusinessSegmentsP(Code);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetBusinessSegmentsP(Code);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the order type list from GetOrderTypesP, which takes no arguments.
        /// </summary>
        public override CommonLibrary.OrderTypeList GetOrderTypes()
        {
            SetContext();
            CommonLibrary.OrderTypeList returnValue = GetOrderTypesP();
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetOrderTypesP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Goes straight to m_oRemoteDataAccessSQL with no SetContext call and no token retry,
        /// unlike GetTaxCodeBilling below.
        /// </summary>
        public override CommonLibrary.TaxCodeBillingList GetTaxCodeBillingList(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetTaxCodeBillingList(ClientID);
        }

        /// <summary>
        /// Single-entry lookup by iTaxCodeID using the SetContext and reconnect-and-retry flow;
        /// iTaxCodeID is not range-checked here.
        /// </summary>
        public override CommonLibrary.TaxCodeBilling GetTaxCodeBilling(int iTaxCodeID)
        {
            SetContext();
            CommonLibrary.TaxCodeBilling returnValue = GetTaxCodeBillingP(iTaxCodeID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetTaxCodeBillingP(iTaxCodeID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Returns the DataSet from m_oRemoteDataAccessSQL directly, with no SetContext call and no
        /// token retry.
        /// </summary>
        public override System.Data.DataSet GetTaxCodeSchedule(int iTaxCodeID)
        {
            return m_oRemoteDataAccessSQL.GetTaxCodeSchedule(iTaxCodeID);
        }

        /// <summary>
        /// Overload that also passes EffectiveDate to m_oRemoteDataAccessSQL, with the same direct
        /// call and no retry.
        /// </summary>
        public override System.Data.DataSet GetTaxCodeSchedule(int iTaxCodeID, DateTime EffectiveDate)
        {
            return m_oRemoteDataAccessSQL.GetTaxCodeSchedule(iTaxCodeID, EffectiveDate);
        }

        /// <summary>
        /// Returns the tax code group DataSet from m_oRemoteDataAccessSQL, with no SetContext call
        /// and no token retry.
        /// </summary>
        public override System.Data.DataSet GetTaxCodeGroup(int iTaxCodeID)
        {
            return m_oRemoteDataAccessSQL.GetTaxCodeGroup(iTaxCodeID);
        }

        /// <summary>
        /// Returns the int from GetSalesRepWindowStoreP for SalesRepID; being a value type, it is
        /// never null.
        /// </summary>
        public override int GetSalesRepWindowStore(Guid SalesRepID)
        {
            SetContext();
            int returnValue = GetSalesRepWindowStoreP(SalesRepID);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetSalesRepWindowStoreP(SalesRepID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
              

        /// <summary>
        /// All three strings go to GetColorCodesP in the same order on both attempts; none is
        /// checked for null or empty here.
        /// </summary>
        public override CommonLibrary.Quotation.ColorCodeList GetColorCodes(string ColorCodeType, string Field, string SearchString)
        {
            SetContext();
            CommonLibrary.Quotation.ColorCodeList returnValue = GetColorCodesP(ColorCodeType,Field, SearchString);
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                returnValue = GetColorCodesP(ColorCodeType,Field, SearchString);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        /// <summary>
        /// The six flags go to GetReasonCodesP in the same order on both attempts, and rcl ends up
        /// holding whatever list the last attempt returned.
        /// </summary>
        public override CommonLibrary.ReasonCodeList GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry, bool OnService, bool AllowDeleted)
        {
            SetContext();
            var rcl = new CommonLibrary.ReasonCodeList();
            rcl = GetReasonCodesP(OnlyActive, OnCreditMemo, OnReturns, OnOrderEntry, OnService, AllowDeleted);
          
            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                rcl = GetReasonCodesP(OnlyActive, OnCreditMemo, OnReturns, OnOrderEntry, OnService, AllowDeleted);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return rcl;
        }

        /// <summary>
        /// Write operation: oRCL is saved through SaveReasonCodesP, and after a rejected first
        /// attempt it is saved a second time with the same list.
        /// </summary>
        public override void SaveReasonCodes(ZALDETIA.CommonLibrary.ReasonCodeList oRCL)
        {
            SetContext();
            SaveReasonCodesP(oRCL);
            

            if (InvalidToken())
            {
                //reconnect and retry
                this.InitializeRemoteComponent(true);
                SaveReasonCodesP(oRCL);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

        }       

    }

    
}
