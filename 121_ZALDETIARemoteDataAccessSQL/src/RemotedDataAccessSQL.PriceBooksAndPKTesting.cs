/*
 * Exposes price-book, installation charge and category, client note, template, custom setup charge
 * and PK test group, test and session operations, and passes each call on to a private helper
 * ending in P, to m_oDataAccess or to m_oRemoteDataAccessSQL. Most methods follow one sequence:
 * SetContext, make the call, check InvalidToken, and if it reports true, call
 * InitializeRemoteComponent(true), repeat the call once and throw the invalid-token exception if
 * the check still fails. The methods that call m_oRemoteDataAccessSQL directly skip SetContext and
 * the token check, so their results and exceptions reach the caller unchanged. PK test group
 * attributes are zipped or unzipped around a byte-array variant of each call, and session and
 * result objects are binary-serialized before they are sent.
 */
using System;
using System.Data;
using System.Web;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.ApplicationConfiguration;
using Newtonsoft.Json;
using System.Linq;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        #region ARemoteDataAccessSQL Members

        /// <summary>
        /// This is the implementation of the GetNextReasonCode method in the ARemoteDataAccessSQL class
        /// </summary>
        /// <returns></returns>
        public override int GetNextReasonCodeID()
        {
            // SetContext runs once, before the first attempt; the retry below calls
            // InitializeRemoteComponent(true) but does not call SetContext again.
            SetContext();
            // The 0 is never returned as a default, because the first helper call always
            // overwrites it.
            int iID = 0;

            iID = GetNextReasonCodeP();
            // The token is checked only after the call returns, so the first result is thrown away
            // when the token is invalid and only the retried value is returned.
            if (InvalidToken())
            {
                // Reinitializes the remote component with true and then repeats the same call
                // once. There is no loop, so at most two attempts are made.
                InitializeRemoteComponent(true);
                iID = GetNextReasonCodeP();

                // A second invalid token ends the operation with the exception from
                // CommonFunctions rather than returning the retried value.
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return iID;
        }

        public override InstallationChargeList GetInstallationChargesAll(int licenseID, bool useLicenseFiltering, Nullable<Guid> clientID, string chargeName)
        {
            // The empty list created on the next line is replaced by the helper's result, so the
            // caller gets whatever GetInstallationChargesAllP returns, including null if it
            // returns null.
            SetContext();
            InstallationChargeList charges = new InstallationChargeList();

            // licenseID, useLicenseFiltering, clientID and chargeName are passed through unchanged
            // on both attempts.
            charges = GetInstallationChargesAllP(licenseID, useLicenseFiltering, clientID, chargeName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                charges = GetInstallationChargesAllP(licenseID, useLicenseFiltering, clientID, chargeName);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return charges;
        }

        public override InstallationCategoryList GetInstallationCategories(bool loadCharges, int licenseID, bool useLicenseFiltering, Nullable<Guid> clientID, string categoryName)
        {
            // Same set-context, call and single-retry sequence as the charges query; loadCharges
            // is passed through so the helper decides whether charges are loaded with the
            // categories.
            SetContext();
            InstallationCategoryList categories = new InstallationCategoryList();

            // The list allocated just above is discarded here in favour of the helper's result.
            categories = GetInstallationCategoriesP(loadCharges, licenseID, useLicenseFiltering, clientID, categoryName);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                categories = GetInstallationCategoriesP(loadCharges, licenseID, useLicenseFiltering, clientID, categoryName);

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return categories;
        }

        public override void InstallationCategoriesDelete(InstallationCategoryList deletedCategories)
        {
            // Write operations use the same retry rule, so when the first token check fails the
            // delete helper runs a second time with the same deletedCategories list.
            SetContext();

            // Nothing is returned, so an invalid token is only visible through the exception after
            // the second attempt.
            InstallationCategoriesDeleteP(deletedCategories);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);

                InstallationCategoriesDeleteP(deletedCategories);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void SaveInstallationCategoryList(InstallationCategoryList installCategories)
        {
            // The whole installCategories list goes to the helper in one call, and on an invalid
            // token the same list is sent again after reinitialization.
            SetContext();
            
            SaveInstallationCategoryListP(installCategories);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveInstallationCategoryListP(installCategories);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void DeleteInstallationCharges(InstallationChargeList deletedCharges)
        {
            // deletedCharges is sent as a whole list; a retry resends the identical list.
            SetContext();
           
            DeleteInstallationChargesP(deletedCharges);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeleteInstallationChargesP(deletedCharges);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void SaveInstallationCharges(InstallationChargeList installCharges)
        {
            // Save path for charges; it mirrors the delete above, with one retry and then an
            // exception.
            SetContext();

            SaveInstallationChargesP(installCharges);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveInstallationChargesP(installCharges);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }
        
        public override bool WorkOrderPricingAdjusted(Guid LineItemID, double Price)
        {
            // bResult starts false but is always replaced by the helper's answer for LineItemID
            // and Price.
            SetContext();
            
            bool bResult = false;
            bResult = WorkOrderPricingAdjustedP(LineItemID, Price);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                // The retried result replaces the first one, so the returned flag always comes
                // from the last attempt that ran.
                bResult = WorkOrderPricingAdjustedP(LineItemID, Price);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return bResult;
        }

        /// <summary>
        /// This is the implementation of the GetResponsibilityCodes method in the ARemoteDataAccessSQL class
        /// </summary>
        /// <returns></returns>
        public override ResponsibilityCodeList GetResponsibilityCodes()
        {
            // Takes no arguments; the retry calls GetResponsibilityCodesP again and keeps only the
            // second list.
            SetContext();

            ResponsibilityCodeList rRespCodeList = GetResponsibilityCodesP();

            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                rRespCodeList = GetResponsibilityCodesP();

                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return rRespCodeList;
        }

        /// <summary>
        /// Gets a list of Client notes saved for this client.
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public override ClientNoteList GetClientNotes(Guid ClientID)
        {
            SetContext();

            ClientNoteList lstNotes;
            // Calls the helper that filters by client only; the overload below adds a note-type
            // filter.
            lstNotes = GetClientNotesP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                lstNotes = GetClientNotesP(ClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return lstNotes;
        }

        /// <summary>
        /// Gets a list of Client notes of the given type saved for this client.
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public override ClientNoteList GetClientNotes(Guid ClientID, ClientNoteTypes NoteType)
        {
            SetContext();

            ClientNoteList lstNotes;
            // Same as the single-argument overload, except NoteType is passed to the helper on
            // both attempts.
            lstNotes = GetClientNotesP(ClientID, NoteType);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                lstNotes = GetClientNotesP(ClientID, NoteType);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return lstNotes;
        }

        public override bool GetWhetherClientAssociatedWithInstaller(Guid gClientID)
        {
            SetContext();

            // The association flag comes from the helper, and the retried value wins when the
            // first token check fails.
            bool bResult = GetWhetherClientAssociatedWithInstallerP(gClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bResult = GetWhetherClientAssociatedWithInstallerP(gClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return bResult;
        }

        public override ClientInstallersList GetInstallerClientCharges(Guid gClientID)
        {
            SetContext();
            // Guid.Empty skips the data call entirely and returns null, so callers must handle a
            // null list. SetContext has already run by this point.
            if (gClientID != Guid.Empty)
            {
                ClientInstallersList installerClientCharges;
                // Only reached for a non-empty client ID; it uses the usual one-retry token
                // handling.
                installerClientCharges = GetInstallerClientChargesP(gClientID);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    installerClientCharges = GetInstallerClientChargesP(gClientID);
                    if (InvalidToken())
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                }
                return installerClientCharges;
            }
            return null;
        }

        public override int GetClientInstallation(Guid gClientID)
        {
            SetContext();
            // An empty client ID returns 0 without calling the helper; otherwise the helper's int
            // is returned.
            if (gClientID != Guid.Empty)
            {
                int bIsInstall;
                bIsInstall = GetClientInstallationP(gClientID);
                if (InvalidToken())
                {
                    InitializeRemoteComponent(true);
                    bIsInstall = GetClientInstallationP(gClientID);
                    if (InvalidToken())
                        throw CommonFunctions.CreateInvalidTokenMessageException();
                }
                return bIsInstall;
            }
            return 0;
        }

        public override List<Guid> GetClientIDsByClientName(string ClientSearchText)
        {
            // Forwards straight to m_oRemoteDataAccessSQL without SetContext or a token check, so
            // any failure there surfaces directly.
            return m_oRemoteDataAccessSQL.GetClientIDsByClientName(ClientSearchText);
        }

        public override List<Guid> GetClientIDsByClientName(string ClientSearchText, bool SubClients)
        {
            // Same direct forwarding as the one-argument overload, with SubClients passed along.
            return m_oRemoteDataAccessSQL.GetClientIDsByClientName(ClientSearchText, SubClients);
        }

        public override String GetPKVersionXML(int ConfiguratorType, int PKVersion)
        {
            // Direct forward of ConfiguratorType and PKVersion; no context is set and no retry is
            // made.
            return m_oRemoteDataAccessSQL.GetPKVersionXML(ConfiguratorType, PKVersion);
        }

        /// <summary>
        /// Returns whether or not a PO is required for a client.
        /// </summary>
        /// <param name="ClientID">The id of the client</param>
        /// <returns>Returns true if a PO is required.</returns>
        public override bool GetClientPORequired(Guid ClientID)
        {
            // Direct forward; unlike most methods here, an invalid token does not trigger
            // reinitialization.
            return m_oRemoteDataAccessSQL.GetClientPORequired(ClientID);
        }

        public override DataSet GetDataSetFromQuery(string SqlQuery)
        {
            SetContext();
            // The one-argument query overload goes through the helper with token retry; the
            // overload taking a CommandType below forwards directly instead.
            DataSet returnDataSet = GetDataSetFromQueryP(SqlQuery);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnDataSet = GetDataSetFromQueryP(SqlQuery);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnDataSet;
        }

        public override DataSet GetDataSetFromQuery(string SqlQuery, CommandType eType)
        {
            // No SetContext or retry; SqlQuery and eType go unchanged to m_oRemoteDataAccessSQL.
            return m_oRemoteDataAccessSQL.GetDataSetFromQuery(SqlQuery, eType);
        }

        public override DataSet GetDataSetFromLicensedProcedure(string procedure, int iLicenseID)
        {
            SetContext();
            // The procedure name and iLicenseID are passed to the helper on both attempts; the
            // second DataSet replaces the first on retry.
            DataSet returnDataSet = GetDataSetFromLicensedProcedureP(procedure, iLicenseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnDataSet = GetDataSetFromLicensedProcedureP(procedure, iLicenseID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnDataSet;
        }

        /// <summary>
        /// Returns an empty collection of output errors.
        /// </summary>
        public override OutputErrorList OutputErrors
        {
            // A new empty list is created on every read, so errors are never collected here and
            // ClearOutputErrors below has nothing to clear.
            get { return new OutputErrorList(); }
        }

        public override void ClearOutputErrors()
        { }

        public override DateTime GetQuoteBookDate(Guid QuoteID)
        {
            // Direct forward of the quote ID with no token handling.
            return m_oRemoteDataAccessSQL.GetQuoteBookDate(QuoteID);
        }

        public override bool QuoteHasMissingData(Guid QuoteID)
        {
            // Direct forward; the result comes only from m_oRemoteDataAccessSQL.
            return m_oRemoteDataAccessSQL.QuoteHasMissingData(QuoteID);
        }

        /// <summary>
        /// Returns a list of all the custom setup charges
        /// </summary>
        /// <returns>CustomSetupCharge List of all the custom setups</returns>
        public override CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted)
        {
            SetContext();
            // bIncludeDeleted is the only filter in this overload; a later overload adds inactive
            // and type filters.
            CustomSetupChargeList returnList = GetCustomSetupChargesP(bIncludeDeleted);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetCustomSetupChargesP(bIncludeDeleted);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        /// <summary>
        /// Retrieves the default Tax Code for a client.
        /// </summary>
        /// <param name="ClientID">The id of the client of interest</param>
        /// <returns>The default Tax Code ID of the client.</returns>
        public override int GetDefaultClientTaxCodeID(Guid ClientID)
        {
            // Direct forward, with no SetContext or retry.
            return m_oRemoteDataAccessSQL.GetDefaultClientTaxCodeID(ClientID);
        }

        public override float GetCustomUpchargeForClient(Guid ClientID)
        {
            // Direct forward; the float returned by m_oRemoteDataAccessSQL is passed back
            // unchanged.
            return m_oRemoteDataAccessSQL.GetCustomUpchargeForClient(ClientID);
        }

        public override QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode)
        {
            SetContext();
            // InternalUser and EditMode go to the helper on both attempts; the list from the last
            // attempt is returned.
            QuoteHeaderExpandableFieldList returnList = GetQuoteHeaderExpandableFieldsP(InternalUser, EditMode);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetQuoteHeaderExpandableFieldsP(InternalUser, EditMode);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        public override string GetQuoteHeaderExpandableFieldValueByID(int ID, bool includeTitle)
        {
            // Direct forward of ID and includeTitle.
            return m_oRemoteDataAccessSQL.GetQuoteHeaderExpandableFieldValueByID(ID, includeTitle);
        }

        public override bool AddQuoteHeaderExpandableFields(QuoteHeaderExpandableFieldList oList)
        {
            // Direct forward; the bool result is not checked here.
            return m_oRemoteDataAccessSQL.AddQuoteHeaderExpandableFields(oList);
        }

        /// <summary>
        /// Saves the pricebooks associated with the client.
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="PriceBooks"></param>
        public override void SaveClientToPriceBooks(Guid ClientID, Dictionary<Int32, Int32> PriceBooks)
        {
            SetContext();
            // The dictionary of int pairs goes to the helper unchanged and is resent on retry.
            SaveClientToPriceBooksP(ClientID, PriceBooks);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                SaveClientToPriceBooksP(ClientID, PriceBooks);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Gets all pricebooks associated with the client.
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="ClientAssociatedPriceBooks"></param>
        /// <param name="RestrictedByClientPriceBooks"></param>
        /// <param name="AllClientPriceBooks"></param>
        public override void GetClientPriceBooks(Guid ClientID, out clsPriceBookList ClientAssociatedPriceBooks, out clsPriceBookList RestrictedByClientPriceBooks, out clsPriceBookList AllClientPriceBooks)
        {
            SetContext();
            // All three out lists are assigned by the helper; on retry the second call reassigns
            // all three, so the caller only sees values from the final attempt.
            GetClientPriceBooksP(ClientID, out ClientAssociatedPriceBooks, out RestrictedByClientPriceBooks, out AllClientPriceBooks);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                GetClientPriceBooksP(ClientID, out ClientAssociatedPriceBooks, out RestrictedByClientPriceBooks, out AllClientPriceBooks);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        /// <summary>
        /// Gets the price books valid for the client being queried.
        /// </summary>
        /// <param name="ShowAll">If <c>TRUE</c> gets all price books.</param>
        /// <param name="ClientID">ID of the client.</param>
        /// <returns></returns>
        public override clsPriceBookList GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate)
        {
            SetContext();
            // effectiveDate is passed to the helper along with ShowAll and ClientID on both
            // attempts.
            clsPriceBookList returnList = GetPriceBooksP(ShowAll, ClientID, effectiveDate);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetPriceBooksP(ShowAll, ClientID, effectiveDate);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        /// <summary>
        /// Gets a Price Book object from the ID
        /// </summary>
        /// <param name="ID">The ID</param>
        /// <returns>Returns a PriceBook</returns>
        public override clsPriceBook GetPriceBookObject(Int32 ID)
        {
            SetContext();
            // The retried book replaces the first result.
            clsPriceBook returnBook = GetPriceBookObjectP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnBook = GetPriceBookObjectP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnBook;
        }

        /// <summary>
        /// Saves a price book object
        /// </summary>
        /// <param name="priceBook">The Price Book object</param>
        /// <returns>Returns true if it is successful, else false</returns>
        public override bool SavePriceBook(clsPriceBook priceBook)
        {
            // Saving goes directly to m_oRemoteDataAccessSQL, without SetContext or the token
            // retry that the price-book reads use.
            return m_oRemoteDataAccessSQL.SavePriceBook(priceBook);
        }

        /// <summary>
        /// Get the template in the database
        /// </summary>
        /// <param name="ID">The ID</param>
        /// <returns>Returns the requested template</returns>
        public override clsTemplate GetTemplateByID(int ID)
        {
            // Direct forward of the template ID.
            return m_oRemoteDataAccessSQL.GetTemplateByID(ID);
        }

        /// <summary>
        /// Saves a template object
        /// </summary>
        /// <param name="template">The template object</param>
        /// <returns>Returns true if it is successful, else false</returns>
        public override bool SaveTemplate(clsTemplate template)
        {
            // Direct forward; the bool comes straight from m_oRemoteDataAccessSQL.
            return m_oRemoteDataAccessSQL.SaveTemplate(template);
        }

        /// <summary>
        /// Gets all templates for a client
        /// </summary>
        /// <param name="ClientID">The client ID</param>
        /// <returns>Returns the list of templates</returns>
        public override clsTemplateList GetAllTemplatesForClientID(Guid ClientID)
        {
            SetContext();
            // Reads templates for the client through the helper, with one retry.
            clsTemplateList returnList = GetAllTemplatesForClientIDP(ClientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetAllTemplatesForClientIDP(ClientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        /// <summary>
        /// Gets a template name from the ID
        /// </summary>
        /// <param name="ID">The ID</param>
        /// <returns>Returns a template name</returns>
        public override String GetTemplateNameByID(int ID)
        {
            SetContext();
            // The string from the last attempt is returned as is.
            string returnString = GetTemplateNameByIDP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnString = GetTemplateNameByIDP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnString;
        }

        /// <summary>
        /// Gets a template from the QuoteID
        /// </summary>
        /// <param name="quoteID">The Quote ID</param>
        /// <returns>Returns a template object</returns>
        public override clsTemplate GetTemplateByQuoteID(Guid quoteID)
        {
            SetContext();
            // Looks the template up by quote ID through the helper, with the usual single retry.
            clsTemplate returnVal = GetTemplateByQuoteIDP(quoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnVal = GetTemplateByQuoteIDP(quoteID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnVal;
        }

        public override bool AddTemplates(clsTemplateList oList)
        {
            // Direct forward of the whole list, with no token handling.
            return m_oRemoteDataAccessSQL.AddTemplates(oList);
        }

        public override CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted, bool bIncludeInactive, List<CustomSetupChargeType> listCustomSetupChargeTypes)
        {
            SetContext();
            // Extends the single-flag overload with bIncludeInactive and a list of charge types;
            // all three are passed through on both attempts.
            CustomSetupChargeList returnList = GetCustomSetupChargesP(bIncludeDeleted, bIncludeInactive, listCustomSetupChargeTypes);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetCustomSetupChargesP(bIncludeDeleted, bIncludeInactive, listCustomSetupChargeTypes);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        public override PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID)
        {
            SetContext();
            // Three-argument group query; the overload below also passes userID.
            PKTestGroupList returnList = GetAllPKTestGroupsP(clientID, busSegID, marketSegID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetAllPKTestGroupsP(clientID, busSegID, marketSegID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        /// <summary>
        /// Gets the Pk test groups for a client, bus segment, market segment
        /// </summary>
        /// <param name="clientID">The client id</param>
        /// <param name="busSegID">The business segment id</param>
        /// <param name="marketSegID">The market segment id</param>
        /// <param name="userID">The current user</param>
        /// <returns>Returns a PackageTest group list</returns>
        public override PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID)
        {
            SetContext();
            // Same as the three-argument overload, with the current userID added for the helper.
            PKTestGroupList returnList = GetAllPKTestGroupsP(clientID, busSegID, marketSegID, userID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetAllPKTestGroupsP(clientID, busSegID, marketSegID, userID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        public override PKTestGroup GetPKTestGroup(string Name, Guid clientID)
        {
            // Lookup by name and client is forwarded directly, unlike the lookup by ID below,
            // which uses the helper and token retry.
            return m_oRemoteDataAccessSQL.GetPKTestGroup(Name, clientID);
        }

        public override PKTestGroup GetPKTestGroup(int ID)
        {
            SetContext();
            // Lookup by ID uses the helper with one retry.
            PKTestGroup returnGroup = GetPKTestGroupP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnGroup = GetPKTestGroupP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnGroup;
        }

        /// <summary>
        /// Simple check to see if a Performance Test group with a certain ID exists
        /// </summary>
        /// <param name="PKTestGroupID">The performance test group ID</param>
        /// <returns>Returns true or false if the Performance test group exists</returns>
        public override bool PKGroupExists(int PKTestGroupID)
        {
            SetContext();
            // Existence check by ID; the flag from the last attempt is returned.
            bool returnValue = PKGroupExistsP(PKTestGroupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = PKGroupExistsP(PKTestGroupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnValue;
        }

        /// <summary>
        /// Determines if a Performance Test group exists a certain Name and Client
        /// </summary>
        /// <param name="Name">The performance test group name</param>
        /// <param name="clientID">The client ID</param>
        /// <returns>Returns true or false if the Performance test group exists</returns>
        public override bool PKGroupExists(string Name, Guid clientID)
        {
            SetContext();
            // Existence check by name within one client, through the helper with one retry.
            bool returnValue = PKGroupExistsP(Name, clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = PKGroupExistsP(Name, clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnValue;
        }

        /// <summary>
        /// Simple check to see if the Performance test exists.
        /// </summary>
        /// <param name="PKTestID">The Performance test ID</param>
        /// <returns>Returns true it the Performance test exists else returns false</returns>
        public override bool PKTestExists(int PKTestID)
        {
            SetContext();
            // Test existence by ID; same retry rule as the group checks.
            bool returnValue = PKTestExistsP(PKTestID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = PKTestExistsP(PKTestID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnValue;
        }

        public override Guid GetClientIDFromPKGroup(int PKTestGroupID)
        {
            SetContext();
            // The Guid returned by the last attempt is passed back unchanged.
            Guid returnValue = GetClientIDFromPKGroupP(PKTestGroupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = GetClientIDFromPKGroupP(PKTestGroupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnValue;
        }

        /// <summary>
        /// Determines if a Performance test exists based on it's name and client ID
        /// </summary>
        /// <param name="Name">The performance test name</param>
        /// <param name="clientID">The client ID</param>
        /// <returns>Returns true it the Performance test exists else returns false</returns>
        public override bool PKTestExists(string Name, Guid clientID)
        {
            SetContext();
            // Name-and-client check for tests, following the group version above.
            bool returnValue = PKTestExistsP(Name, clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnValue = PKTestExistsP(Name, clientID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnValue;
        }

        public override int AddPKTestGroup(PKTestGroup Group)
        {
            SetContext();
            // The new group ID comes from the helper; on an invalid token the add is run again and
            // only the second ID is returned.
            int groupID = AddPKTestGroupP(Group);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                groupID = AddPKTestGroupP(Group);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return groupID;
        }

        public override void DeletePKTestGroup(int ID)
        {
            // The direct forward runs first, outside any SetContext or token check. The same ID is
            // then sent through the helper with the usual retry.
            m_oRemoteDataAccessSQL.DeletePKTestGroup(ID);

            SetContext();
            DeletePKTestGroupP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeletePKTestGroupP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override PKTestList GetAllPKTestsLimitedInfo(int PKTestGroupID, bool includePriceMods)
        {
            SetContext();
            // includePriceMods is passed through; the list from the last attempt is returned.
            PKTestList returnList = GetAllPKTestsLimitedInfoP(PKTestGroupID, includePriceMods);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetAllPKTestsLimitedInfoP(PKTestGroupID, includePriceMods);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        public override PKTestList GetAllPKTests(int ID)
        {
            SetContext();
            // ID is passed unchanged to GetAllPKTestsP on both attempts.
            PKTestList returnList = GetAllPKTestsP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnList = GetAllPKTestsP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnList;
        }

        public override PKTest GetPKTest(string Name, int GroupID)
        {
            SetContext();
            // Lookup by name within a group; the overload below looks up by ID.
            PKTest returnTest = GetPKTestP(Name, GroupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnTest = GetPKTestP(Name, GroupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnTest;
        }

        public override PKTest GetPKTest(int ID)
        {
            SetContext();
            // Lookup by ID, with one retry.
            PKTest returnTest = GetPKTestP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                returnTest = GetPKTestP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return returnTest;
        }

        public override void DeletePKTest(int ID)
        {
            SetContext();
            // The delete helper is called again with the same ID if the first token check fails.
            DeletePKTestP(ID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                DeletePKTestP(ID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void MovePKTest(int PKTestID, int GroupID)
        {
            SetContext();
            // Moves the test to GroupID; on retry the move is requested a second time with the
            // same arguments.
            MovePKTestP(PKTestID, GroupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                MovePKTestP(PKTestID, GroupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override int AddPKTest(PKTest Test)
        {
            SetContext();
            // As with AddPKTestGroup, the returned ID is taken from the last attempt.
            int testID = AddPKTestP(Test);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                testID = AddPKTestP(Test);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return testID;
        }

        public override void AddEditPKTestGroupAttributes(int groupID, clsPreferencesList attributes)
        {
            // A null or empty attributes list leaves buffer null, so null is passed on rather than
            // a zipped empty serialization.
            byte[] buffer = null;
            if (attributes != null && attributes.Count != 0)
                buffer = Zip.ZipData(attributes.GetSerialization());

            // Delegates to the byte-array overload, which owns the context and token handling.
            AddEditPKTestGroupAttributesComp(groupID, buffer);
        }

        public override void AddEditPKTestGroupAttributesComp(int groupID, byte[] attributes)
        {
            SetContext();
            // Calls m_oDataAccess rather than a P helper; the bytes, including null, are sent
            // unchanged on both attempts.
            m_oDataAccess.AddEditPKTestGroupAttributesComp(groupID, attributes);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.AddEditPKTestGroupAttributesComp(groupID, attributes);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override clsPreferencesList GetPKTestGroupAttributes(int groupID)
        {
            // Starts with an empty list so that callers receive an empty list, not null, when no
            // attribute data is stored.
            clsPreferencesList attributes = new clsPreferencesList();

            byte[] buffer = GetPKTestGroupAttributesComp(groupID);
            // A null buffer skips unzipping, so the empty list is returned. Otherwise the data is
            // unzipped to a string and loaded into the list.
            if (buffer != null)
            {
                string xml = Zip.UnZipData(buffer);
                attributes.LoadSerialization(xml);
            }

            return attributes;
        }

        public override byte[] GetPKTestGroupAttributesComp(int groupID)
        {
            SetContext();
            // Returns the raw compressed bytes; the token retry happens here, so the uncompressed
            // overload above gets it through this call.
            byte[] buffer = m_oDataAccess.GetPKTestGroupAttributesComp(groupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                buffer = m_oDataAccess.GetPKTestGroupAttributesComp(groupID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return buffer;
        }

        public override void SavePKTestResultInformation(PKTestCaseResultsList results)
        {
            SetContext();
            // The results are serialized once, before the first call, and the same buffer is
            // reused on retry.
            byte[] buffer = results.GetBinarySerialization();
            m_oDataAccess.SavePKTestResultInformation(buffer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.SavePKTestResultInformation(buffer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void SavePKTestSessionTestCases(int PKTestSessionID, int?[] PKTestCaseID)
        {
            SetContext();
            // The nullable ID array goes to m_oDataAccess directly without serialization; the
            // overload below serializes an input object instead.
            m_oDataAccess.SavePKTestSessionTestCases(PKTestSessionID, PKTestCaseID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.SavePKTestSessionTestCases(PKTestSessionID, PKTestCaseID);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override void SavePKTestSessionTestCases(SavePKTestSessionTestCaseInputParam inputParam)
        {
            SetContext();
            byte[] buffer;

            // Serialized once and reused for the retry.
            buffer = inputParam.GetBinarySerialization();
            m_oDataAccess.SavePKTestSessionTestCases(buffer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.SavePKTestSessionTestCases(buffer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }


        public override int SavePKTestSessionInformation(PKTestRunSessionInformation session)
        {
            // The -1 is overwritten by the first call's result, so it is never returned.
            int ret = -1;
            SetContext();
            // The session is serialized before the call, and the retry sends the same bytes and
            // keeps the second returned value.
            byte[] buffer = session.GetBinarySerialization();
            ret = m_oDataAccess.SavePKTestSessionInformation(buffer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ret = m_oDataAccess.SavePKTestSessionInformation(buffer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return ret;
        }

        public override void SavePKTestSessionClientResults(PKTestSessionClientResultList results)
        {
            SetContext();
            // Results are serialized once, and the identical buffer is sent on both attempts.
            byte[] buffer = results.GetBinarySerialization();
            m_oDataAccess.SavePKTestSessionClientResults(buffer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.SavePKTestSessionClientResults(buffer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override BaseLineDataList GetBaseLineSessionInfo()
        {
            // The list is filled by LoadBinarySerialization rather than being replaced, so the
            // same instance is returned.
            BaseLineDataList list = new BaseLineDataList();

            SetContext();
            byte[] buffer = m_oDataAccess.GetBaseLineSessionInfo();
            // The bytes are loaded into the list before the token is checked; when a retry
            // happens, the second buffer is loaded into this same list instance.
            list.LoadBinarySerialization(buffer);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                buffer = m_oDataAccess.GetBaseLineSessionInfo();
                list.LoadBinarySerialization(buffer);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return list;
        }

        public override Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs)
        {
            // The empty dictionary is replaced by m_oDataAccess's result, so the caller receives
            // whatever that call returns.
            Dictionary<string, int> dic = new Dictionary<string, int>();

            SetContext();
            // The params array sGroupIDs is passed on as a single array; the retried dictionary
            // replaces the first.
            dic = m_oDataAccess.GetTestCaseCount(sGroupIDs);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                dic = m_oDataAccess.GetTestCaseCount(sGroupIDs);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return dic;
        }

        public override void SetBaseLineSessionInfo(int iSessionID, string[] sIDs)
        {
            SetContext();
            // The session ID and string IDs go unchanged to m_oDataAccess on both attempts.
            m_oDataAccess.SetBaseLineSessionInfo(iSessionID, sIDs);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                m_oDataAccess.SetBaseLineSessionInfo(iSessionID, sIDs);
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
        }

        public override bool TestSessionClientResultsHasData()
        {
            // The false default is overwritten by the first call, so the returned flag always
            // comes from m_oDataAccess.
            bool bVal = false;

            SetContext();

            bVal = m_oDataAccess.TestSessionClientResultsHasData();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                bVal = m_oDataAccess.TestSessionClientResultsHasData();
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }
            return bVal;
        }

        public override PKTestTemplate GetPKTestTemplate(int templateID)
        {
            // The template object is created here and filled in place from the returned bytes.
            PKTestTemplate template = new PKTestTemplate();

            SetContext();

            // The bytes are deserialized before the token check, and a retry loads the second
            // response into the same template object.
            template.LoadBinarySerialization(m_oDataAccess.GetPKTestTemplate(templateID));
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                template.LoadBinarySerialization(m_oDataAccess.GetPKTestTemplate(templateID));
                if (InvalidToken())
                    throw CommonFunctions.CreateInvalidTokenMessageException();
            }

            return template;
        }

        #endregion
    }
}
