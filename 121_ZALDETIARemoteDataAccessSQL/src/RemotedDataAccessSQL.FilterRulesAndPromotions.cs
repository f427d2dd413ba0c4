/*
 * Exposes data-access overrides for quotes, disclaimers, security settings, version and product
 * filter rules, locks, promotions, client preferences and discount codes, releasable screens,
 * support data, email, brands and touch times. Most overrides share one sequence: SetContext, then
 * the matching helper with the P suffix, then an InvalidToken check that may trigger a single
 * InitializeRemoteComponent(true) and a repeat of the same call before giving up with an
 * exception. A second group hands the call straight to m_oRemoteDataAccessSQL with no context
 * setup and no retry. A few overrides are fixed stubs that return an empty value, do nothing or
 * throw. SetContext must run before the helper, and InvalidToken is only read afterwards, so the
 * token state always reflects the attempt that just finished.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, ZALDETIA.UserManagement.IUserManagementDataAccess
    {
        /// <summary>
        /// Builds and returns a new, empty preference list on every call; QuoteID and AllPrefs are
        /// ignored, and no context is set and no remote call is made.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetQuotePreferences(System.Guid QuoteID, bool AllPrefs)
        {
            return new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
        }

        /// <summary>
        /// Every call throws NotSupportedException before anything else runs, so callers going
        /// through the base type must expect the exception here.
        /// </summary>
        public override void UpdateQuoteDirtyBit(System.Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.LocalQuoteDirtyBit DirtyBit)
        {
            throw new System.NotSupportedException();
        }


        /// <summary>
        /// Returns an empty string without touching the remote component, so this method has no
        /// token check or retry.
        /// </summary>
        public override string GetDisclaimer()
        {
            return "";
        }

        /// <summary>
        /// QuoteID is ignored; every quote gets the same empty string that GetDisclaimer returns.
        /// </summary>
        public override string GetQuoteDisclaimer(System.Guid QuoteID)
        {
            return "";
        }

        /// <summary>
        /// The body is empty: the text is neither stored nor forwarded, and nothing is thrown.
        /// </summary>
        public override void SaveDisclaimer(string Disclaimer)
        {
        }

        /// <summary>
        /// Behaves like the single-argument overload: both the text and QuoteID are dropped with no
        /// effect and no exception.
        /// </summary>
        public override void SaveDisclaimer(string Disclaimer, System.Guid QuoteID)
        {
        }

        /// <summary>
        /// Shows the retry sequence in full. SetContext runs first so the helper works under the
        /// current context. The helper is then called, and only afterwards is InvalidToken read.
        /// When it reports true, InitializeRemoteComponent(true) runs and the helper is called once
        /// more with the same arguments. A second invalid result throws the exception built by
        /// CommonFunctions.CreateInvalidTokenMessageException, so a caller sees at most two
        /// attempts. The optional name and description arguments default to null and reach the
        /// helper unchanged on both attempts.
        /// </summary>
        public override void UpdateSecuritySettings(string settingName, string newName = null, string newShortDescription = null, string newLongDescription = null)
        {
            SetContext();
            UpdateSecuritySettingsP(settingName, newName, newShortDescription, newLongDescription);
            // The token state is checked only after the first attempt has returned, so an invalid
            // token is noticed from that attempt's outcome, not before the call is made.
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateSecuritySettingsP(settingName, newName, newShortDescription, newLongDescription);
                // After one reinitialization, a token that is still invalid is final; there is no
                // third attempt.
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Uses the same retry sequence, but here the list from the first attempt is overwritten by
        /// the retry's list. When the token was invalid, the caller only ever receives the second
        /// result. BrandID and RuleType are passed through unchanged.
        /// </summary>
        public override List<VersionFilterRuleForAdmin> LoadBrandVersionFilterRulesForBrand(int BrandID, VersionType RuleType)
        {
            SetContext();
            // On the normal path this is the value returned; the token check below decides whether
            // it is kept or replaced.
            List<VersionFilterRuleForAdmin> oResult = LoadBrandVersionFilterRulesForBrandP(BrandID, RuleType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = LoadBrandVersionFilterRulesForBrandP(BrandID, RuleType);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }


        /// <summary>
        /// AllClients goes straight to the helper; how it shapes the loaded rule is decided there,
        /// not here.
        /// </summary>
        public override VersionFilterRule LoadBrandVersionFilterRule(int RuleID, bool AllClients)
        {
            SetContext();
            VersionFilterRule oResult = LoadBrandVersionFilterRuleP(RuleID, AllClients);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = LoadBrandVersionFilterRuleP(RuleID, AllClients);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// The rule, its admin view, BrandID and UserName all go to the helper together, and the
        /// int it returns is handed back unchanged. Example: if the first attempt returns 5 with an
        /// invalid token and the retry returns 7 with a valid one, the caller gets 7.
        /// </summary>
        public override int SaveBrandVersionFilterRule(VersionFilterRule oRule, VersionFilterRuleForAdmin oAdminRule, int BrandID, string UserName)
        {
            SetContext();
            int iResult = SaveBrandVersionFilterRuleP(oRule, oAdminRule, BrandID, UserName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iResult = SaveBrandVersionFilterRuleP(oRule, oAdminRule, BrandID, UserName);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return iResult;
        }

        /// <summary>
        /// There is no result to carry over, so the retry issues the delete again with the same
        /// RuleID and UserName. The caller learns of failure only through the exception after a
        /// second invalid token.
        /// </summary>
        public override void DeleteBrandVersionFilterRule(int RuleID, string UserName)
        {
            SetContext();
            DeleteBrandVersionFilterRuleP(RuleID, UserName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteBrandVersionFilterRuleP(RuleID, UserName);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// ID is a nullable Guid and is forwarded as is, null included; eType and
        /// bIncludeInactiveRule also reach the helper unchanged.
        /// </summary>
        public override List<VersionFilterRuleForStoreView> LoadBrandVersionFilterRulesForClient(CatalogVersionFilterRulesSearchType eType, Guid? ID, bool bIncludeInactiveRule)
        {
            SetContext();
            List<VersionFilterRuleForStoreView> oResult = LoadBrandVersionFilterRulesForClientP(eType, ID, bIncludeInactiveRule);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = LoadBrandVersionFilterRulesForClientP(eType, ID, bIncludeInactiveRule);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Returns the Guid list from whichever attempt ran last; nothing here filters, sorts or
        /// removes duplicates.
        /// </summary>
        public override List<Guid> GetBrandVersionFilterRuleClients(int RuleID)
        {
            SetContext();
            List<Guid> oResult = GetBrandVersionFilterRuleClientsP(RuleID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetBrandVersionFilterRuleClientsP(RuleID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Matches GetBrandVersionFilterRuleClients but fetches the groupings list, with the same
        /// single retry.
        /// </summary>
        public override List<Guid> GetBrandVersionFilterRuleClientGroupings(int RuleID)
        {
            SetContext();
            List<Guid> oResult = GetBrandVersionFilterRuleClientGroupingsP(RuleID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetBrandVersionFilterRuleClientGroupingsP(RuleID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// All three filters go to the helper, and the history list it returns is not reordered or
        /// trimmed here.
        /// </summary>
        public override List<VersionRuleHistory> LoadBrandVersionRuleHistory(int RuleID, bool IncludeInactiveRules, VersionType RuleType)
        {
            SetContext();
            List<VersionRuleHistory> oResult = LoadBrandVersionRuleHistoryP(RuleID, IncludeInactiveRules, RuleType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = LoadBrandVersionRuleHistoryP(RuleID, IncludeInactiveRules, RuleType);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// A string result follows the same rule as the lists: the retry's string replaces the
        /// first one.
        /// </summary>
        public override string LoadBrandVersionRuleDetails(int RuleID)
        {
            SetContext();
            string sResult = LoadBrandVersionRuleDetailsP(RuleID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sResult = LoadBrandVersionRuleDetailsP(RuleID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return sResult;
        }

        /// <summary>
        /// Unlike the version-rule methods, this calls m_oRemoteDataAccessSQL directly, with no
        /// SetContext, no token check and no retry, so any exception from that object reaches the
        /// caller unchanged. A null ClientID is forwarded as is.
        /// </summary>
        public override List<CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleForStoreView> LoadCentralizedProductFilterRulesForClient(Guid? ClientID, CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRulesSearchType SearchType)
        {
            return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRulesForClient(ClientID, SearchType);
        }

        /// <summary>
        /// Another direct hand-off to m_oRemoteDataAccessSQL; no context is set and a failure is
        /// not retried.
        /// </summary>
        public override List<CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleForAdmin> LoadCentralizedProductFilterRulesForBrand(int BrandID)
        {
            return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRulesForBrand(BrandID);
        }

        /// <summary>
        /// Returns the rule set object exactly as m_oRemoteDataAccessSQL produces it.
        /// </summary>
        public override ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSet LoadCentralizedProductFilterRuleSetForBrand(int BrandID)
        {
            return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRuleSetForBrand(BrandID);
        }

        /// <summary>
        /// AllClients and RuleID are forwarded once; there is no second attempt if the call fails.
        /// </summary>
        public override CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRule LoadCentralizedProductFilterRule(int RuleID, bool AllClients)
        {
            return m_oRemoteDataAccessSQL.LoadCentralizedProductFilterRule(RuleID, AllClients);
        }

        /// <summary>
        /// RuleOrder is an out parameter passed straight through, so its value is whatever
        /// m_oRemoteDataAccessSQL assigns in that single call; the int return value comes from the
        /// same call.
        /// </summary>
        public override int SaveCentralizedProductFilterRule(CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRule oRule, CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleForAdmin oAdminRule, int BrandID, out int RuleOrder)
        {
            return m_oRemoteDataAccessSQL.SaveCentralizedProductFilterRule(oRule, oAdminRule, BrandID, out RuleOrder);
        }

        /// <summary>
        /// The delete runs exactly once through m_oRemoteDataAccessSQL, with no token check
        /// afterwards.
        /// </summary>
        public override void DeleteCentralizedProductFilterRule(int RuleID)
        {
            m_oRemoteDataAccessSQL.DeleteCentralizedProductFilterRule(RuleID);
        }

        /// <summary>
        /// Neither argument is checked here; any range rule for ruleOrder is left to
        /// m_oRemoteDataAccessSQL.
        /// </summary>
        public override void UpdateCentralizedProductFilterRuleOrder(int ruleID, int ruleOrder)
        {
            m_oRemoteDataAccessSQL.UpdateCentralizedProductFilterRuleOrder(ruleID, ruleOrder);
        }

        /// <summary>
        /// The dictionary for UserID is returned as built by m_oRemoteDataAccessSQL; its keys and
        /// values are not read or changed here.
        /// </summary>
        public override Dictionary<int, int> GetCentralizedProductFilterRuleVersions(Guid UserID)
        {
            return m_oRemoteDataAccessSQL.GetCentralizedProductFilterRuleVersions(UserID);
        }

 
        /// <summary>
        /// Lock handling also skips the retry sequence; the LockResult from m_oRemoteDataAccessSQL
        /// is returned untouched.
        /// </summary>
        public override ZALDETIA.IDataAccess.LockResult AddLock(ZALDETIA.IDataAccess.Lock oLock)
        {
            return m_oRemoteDataAccessSQL.AddLock(oLock);
        }

        /// <summary>
        /// Returns the bool from m_oRemoteDataAccessSQL directly, so a failed removal is reported
        /// only through that value or an exception from that call.
        /// </summary>
        public override bool RemoveLock(ZALDETIA.IDataAccess.Lock oLock)
        {
            return m_oRemoteDataAccessSQL.RemoveLock(oLock);
        }

        /// <summary>
        /// Goes back to the retry sequence; UserID and the Manufacturer flag are passed unchanged
        /// to both attempts.
        /// </summary>
        public override bool UseCustomerListPriceCodesForUser(Guid UserID, bool Manufacturer)
        {
            SetContext();
            bool oResult = UseCustomerListPriceCodesForUserP(UserID, Manufacturer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = UseCustomerListPriceCodesForUserP(UserID, Manufacturer);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Takes no arguments, so a retry repeats an identical call, and only the second
        /// PromotionList is returned.
        /// </summary>
        public override PromotionList GetAllPromotions()
        {
            SetContext();
            PromotionList oResult = GetAllPromotionsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetAllPromotionsP();
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// The single Promotion comes from the last attempt; what the helper returns for an unknown
        /// PromotionID is decided there.
        /// </summary>
        public override Promotion GetPromotion(int PromotionID)
        {
            SetContext();
            Promotion oResult = GetPromotionP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetPromotionP(PromotionID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Loads the client list for PromotionID with the same single retry; the list is returned
        /// as received.
        /// </summary>
        public override PromotionClientList GetPromotionClients(int PromotionID)
        {
            SetContext();
            PromotionClientList oResult = GetPromotionClientsP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetPromotionClientsP(PromotionID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Same sequence, this time for the promotion's discount list.
        /// </summary>
        public override PromotionDiscountList GetPromotionDiscounts(int PromotionID)
        {
            SetContext();
            PromotionDiscountList oResult = GetPromotionDiscountsP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetPromotionDiscountsP(PromotionID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }   

        /// <summary>
        /// Loads the per-client discount overrides for PromotionID; a retry replaces the first list
        /// entirely.
        /// </summary>
        public override PromotionClientDiscountOverrideList GetPromotionDiscountOverrides(int PromotionID)
        {
            SetContext();
            PromotionClientDiscountOverrideList oResult = GetPromotionDiscountOverridesP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetPromotionDiscountOverridesP(PromotionID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }   

        /// <summary>
        /// CopyPromotionID goes to the helper with the promotion on both attempts; the bool
        /// returned is the last attempt's outcome.
        /// </summary>
        public override bool SavePromotion(Promotion Promotion, int CopyPromotionID)
        {
            SetContext();
            bool oResult = SavePromotionP(Promotion, CopyPromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = SavePromotionP(Promotion, CopyPromotionID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// The whole client list is sent on each attempt, so a retry resends every entry, not just
        /// the ones that might have failed.
        /// </summary>
        public override bool SavePromotionClients(int PromotionID, PromotionClientList PromotionClients)
        {
            SetContext();
            bool oResult = SavePromotionClientsP(PromotionID, PromotionClients);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = SavePromotionClientsP(PromotionID, PromotionClients);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Same as SavePromotionClients but for discounts; the bool from the final attempt is
        /// returned.
        /// </summary>
        public override bool SavePromotionDiscounts(int PromotionID, PromotionDiscountList PromotionDiscounts)
        {
            SetContext();
            bool oResult = SavePromotionDiscountsP(PromotionID, PromotionDiscounts);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = SavePromotionDiscountsP(PromotionID, PromotionDiscounts);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }
 
        /// <summary>
        /// Sends the full override list for PromotionID; on retry the same list object is passed
        /// again.
        /// </summary>
        public override bool SavePromotionOverrideDiscounts(int PromotionID, PromotionClientDiscountOverrideList PromotionClientDiscountOverrides)
        {
            SetContext();
            bool oResult = SavePromotionOverrideDiscountsP(PromotionID, PromotionClientDiscountOverrides);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = SavePromotionOverrideDiscountsP(PromotionID, PromotionClientDiscountOverrides);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// The bool from the final attempt is returned; an invalid token on both attempts throws
        /// instead of returning false.
        /// </summary>
        public override bool DeletePromotion(int PromotionID)
        {
            SetContext();
            bool oResult = DeletePromotionP(PromotionID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = DeletePromotionP(PromotionID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// WhereClause reaches the helper unchanged on both attempts; no checks are made on it
        /// here.
        /// </summary>
        public override ClientDataLimitedList GetClientsNamesAndIntegrationIDs(string WhereClause)
        {
            SetContext();
            ClientDataLimitedList oResult = GetClientsNamesAndIntegrationIDsP(WhereClause);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetClientsNamesAndIntegrationIDsP(WhereClause);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// SpecifiedClients is forwarded along with PromotionID; since nothing is returned, the
        /// retry reissues the update and success is shown only by the absence of an exception.
        /// </summary>
        public override void UpdateClientLastPricingUpdate(int PromotionID, List<Guid> SpecifiedClients)
        {
            SetContext();
            UpdateClientLastPricingUpdateP(PromotionID, SpecifiedClients);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateClientLastPricingUpdateP(PromotionID, SpecifiedClients);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Both dates are forwarded as given; this method does not compare LastCheckedDate with
        /// CurrentDate itself.
        /// </summary>
        public override bool PromotionsOutOfDate(Guid ClientID, DateTime LastCheckedDate, DateTime CurrentDate)
        {
            SetContext();
            bool oResult = PromotionsOutOfDateP(ClientID, LastCheckedDate, CurrentDate);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = PromotionsOutOfDateP(ClientID, LastCheckedDate, CurrentDate);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Option is an int passed straight to the helper; its accepted values are decided there.
        /// </summary>
        public override QuoteWithReleasableScreensList GetQuotesWithReleasableScreens(int Option)
        {
            SetContext();
            QuoteWithReleasableScreensList oResult = GetQuotesWithReleasableScreensP(Option);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetQuotesWithReleasableScreensP(Option);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// All five arguments, including the QuoteIDs list and the MarkAsReadyForRelease flag, go
        /// unchanged to both attempts; the returned bool comes from the last one.
        /// </summary>
        public override bool ReleaseDelayedReleaseScreenLinesForQuotes(List<Guid> QuoteIDs, bool MarkAsReadyForRelease, DateTime ShipDate, Guid UserID, string ShippingInstructions)
        {
            SetContext();
            bool oResult = ReleaseDelayedReleaseScreenLinesForQuotesP(QuoteIDs, MarkAsReadyForRelease, ShipDate, UserID, ShippingInstructions);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = ReleaseDelayedReleaseScreenLinesForQuotesP(QuoteIDs, MarkAsReadyForRelease, ShipDate, UserID, ShippingInstructions);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Saves the preferences object for ClientID; on retry the same object is sent again.
        /// </summary>
        public override void SaveClientPreferences(Guid ClientID, ZALDETIA.CommonLibrary.Preferences.QuotingPreferences oPreferences)
        {
            SetContext();
            SaveClientPreferencesP(ClientID, oPreferences);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveClientPreferencesP(ClientID, oPreferences);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Removes preferences for ClientID; the retry repeats the delete with the same ID.
        /// </summary>
        public override void DeleteClientPreferences(Guid ClientID)
        {
            SetContext();
            DeleteClientPreferencesP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientPreferencesP(ClientID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// eDiscountType selects which discount-code context the helper clears for the client.
        /// </summary>
        public override void DeleteClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType)
        {
            SetContext();
            DeleteClientDiscountCodesP(ClientID, eDiscountType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteClientDiscountCodesP(ClientID, eDiscountType);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// lCodes and eDiscountType are forwarded together, so the save applies to the context
        /// named by eDiscountType.
        /// </summary>
        public override void SaveClientDiscountCodes(Guid ClientID, ZALDETIA.CommonLibrary.NameValue.DiscountCodeList lCodes, DiscountCodesContext eDiscountType)
        {
            SetContext();
            SaveClientDiscountCodesP(ClientID, lCodes, eDiscountType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveClientDiscountCodesP(ClientID, lCodes, eDiscountType);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Returns the preferences as a string; GetClientPreferences just below returns the same
        /// client's preferences as a QuotingPreferences object.
        /// </summary>
        public override string GetClientPreferencesSerialized(Guid ClientID)
        {
            SetContext();
            string sResult = GetClientPreferencesSerializedP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                sResult = GetClientPreferencesSerializedP(ClientID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return sResult;
        }

        /// <summary>
        /// Returns the object form of the client's preferences, taken from the last attempt.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetClientPreferences(Guid ClientID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.Preferences.QuotingPreferences oResult = GetClientPreferencesP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetClientPreferencesP(ClientID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Reads discount codes for the client in the given context, matching
        /// SaveClientDiscountCodes and DeleteClientDiscountCodes.
        /// </summary>
        public override ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType)
        {
            SetContext();
            ZALDETIA.CommonLibrary.NameValue.DiscountCodeList oResult = GetClientDiscountCodesP(ClientID, eDiscountType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetClientDiscountCodesP(ClientID, eDiscountType);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Nothing is returned, so the retry just sends QuoteID again.
        /// </summary>
        public override void UpdateLastQuoteHeaderChange(Guid QuoteID)
        {
            SetContext();
            UpdateLastQuoteHeaderChangeP(QuoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateLastQuoteHeaderChangeP(QuoteID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// The FastSerializableDataSet for BrandID is returned as the helper produced it.
        /// </summary>
        public override FastSerializableDataSet GetPKArchiveInfoForBrand(int BrandID)
        {
            SetContext();
            FastSerializableDataSet oResult = GetPKArchiveInfoForBrandP(BrandID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetPKArchiveInfoForBrandP(BrandID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// A direct hand-off with no context or retry; appPath and tableID go to
        /// m_oRemoteDataAccessSQL unchanged.
        /// </summary>
        public override string LoadSupportData(string appPath, Guid tableID)
        {
            return m_oRemoteDataAccessSQL.LoadSupportData(appPath, tableID);
        }

        /// <summary>
        /// The file list for userID comes straight from m_oRemoteDataAccessSQL with one attempt
        /// only.
        /// </summary>
        public override List<string> RetreiveSupportFileList(Guid userID)
        {
            return m_oRemoteDataAccessSQL.RetreiveSupportFileList(userID);
        }


        /// <summary>
        /// Sending is left entirely to m_oRemoteDataAccessSQL; its bool is returned without a token
        /// check, so a failure is not retried.
        /// </summary>
        public override bool SendEmailMessage(Guid quoteID, string subject, string emailAddress, string fromEmail, string emailMessage)
        {
            return m_oRemoteDataAccessSQL.SendEmailMessage(quoteID, subject, emailAddress, fromEmail, emailMessage);
        }
        

        /// <summary>
        /// Uses the retry sequence; ActiveBrandsOnly is passed to the helper on both attempts.
        /// </summary>
        public override CommonLibrary.Brands.CPBrandList GetCPBrands(bool ActiveBrandsOnly)
        {
            SetContext();
            CommonLibrary.Brands.CPBrandList oResult = GetCPBrandsP(ActiveBrandsOnly);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetCPBrandsP(ActiveBrandsOnly);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Direct hand-off; the bool for ClientID is returned as produced.
        /// </summary>
        public override bool GetClientGroupsIntegration(Guid ClientID)
        {
            return m_oRemoteDataAccessSQL.GetClientGroupsIntegration(ClientID);
        }
 
        /// <summary>
        /// Loads one touch time by ID with the single retry.
        /// </summary>
        public override CommonLibrary.TouchTime GetTouchTime(int ID)
        {
            SetContext();
            CommonLibrary.TouchTime oResult = GetTouchTimeP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimeP(ID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Loads every touch time for licenseID; the retry replaces the first list.
        /// </summary>
        public override CommonLibrary.TouchTimeList GetAllTouchTimes(int licenseID)
        {
            SetContext();
            CommonLibrary.TouchTimeList oResult = GetAllTouchTimesP(licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetAllTouchTimesP(licenseID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// ID, Time and licenseID are forwarded together; the int from the last attempt is returned
        /// without being read here.
        /// </summary>
        public override int UpdateTouchTime(int ID, int Time, int licenseID)
        {
            SetContext();
            int iResult = UpdateTouchTimeP(ID, Time, licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iResult = UpdateTouchTimeP(ID, Time, licenseID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return iResult;
        }

        /// <summary>
        /// eContext tells the helper which kind of touch-time record ID refers to; the retry
        /// repeats the delete.
        /// </summary>
        public override void DeleteTouchTime(TouchTimesContext eContext, int ID)
        {
            SetContext();
            DeleteTouchTimeP(eContext, ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteTouchTimeP(eContext, ID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Same context-plus-ID pairing as DeleteTouchTime, but returns the matching TouchTimeData.
        /// </summary>
        public override CommonLibrary.TouchTimeData GetTouchTimeData(int ID, TouchTimesContext eContext)
        {
            SetContext();
            CommonLibrary.TouchTimeData oResult = GetTouchTimeDataP(ID, eContext);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimeDataP(ID, eContext);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Given a problem and a component, returns the related int IDs from the helper.
        /// </summary>
        public override List<int> GetTouchTimeServiceRelationships(int problemID, int componentID)
        {
            SetContext();
            List<int> oResult = GetTouchTimeServiceRelationshipsP(problemID, componentID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimeServiceRelationshipsP(problemID, componentID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Given a service and a component, returns the related problem IDs.
        /// </summary>
        public override List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID)
        {
            SetContext();
            List<int> oResult = GetTouchTimeProblemRelationshipsP(serviceID, componentID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimeProblemRelationshipsP(serviceID, componentID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Given a service and a problem, returns the related component IDs; the three relationship
        /// lookups differ only in which pair of IDs is supplied.
        /// </summary>
        public override List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID)
        {
            SetContext();
            List<int> oResult = GetTouchTimeComponentRelationshipsP(serviceID, problemID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimeComponentRelationshipsP(serviceID, problemID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Returns all data records of the eContext kind for licenseID.
        /// </summary>
        public override CommonLibrary.TouchTimeDataList GetAllTouchTimeData(TouchTimesContext eContext, int licenseID)
        {
            SetContext();
            CommonLibrary.TouchTimeDataList oResult = GetAllTouchTimeDataP(eContext, licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetAllTouchTimeDataP(eContext, licenseID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Code, Name and Description are sent unchanged along with eContext, ID and licenseID; the
        /// int result from the final attempt is returned.
        /// </summary>
        public override int UpdateTouchTimeData(TouchTimesContext eContext, int ID, string Code, string Name, string Description, int licenseID)
        {
            SetContext();
            int iResult = UpdateTouchTimeDataP(eContext, ID, Code, Name, Description, licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                iResult = UpdateTouchTimeDataP(eContext, ID, Code, Name, Description, licenseID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return iResult;
        }

        /// <summary>
        /// Returns whether the record of the eContext kind with this ID is in use, as reported by
        /// the last attempt.
        /// </summary>
        public override bool TouchTimeInUse(TouchTimesContext eContext, int ID)
        {
            SetContext();
            bool oResult = TouchTimeInUseP(eContext, ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = TouchTimeInUseP(eContext, ID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Checks use by the combination of component, service and problem IDs, not by a single
        /// record ID.
        /// </summary>
        public override bool TouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID)
        {
            SetContext();
            bool oResult = TouchTimeDataInUseP(ComponentID, ServiceID, ProblemID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = TouchTimeDataInUseP(ComponentID, ServiceID, ProblemID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// All four IDs are forwarded; how the helper treats each one as a filter is decided there.
        /// </summary>
        public override CommonLibrary.TouchTimeRelationshipList GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
        {
            SetContext();
            CommonLibrary.TouchTimeRelationshipList oResult = GetTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }

        /// <summary>
        /// Sends the four-ID relationship to the helper; with no result, the retry simply reissues
        /// it.
        /// </summary>
        public override void UpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
        {
            SetContext();
            UpdateTouchTimeRelationshipP(ComponentID, ServiceID, ProblemID, TouchTimeID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateTouchTimeRelationshipP(ComponentID, ServiceID, ProblemID, TouchTimeID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Uses the same four-ID key as UpdateTouchTimeRelationship, so a delete targets the
        /// relationships that update writes.
        /// </summary>
        public override void DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
        {
            SetContext();
            DeleteTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteTouchTimeRelationshipsP(ComponentID, ServiceID, ProblemID, TouchTimeID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// CrewSize and RateType are nullable ints and go to the helper as they are, null included,
        /// together with licenseID.
        /// </summary>
        public override CommonLibrary.TouchTimePricingList GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
        {
            SetContext();
            CommonLibrary.TouchTimePricingList oResult = GetTouchTimePricingP(CrewSize, RateType, licenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                oResult = GetTouchTimePricingP(CrewSize, RateType, licenseID);
                if (InvalidToken()) throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return oResult;
        }
    }
}
