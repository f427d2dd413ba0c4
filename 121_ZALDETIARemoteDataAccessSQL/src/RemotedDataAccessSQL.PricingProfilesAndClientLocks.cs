/*
 * Passes data-access calls for brands, clients, translations, pricing profiles, discount effective
 * dates, A/B tests, two-step companies, order processing, client locks and group security on to a
 * remote data component, through private methods ending in P or through the m_oDataAccess and
 * m_oRemoteDataAccessSQL fields. Most public methods follow one sequence: SetContext, the call,
 * then an InvalidToken check. When the token is reported invalid they call
 * InitializeRemoteComponent(true), repeat the call once, and throw the exception from
 * CommonFunctions.CreateInvalidTokenMessageException if it is still invalid. In that sequence the
 * caller gets the result of the last attempt. The private helpers at the end rebuild library
 * collections from byte arrays with LoadBinarySerialization and leave the collection empty when no
 * bytes arrive.
 */
namespace ZALDETIA.RemoteDataAccessSQL 
{
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.IDataAccess;
    using WeltaRia.WebCommon;
    using ZALDETIA.UpdatePKBusinessLogic;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.SqlClient;
    using System.Globalization;
    using System.Linq.Expressions;
    using System.Runtime.Caching;
    using System.Web;
    using System.Windows.Forms;

    public partial class RemotedDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL, ZALDETIA.UserManagement.IUserManagementDataAccess
    {
        #region WELLERIAWebServices

        #region Implemented Methods

        #region Abstract And Virtual Method Overrides
        /// <summary>
        /// Hands the client and brand lists straight to m_oRemoteDataAccessSQL, with no SetContext
        /// and no token check, so a token problem here is not retried by this class.
        /// </summary>
        public override void SyncBrandFilteringToUsers(List<Guid> clientIDs, List<int> brandIDs)
        {
            m_oRemoteDataAccessSQL.SyncBrandFilteringToUsers(clientIDs, brandIDs);
        }
        public override bool GetPublishInfoForBrandAndVersion(int brandID, int versionNumber, out DateTime downloadedDate, out DateTime publishDate, out Int32 pkVersion)
        {
            // The context is set before the first attempt, and InvalidToken is checked only after
            // the call has run, so the check sees the state left by that call.
            SetContext();
            bool reval = GetPublishInfoForBrandAndVersionP(brandID, versionNumber, out downloadedDate, out publishDate, out pkVersion);
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                // On retry the three out parameters are assigned again, so the caller sees the
                // dates and version from the second attempt, not the first.
                reval = GetPublishInfoForBrandAndVersionP(brandID, versionNumber, out downloadedDate, out publishDate, out pkVersion);
                if (this.InvalidToken())
                {
                    // A second invalid token ends the method with an exception, so the caller
                    // never gets a value produced under a rejected token.
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        /// <summary>
        /// Unlike most methods here, this one does not call SetContext before the first attempt;
        /// only the retry path changes state through InitializeRemoteComponent(true).
        /// </summary>
        public override List<Clients> GetClientsForPKVersionAndBrand(int pkVersion, int brandID)
        {
            DataSet retVal = GetClientsForPKVersionAndBrandP(pkVersion, brandID);
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                retVal = GetClientsForPKVersionAndBrandP(pkVersion, brandID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            List<Clients> returnValue = new List<Clients>();
            // A DataSet with no tables gives an empty list instead of an exception, and only the
            // first table is read; any later tables are ignored.
            if (retVal.Tables.Count > 0)
            {
                foreach (DataRow row in retVal.Tables[0].Rows)
                {
                    Clients client = new Clients();
                    // The ClientID column is read as text and parsed, so a value that is not in a
                    // Guid format makes the Guid constructor throw a FormatException and no list
                    // is returned at all.
                    client.ClientID = new Guid(row["ClientID"].ToString());
                    // ClientName is taken through ToString, so a database null becomes an empty
                    // string rather than null.
                    client.ClientName = row["ClientName"].ToString();
                    returnValue.Add(client);
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Maps rows to Clients exactly as GetClientsForPKVersionAndBrand does, filtered only by
        /// brand; it also skips SetContext before the first attempt.
        /// </summary>
        public override List<Clients> GetClientsForBrand(int brandID)
        {
            DataSet retVal = GetClientsForBrandP(brandID);
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                retVal = GetClientsForBrandP(brandID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            // For example, a first table with three rows yields a list of three Clients in row
            // order; no rows yields an empty list.
            List<Clients> returnValue = new List<Clients>();
            if (retVal.Tables.Count > 0)
            {
                foreach (DataRow row in retVal.Tables[0].Rows)
                {
                    Clients client = new Clients();
                    client.ClientID = new Guid(row["ClientID"].ToString());
                    client.ClientName = row["ClientName"].ToString();
                    returnValue.Add(client);
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Returns the Guid list exactly as GetClientsForClientGroupingP builds it, after the usual
        /// one-retry token handling.
        /// </summary>
        public override List<Guid> GetClientsForClientGrouping(Guid clientGroupingID)
        {
            SetContext();
            List<Guid> returnValue = GetClientsForClientGroupingP(clientGroupingID);
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetClientsForClientGroupingP(clientGroupingID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Fetches the brand list with versions for one client; the CPBrandList object comes
        /// unchanged from GetBrandsAndVersionsForClientP.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Brands.CPBrandList GetBrandsAndVersionsForClient(Guid clientID)
        {
            SetContext();
            ZALDETIA.CommonLibrary.Brands.CPBrandList returnValue = GetBrandsAndVersionsForClientP(clientID);
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetBrandsAndVersionsForClientP(clientID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Returns a dictionary keyed by Guid with download information, taken unchanged from
        /// GetMachinePKDownloadInformationFromClientP.
        /// </summary>
        public override Dictionary<Guid, ZALDETIA.CommonLibrary.Brands.MachineDownloadInformation> GetMachinePKDownloadInformationFromClient(Guid clientID)
        {
            SetContext();
            Dictionary<Guid, ZALDETIA.CommonLibrary.Brands.MachineDownloadInformation> returnValue = GetMachinePKDownloadInformationFromClientP(clientID);
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetMachinePKDownloadInformationFromClientP(clientID);
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Also used by GetGlobalSetting below to fill its cached GlobalSettings on first use.
        /// </summary>
        public override ZALDETIA.CommonLibrary.GlobalSettings GetGlobalSettings()
        {
            SetContext();
            ZALDETIA.CommonLibrary.GlobalSettings returnValue = GetGlobalSettingsP();
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetGlobalSettingsP();
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        #region image overlay rule migration

        public override void CleanupUnusedImagePaths()
        {
        }

        public override List<ImageOverlayTreeNode> LoadProductTreeOverlayImageRules(int brandID)
        {
            return new List<ImageOverlayTreeNode>();
        }
        public override void SaveProductTreeImageOverlayRules(List<ImageOverlayTreeNode> list, int brandID)
        {
        }
        /// <summary>
        /// Loads the overlay image rules through GetProductTreeOverlayImageRulesP with the usual
        /// one retry on an invalid token.
        /// </summary>
        public override ProductTreeOverlayImageRuleEntityList GetProductTreeOverlayImageRules()
        {
            SetContext();
            ProductTreeOverlayImageRuleEntityList returnValue = GetProductTreeOverlayImageRulesP();
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetProductTreeOverlayImageRulesP();
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        public override ProductTreeOverlayImageToFilePathEntityList GetProductTreeOverlayImageFilePaths()
        {
            SetContext();
            // The file-path list is produced by GetProductTreeOverlayImagesP; the helper's name
            // differs from this method's, but this is the call it makes.
            ProductTreeOverlayImageToFilePathEntityList returnValue = GetProductTreeOverlayImagesP();
            if (this.InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetProductTreeOverlayImagesP();
                if (this.InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }

        #endregion image overlay rule migration
        /// <summary>
        /// Passes the table name, key columns, translation columns and culture through unchanged;
        /// the returned DataSet is whatever the last attempt produced.
        /// </summary>
        public override System.Data.DataSet LoadTranslationData(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo)
        {
            SetContext();
            DataSet returnValue = LoadTranslationDataP(Table, KeyColumns, TranslationColumns, CultureInfo);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = LoadTranslationDataP(Table, KeyColumns, TranslationColumns, CultureInfo);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// The bool result comes from the attempt that ran last, so after a retry the first
        /// attempt's result is discarded.
        /// </summary>
        public override bool SaveTranslationData(string Table, DataTable data, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo)
        {
            SetContext();
            bool returnValue = SaveTranslationDataP(Table, data, KeyColumns, TranslationColumns, CultureInfo);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = returnValue = SaveTranslationDataP(Table, data, KeyColumns, TranslationColumns, CultureInfo);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Reports for one table name, through IsTableNeedExportP, whether it needs export.
        /// </summary>
        public override bool IsTableNeedExport(string Table)
        {
            SetContext();
            bool returnValue = IsTableNeedExportP(Table);
            if(InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = IsTableNeedExportP(Table);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Same arguments as LoadTranslationData, but the result is a single DataTable from
        /// GetDataTableFromSQLP.
        /// </summary>
        public override System.Data.DataTable GetDataTableFromSQL(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo culture)
        {
            SetContext();
            DataTable returnValue = GetDataTableFromSQLP(Table, KeyColumns, TranslationColumns, culture);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetDataTableFromSQLP(Table, KeyColumns, TranslationColumns, culture);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return returnValue;
        }
        /// <summary>
        /// Nothing is returned, so when the first call is flagged with an invalid token the same
        /// row is sent again after reinitialising, and success is known only by the absence of an
        /// exception.
        /// </summary>
        public override void SaveRowToDatabase(string Table, List<string> KeyColumns, List<string> TranslationColumns, DataRow row, CultureInfo culture)
        {
            SetContext();
            SaveRowToDatabaseP(Table, KeyColumns, TranslationColumns, row, culture);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveRowToDatabaseP(Table, KeyColumns, TranslationColumns, row, culture);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        /// <summary>
        /// Like SaveRowToDatabase, this void call is sent a second time when the first is flagged
        /// with an invalid token.
        /// </summary>
        public override void DeleteEmptyRows(string Table, List<string> TranslationColumns)
        {
            SetContext();
            DeleteEmptyRowsP(Table, TranslationColumns);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteEmptyRowsP(Table, TranslationColumns);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        #endregion

        #region Pricing API methods

        /// <summary>
        /// Add a pricing profile to the database for the given user
        /// </summary>
        /// <param name="pricingProfile">The price profile being added</param>
        public override int AddPricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile)
        {
            // Starts at 0 and is overwritten by the data-access call; the int is passed back to
            // the caller as returned.
            int ret = 0;
            this.SetContext();
            // The profile is converted to a byte array before sending, so a null pricingProfile
            // throws a NullReferenceException here before anything reaches the data layer.
            ret = this.m_oDataAccess.AddPricingProfile(pricingProfile.GetBinarySerialization());
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // The profile is serialized again for the retry rather than reusing the first byte
                // array.
                ret = this.m_oDataAccess.AddPricingProfile(pricingProfile.GetBinarySerialization());
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return ret;
        }

        /// <summary>
        /// Update a pricing profile to the database for the given user
        /// </summary>
        /// <param name="pricingProfile">The price profile being added</param>
        /// <returns>True if the profile was updated, otherwise false</returns>
        public override bool UpdatePricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile)
        {
            bool ret = false;
            this.SetContext();
            // Sends the serialized profile; the bool from the data layer is returned as is, from
            // the second attempt when a retry happens.
            ret = this.m_oDataAccess.UpdatePricingProfile(pricingProfile.GetBinarySerialization());
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = this.m_oDataAccess.UpdatePricingProfile(pricingProfile.GetBinarySerialization());
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return ret;
        }

        /// <summary>
        /// Delete a pricing pricing profile
        /// </summary>
        /// <param name="ProfileID">Profile to delete</param>
        /// <returns>True if the profile was deleted, otherwise false</returns>
        public override bool DeletePricingProfile(int ProfileID)
        {
            bool ret = false;
            this.SetContext();
            // Only the numeric ID is sent; nothing is serialized for a delete.
            ret = this.m_oDataAccess.DeletePricingProfile(ProfileID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = this.m_oDataAccess.DeletePricingProfile(ProfileID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return ret;
        }

        /// <summary>
        /// Get all the pricing profiles for the given user
        /// </summary>
        /// <param name="userID">The user</param>
        /// <param name="activeOnly">If true, only return the active profiles, otherwise return all profiles</param>
        /// <returns>Pricing profiles</returns>
        public override ZALDETIA.CommonLibrary.Preferences.PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly)
        {
            SetContext();
            // Goes through GetUserPricingProfilesP, which returns an empty PricingProfiles
            // collection rather than null when the data layer sends no bytes.
            ZALDETIA.CommonLibrary.Preferences.PricingProfiles ret = this.GetUserPricingProfilesP(userID, activeOnly);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = this.GetUserPricingProfilesP(userID, activeOnly);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return ret;

        }

        /// <summary>
        /// Get a pricing profile based on its ID
        /// </summary>
        /// <param name="ProfileID">Profile ID</param>
        /// <returns>Pricing profile</returns>
        public override ZALDETIA.CommonLibrary.Preferences.PricingProfile GetPricingProfile(int ProfileID)
        {
            SetContext();
            // Loads a single profile by ID through GetPricingProfileP, with the same one-retry
            // token handling.
            ZALDETIA.CommonLibrary.Preferences.PricingProfile ret = this.GetPricingProfileP(ProfileID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = this.GetPricingProfileP(ProfileID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return ret;
        }
        #endregion Pricing API methods

        #endregion Implemented Methods
        #endregion WELLERIAWebServices

        #region Web Methods Impelementation

        #region Implemented Methods

        /// <summary>
        /// Reads one named setting from a per-instance cache of global settings and returns an
        /// empty string when the setting is absent.
        /// </summary>
        public override string GetGlobalSetting(string settingName)
        {
            string value = string.Empty;
            // The settings are fetched only while the cached GlobalSettings is null, so later
            // calls on this instance reuse the first result and do not see changes made
            // afterwards.
            if (this.GlobalSettings == null)
            {
                this.GlobalSettings = GetGlobalSettings();
            }
            // The null test covers GetGlobalSettings returning null; the cache then stays null and
            // the next call tries the fetch again.
            if (this.GlobalSettings != null && this.GlobalSettings.ContainsKey(settingName))
            {
                // For example, if the cache holds a key "X", GetGlobalSetting("X") returns that
                // entry's Value; for a key not present it returns string.Empty.
                value = this.GlobalSettings[settingName].Value;
            }
            return value;
        }

        /// <summary>
        /// Is this server a CalnoVio enviroronment? or a standalone WebCenter
        /// </summary>
        /// <returns></returns>
        public override bool IsCalnovioEnvironment()
        {
            // The answer comes from IsCalnovioEnvironmentP with the usual context set-up and one
            // retry.
            SetContext();
            bool reval = IsCalnovioEnvironmentP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = IsCalnovioEnvironmentP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        #region ClientDiscountEffectiveDates
        public override ClientDiscountEffectiveDateList GetClientDiscountEffectiveDates(Guid clientID, Guid discountID)
        {
            // Delegates straight to m_oRemoteDataAccessSQL without SetContext or token handling.
            return m_oRemoteDataAccessSQL.GetClientDiscountEffectiveDates(clientID, discountID);
        }
        /// <summary>
        /// This overload takes several discount IDs in one call and returns a dictionary keyed by
        /// Guid, using the retry sequence that the single-ID overload above does not use.
        /// </summary>
        public override Dictionary<Guid, ClientDiscountEffectiveDateList> GetClientDiscountEffectiveDates(Guid clientID, List<Guid> discountIDs)
        {
            SetContext();
            Dictionary<Guid, ClientDiscountEffectiveDateList> reval = GetClientDiscountEffectiveDatesP(clientID, discountIDs);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetClientDiscountEffectiveDatesP(clientID, discountIDs);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        public override bool SaveClientDiscountEffectiveDates(Guid clientID, Guid discountID, ClientDiscountEffectiveDateList clientDiscountEffectiveDates)
        {
            // Like the other delegating methods in this region, the save is forwarded as is and
            // its bool result returned unchanged.
            return m_oRemoteDataAccessSQL.SaveClientDiscountEffectiveDates(clientID, discountID, clientDiscountEffectiveDates);
        }
        public override bool SaveClientShipAddrDiscountEffectiveDates(Guid clientID, Guid discountID, ClientShipAddrDiscountEffectiveDateList oClientShipAddrDiscountEffectiveDates)
        {
            return m_oRemoteDataAccessSQL.SaveClientShipAddrDiscountEffectiveDates(clientID, discountID, oClientShipAddrDiscountEffectiveDates);
        }
        /// <summary>
        /// The first argument is a ship-address ID, not a client ID, even though the call sits
        /// beside the client-level methods.
        /// </summary>
        public override ClientShipAddrDiscountEffectiveDateList GetClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID)
        {
            return m_oRemoteDataAccessSQL.GetClientShipAddrDiscountEffectiveDates(clientShipAddrID, discountID);
        }
        #endregion ClientDiscountEffectiveDates

        #region DiscountEffectiveDates

        public override DiscountEffectiveDateList GetDiscountEffectiveDates(Guid discountID)
        {
            // Direct delegation with no context set-up or retry.
            return m_oRemoteDataAccessSQL.GetDiscountEffectiveDates(discountID);
        }
        #endregion

        #region PresetDiscountEffectiveDates

        public override PresetDiscountEffectiveDateList GetPresetDiscountEffectiveDates(Guid presetDiscountID)
        {
            // Direct delegation with no context set-up or retry.
            return m_oRemoteDataAccessSQL.GetPresetDiscountEffectiveDates(presetDiscountID);
        }
        #endregion
        #region ABTestDefinition Methods
        public override CommonLibrary.ABTesting.ABTestDefinitionCollection GetAllABTests()
        {
            SetContext();
            // Returns the A/B test collection from GetAllABTestsP after the one-retry token
            // sequence.
            CommonLibrary.ABTesting.ABTestDefinitionCollection reval = GetAllABTestsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetAllABTestsP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        #endregion

        #region Quote servier synchronization indicator
        public override DateTime GetSynchronizationTableLastModified(LocalSynchronizationTableType tableType)
        {
            SetContext();
            // Returns the DateTime that GetSynchronizationTableLastModifiedP reports for the given
            // table type.
            DateTime reval = GetSynchronizationTableLastModifiedP(tableType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetSynchronizationTableLastModifiedP(tableType);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        #endregion

        #region QuoteHashCodeTypeVersions
        public override QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersion(Guid quoteID)
        {
            SetContext();
            // Looks up the hash code type version for one quote, with the usual retry sequence.
            QuoteHashCodeTypeVersion reval = GetQuoteHashCodeTypeVersionP(quoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetQuoteHashCodeTypeVersionP(quoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        #endregion

        #region SKUFiltering

        public override bool SaveSKUFilteringInformation(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4)
        {
            SetContext();
            // Unlike most methods here there is no InitializeRemoteComponent retry: an invalid
            // token after the first call throws at once, and the bool from that call is not
            // returned.
            bool retVal = SaveSKUFilteringInformationP(quote, FilterOption1, FilterOption2, FilterOption3, FilterOption4);
            if (InvalidToken())
            {
                throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return retVal;

        }

        public override ProductBuilderRecordList FindProductBuilderSKURecords(Guid ClientID, Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description)
        {
            SetContext();
            // Same single-attempt handling as SaveSKUFilteringInformation; the record list is
            // returned only when the token is still valid after the call.
            ProductBuilderRecordList retVal = FindProductBuilderSKURecordsP(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description);
            if (InvalidToken())
            {
                throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return retVal;

        }

        #endregion SKUFiltering

        #region User Two-Step Companies

        // Ambiguous implementation, can't put "public" keyword before the interface signature.
        Guid UserManagement.IUserManagementDataAccess.GetDefaultTwoStepCompanyID(Guid userId, Guid clientId)
        {
            // Satisfies the interface by calling the public overload with forceDefault set to
            // false.
            return GetDefaultTwoStepCompanyID(userId, false, clientId);
        }

        public override Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId)
        {
            SetContext();
            // The forceDefault flag is passed through to GetDefaultTwoStepCompanyIDP unchanged;
            // the Guid comes from the last attempt.
            Guid reval = GetDefaultTwoStepCompanyIDP(userId, forceDefault, clientId);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetDefaultTwoStepCompanyIDP(userId, forceDefault, clientId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        public override UserToTwoStepCompanyList GetUsersToTwoStepCompanies(Guid userId, ClientsList clientList)
        {
            SetContext();
            // Takes a ClientsList and passes it through to GetUsersToTwoStepCompaniesP as is.
            UserToTwoStepCompanyList reval = GetUsersToTwoStepCompaniesP(userId, clientList);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetUsersToTwoStepCompaniesP(userId, clientList);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        /// <summary>
        /// clientId is optional and defaults to null; the null is passed through to
        /// GetTwoStepCompaniesForUserP as is.
        /// </summary>
        public override UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null)
        {
            SetContext();
            UserToTwoStepCompanyList reval = GetTwoStepCompaniesForUserP(userId, clientId);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetTwoStepCompaniesForUserP(userId, clientId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        public override bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault)
        {
            SetContext();
            // The setDefault flag goes straight to SaveUserTwoStepCompanyP; the bool returned is
            // from the attempt that ran last.
            bool reval = SaveUserTwoStepCompanyP(userId, twoStepCompanyId, setDefault);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = SaveUserTwoStepCompanyP(userId, twoStepCompanyId, setDefault);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        public override bool UserEmailAddressIsUnique(Guid userId, string userEmail)
        {
            SetContext();
            // The user ID goes along with the email address, so GetDefaultTwoStepCompanyIDP's
            // sibling UserEmailAddressIsUniqueP receives both and the result is returned
            // unchanged.
            bool reval = UserEmailAddressIsUniqueP(userId, userEmail);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = UserEmailAddressIsUniqueP(userId, userEmail);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        public override bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId)
        {
            SetContext();
            // Checks the integration ID the same way as UserEmailAddressIsUnique, passing both the
            // user ID and the value to UserIntegrationIdIsUniqueP.
            bool reval = UserIntegrationIdIsUniqueP(userId, userIntegrationId);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = UserIntegrationIdIsUniqueP(userId, userIntegrationId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        public override bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId)
        {
            SetContext();
            // Removes one user-to-company association through RemoveTwoStepCompanyForUserP.
            bool reval = RemoveTwoStepCompanyForUserP(userId, twoStepCompanyId);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = RemoveTwoStepCompanyForUserP(userId, twoStepCompanyId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }

        public override bool RemoveTwoStepCompanyAssociationsForCompany(Guid twoStepCompanyId)
        {
            SetContext();
            // Takes only the company ID and passes it to
            // RemoveTwoStepCompanyAssociationsForCompanyP.
            bool reval = RemoveTwoStepCompanyAssociationsForCompanyP(twoStepCompanyId);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = RemoveTwoStepCompanyAssociationsForCompanyP(twoStepCompanyId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;
        }
        #endregion

        #region Order processing

        public override void UpdateHasLinesThatHaveNotBeenOrdered(Guid QuoteID)
        {
            SetContext();
            // A void update keyed by quote; on an invalid token it is sent a second time after
            // reinitialising.
            UpdateHasLinesThatHaveNotBeenOrderedP(QuoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateHasLinesThatHaveNotBeenOrderedP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override void ClearOrderHoldForOrder(Guid QuoteID, Guid UserID, bool UseOrderHoldQueue)
        {
            SetContext();
            // User ID and the UseOrderHoldQueue flag are passed through unchanged to
            // ClearOrderHoldForOrderP.
            ClearOrderHoldForOrderP(QuoteID, UserID, UseOrderHoldQueue);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ClearOrderHoldForOrderP(QuoteID, UserID, UseOrderHoldQueue);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override void ClearUpdatePKFlag(Guid QuoteID)
        {
            SetContext();
            // Clears the flag for one quote; success is known only by the absence of an exception.
            ClearUpdatePKFlagP(QuoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ClearUpdatePKFlagP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        public override void TransitionUserQuoteLockToServerProcessingLock(Guid QuoteID)
        {
            SetContext();
            // Keyed only by the quote ID; like the other void calls here, it is repeated once when
            // the first attempt is flagged with an invalid token.
            TransitionUserQuoteLockToServerProcessingLockP(QuoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                TransitionUserQuoteLockToServerProcessingLockP(QuoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }

        #endregion Order processing

        #region Client Locking
        public override bool GetClientLockExclusive(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
        {
            SetContext();
            // On retry both out values, lockedByUserName and lockedTime, are reassigned, so the
            // caller sees what the second attempt reported.
            bool reval = GetClientLockExclusiveP(clientID, userID, out lockedByUserName, out lockedTime);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                reval = GetClientLockExclusiveP(clientID, userID, out lockedByUserName, out lockedTime);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return reval;

        }

        public override bool GetClientLock(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
        {
            // The false start value is always overwritten by the call below it, which assigns the
            // result and both out parameters.
            bool retVal = false;
            SetContext();
            retVal = GetClientLockP(clientID, userID, out lockedByUserName, out lockedTime);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retVal = GetClientLockP(clientID, userID, out lockedByUserName, out lockedTime);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retVal;
        }

        public override bool ReleaseClientLock(Guid ClientID, Guid UserID)
        {
            bool retVal = false;
            SetContext();
            // Releases the lock held for this client and user, returning the bool from
            // ReleaseClientLockP.
            retVal = ReleaseClientLockP(ClientID, UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retVal = ReleaseClientLockP(ClientID, UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retVal;
        }

        public override bool CheckClientLock(Guid ClientID, Guid UserID)
        {
            bool retVal = false;
            SetContext();
            // Returns the bool from CheckClientLockP for this client and user, with the usual
            // retry sequence.
            retVal = CheckClientLockP(ClientID, UserID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                retVal = CheckClientLockP(ClientID, UserID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return retVal;
        }
        #endregion
        #region GroupSecuritys
        public override void UpdateGroupSecurityAndSecurityPermissions(GroupSecuritys group, SecuritySettingsList newSettings, SecuritySettingsList checkedSettings)
        {
            SetContext();
            // Both settings lists are passed through unchanged with the group; nothing is
            // returned, so a retry simply sends the same three arguments again.
            UpdateGroupSecurityAndSecurityPermissionsP(group, newSettings, checkedSettings);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateGroupSecurityAndSecurityPermissionsP(group, newSettings, checkedSettings);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        #endregion
        #endregion Implemented Methods
        #endregion WebMethods

        #region Private Helper Methods

        private string GetTemplateNameByIDP(int ID)
        {
            // The private helpers below call m_oDataAccess directly and do no token handling of
            // their own.
            return m_oDataAccess.GetTemplateNameByID(ID);
        }
        private bool IsQuoteVerificationRequiredForClientP(Guid ClientID)
        {
            return m_oDataAccess.IsQuoteVerificationRequiredForClient(ClientID);
        }
        private bool IsUsedCreditMemoTypeP(Guid CreditMemoTypeID)
        {
            return m_oDataAccess.IsUsedCreditMemoType(CreditMemoTypeID);
        }
        /// <summary>
        /// Used to update quotes that have been integrated.
        /// </summary>
        /// <param name="quoteID">The QuoteID to update.</param>
        /// <param name="dealerIntegrationFlag">Dealer Integration Flag (DealerIntegrationEnum)</param>
        /// <returns>True or false depending on whether the quote was found in the database.  </returns>
        private bool UpdateQuoteDealerIntegrationFlagP(Guid quoteID, int dealerIntegrationFlag)
        {
            // The int flag is passed on unchanged to UpdateQuoteDealerIntegrationFlag.
            return m_oDataAccess.UpdateQuoteDealerIntegrationFlag(quoteID, dealerIntegrationFlag);
        }
        private void UpdateQuoteErrorStatusAndMessageP(Guid quoteID, QuoteErrors errorStatus, string errorStatusMessage)
        {
            // The QuoteErrors value is converted to its underlying integer with Convert.ToInt32
            // before sending, so an enum member whose underlying value is 2 travels as 2.
            m_oDataAccess.UpdateQuoteErrorStatusAndMessage(quoteID, Convert.ToInt32(errorStatus), errorStatusMessage);
        }
        /// <summary>
        /// Used to set the last update time without checking for asynchronus updates
        /// </summary>
        private bool SetLastUpdateTimeP(Guid QuoteID, DateTime LastServerUpdate, bool Log, string source)
        {
            // All four arguments, including the Log flag and source text, are forwarded unchanged.
            return m_oDataAccess.SetLastUpdateTime(QuoteID, LastServerUpdate, Log, source);
        }

        private Guid GetVendorIDP(Guid POID, string schedulerDataBaseLocation)
        {
            return m_oDataAccess.GetVendorID(POID, schedulerDataBaseLocation);
        }

        private bool UnitDrawingHashExistsP(string hashCode, int checkDigit)
        {
            return m_oDataAccess.UnitDrawingHashExists(hashCode, checkDigit);
        }

        private ServiceOrderList GetServiceOrdersP(Guid gClientID)
        {
            ServiceOrderList returnValue = new ServiceOrderList();
            // Service orders arrive as a byte array that is turned back into a ServiceOrderList.
            byte[] Transport = m_oDataAccess.GetServiceOrders(gClientID);
            // A null or zero-length array leaves the new list empty, so callers get an empty
            // ServiceOrderList instead of null.
            if(Transport != null && Transport.Length > 0)
            {
                returnValue.LoadBinarySerialization(Transport);
            }
            return returnValue;
        }
        #region DiscountCodes
        private string GetDiscountCodeDescriptionP(string Name, int BrandID)
        {
            return m_oDataAccess.GetDiscountCodeDescription(Name, BrandID);
        }

        private ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetDiscountCodesP(int brandID, ZALDETIA.CommonLibrary.NameValue.DiscountCode.AutoGeneratedTypes autoGeneratedType)
        {
            ZALDETIA.CommonLibrary.NameValue.DiscountCodeList returnValue = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
            byte[] Transport = m_oDataAccess.GetDiscountCodes(brandID, autoGeneratedType);
            // As with service orders, a null or empty array returns an empty DiscountCodeList.
            if (Transport != null && Transport.Length > 0)
            {
                returnValue.LoadBinarySerialization(Transport);
            }
            return returnValue;
        }
        #endregion
        #region Pricing API methods

        /// <summary>
        /// Get a user's pricing profile
        /// </summary>
        /// <param name="userID">The user</param>
        /// <param name="activeOnly">If true, only return the active profiles, otherwise return all profiles</param>
        /// <returns>Pricing profiles</returns>
        private ZALDETIA.CommonLibrary.Preferences.PricingProfiles GetUserPricingProfilesP(Guid userID, bool activeOnly)
        {
            // Created first so that the method returns an empty collection, not null, when the
            // data layer sends nothing.
            ZALDETIA.CommonLibrary.Preferences.PricingProfiles returnValue = new CommonLibrary.Preferences.PricingProfiles();

            byte[] transport = this.m_oDataAccess.GetUserPricingProfile(userID, activeOnly);
            // The collection is filled only when bytes arrive; for example, a zero-length array
            // leaves returnValue empty.
            if (transport != null && transport.Length > 0) returnValue.LoadBinarySerialization(transport);

            return returnValue;
        }
        #endregion Pricing API methods

        #endregion
    }
}
