/*
 * Each override hands its call, unchanged, to the wrapped instance held in m_oRemoteDataAccessSQL,
 * and wraps that call in a disposable LogMethod scope. Every method follows the same order. It
 * first builds a LogMethod from the wrapped instance's MachineID, UserID and ConnectionString plus
 * a literal method name, then enters a using block, calls the same-named wrapped member with the
 * same arguments in the same order, and lets the block dispose the logger after that call returns
 * or throws. No argument is altered, no result is changed or cached, and no exception is caught,
 * so callers see exactly what the wrapped layer produces. The only state these methods read is the
 * wrapped instance field.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ResourceSchedulingClassLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// This class is a simple pass through that logs each call made to the wrapped RemoteDataAccess layer.
    /// It derives from ARemoteDataAccessSQL and overrides its methods, forwarding each one to the wrapped instance.
    /// </summary>
    internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Although GetGlobalSettings takes no input, the logger is still built first, so the
        /// wrapped instance's MachineID, UserID and ConnectionString are read before the forwarded
        /// call starts.
        /// </summary>
        public override GlobalSettings GetGlobalSettings()
        {
            // The fourth argument is a literal that must be kept equal to the method name by hand.
            // If the override is renamed and this string is not updated, the logger keeps
            // receiving the old name.
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetGlobalSettings");
            // The using block calls Dispose on the logger whether the forwarded call returns
            // normally or throws. Every scope opened here is therefore closed before control
            // leaves the method.
            using(oLogger)
            {
                   // The return expression is evaluated inside the using block. The wrapped call
                   // finishes first, the logger is disposed next, and only then does the value go
                   // back to the caller.
                   return m_oRemoteDataAccessSQL.GetGlobalSettings();            }
        }
        /// <summary>
        /// GroupID goes through untouched, so an empty or unknown Guid is handled entirely by the
        /// wrapped layer.
        /// </summary>
        public override string GetGroupName(Guid GroupID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetGroupName");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetGroupName(GroupID);            }
        }
        /// <summary>
        /// The logger is given the wrapped instance's own UserID, not the userID argument. The two
        /// differ whenever a caller asks about a user other than the one the wrapped instance
        /// carries.
        /// </summary>
        public override string GetGroupNameForUser(Guid userID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetGroupNameForUser");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetGroupNameForUser(userID);            }
        }
        /// <summary>
        /// Nothing is stored between calls, so each request for group securities reaches the
        /// wrapped layer again.
        /// </summary>
        public override GroupSecuritysList GetGroupSecuritys()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetGroupSecuritys");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetGroupSecuritys();            }
        }
        /// <summary>
        /// The wrapper returns the same List reference it receives from the wrapped call and
        /// neither copies nor filters it.
        /// </summary>
        public override List<string> GetGroupsToApps(Guid GroupID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetGroupsToApps");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetGroupsToApps(GroupID);            }
        }
        /// <summary>
        /// A single hash-code entry is fetched by line item master ID and passed straight back. A
        /// missing entry gives whatever the wrapped layer returns in that case.
        /// </summary>
        public override LineItemMasterHashCode GetHashCodeEntryForLineItemMaster(Guid LineItemMasterID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetHashCodeEntryForLineItemMaster");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetHashCodeEntryForLineItemMaster(LineItemMasterID);            }
        }
        /// <summary>
        /// This method and GetHashCodesForQuote both take a QuoteID and return the same list type.
        /// They go to distinct wrapped members and are logged under distinct names, so neither
        /// stands in for the other.
        /// </summary>
        public override LineItemMasterHashCodeList GetHashCodesForLineItemMasters(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetHashCodesForLineItemMasters");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetHashCodesForLineItemMasters(QuoteID);            }
        }
        public override LineItemMasterHashCodeList GetHashCodesForQuote(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetHashCodesForQuote");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetHashCodesForQuote(QuoteID);            }
        }
        public override ZALDETIA.CommonLibrary.HeldItemTypeList GetHeldItemTypes()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetHeldItemTypes");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetHeldItemTypes();            }
        }
        /// <summary>
        /// The wrapper neither fills nor disposes the DataTable; ownership passes from the wrapped
        /// layer straight to the caller.
        /// </summary>
        public override DataTable GetHistoricalServiceTable(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetHistoricalServiceTable");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetHistoricalServiceTable(QuoteID);            }
        }
        /// <summary>
        /// The result is a Guid, a value type, so a missing default address cannot come back as
        /// null from this layer; what it returns in that case is up to the wrapped call.
        /// </summary>
        public override Guid GetIDForDefaultShippingAddress(Guid clientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIDForDefaultShippingAddress");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIDForDefaultShippingAddress(clientID);            }
        }
        /// <summary>
        /// Five arguments are forwarded in their declared order. A null clientID or null
        /// categoryName passes through as null. loadCharges and useLicenseFiltering are both bool,
        /// so swapping them here would still compile and must be checked by eye.
        /// </summary>
        public override InstallationCategoryList GetInstallationCategories(bool loadCharges, int licenseID, bool useLicenseFiltering, Guid? clientID, string categoryName)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetInstallationCategories");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetInstallationCategories(loadCharges, licenseID, useLicenseFiltering, clientID, categoryName);            }
        }
        /// <summary>
        /// licenseID, useLicenseFiltering, clientID and chargeName keep the same relative order as
        /// in GetInstallationCategories, minus loadCharges. A nullable clientID passes through
        /// unchanged.
        /// </summary>
        public override ZALDETIA.CommonLibrary.InstallationChargeList GetInstallationChargesAll(int licenseID, bool useLicenseFiltering, Guid? clientID, string chargeName)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetInstallationChargesAll");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetInstallationChargesAll(licenseID, useLicenseFiltering, clientID, chargeName);            }
        }
        /// <summary>
        /// gClientID is looked up on the client side, while GetInstallerClientList below takes an
        /// installer ID. The wrapper does not check which kind of Guid it was given.
        /// </summary>
        public override ClientInstallersList GetInstallerClientCharges(Guid gClientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetInstallerClientCharges");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetInstallerClientCharges(gClientID);            }
        }
        /// <summary>
        /// The DataSet comes back as the wrapped layer built it, and the wrapper does not dispose
        /// it.
        /// </summary>
        public override DataSet GetInstallerClientList(Guid InstallerID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetInstallerClientList");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetInstallerClientList(InstallerID);            }
        }
        public override List<string> GetIntegrationGroups()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIntegrationGroups");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIntegrationGroups();            }
        }
        /// <summary>
        /// A ClientID maps to an integration ID returned as a string. An unknown client yields
        /// whatever string or null the wrapped layer returns.
        /// </summary>
        public override string GetIntegrationID(Guid ClientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIntegrationID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIntegrationID(ClientID);            }
        }
        /// <summary>
        /// The integer ID is forwarded as is, so zero or negative values are not rejected here.
        /// </summary>
        public override ZALDETIA.IntegrationLog.IntegrationLog GetIntegrationLog(int ID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIntegrationLog");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIntegrationLog(ID);            }
        }
        public override ZALDETIA.IntegrationLog.IntegrationLogSourceList GetIntegrationLogSources()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIntegrationLogSources");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIntegrationLogSources();            }
        }
        /// <summary>
        /// Each call is forwarded with no caching. Two calls in a row therefore give whatever two
        /// separate wrapped calls give, and logging adds no ID handling of its own.
        /// </summary>
        public override int GetIntegrationLogTransactionID()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIntegrationLogTransactionID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIntegrationLogTransactionID();            }
        }
        /// <summary>
        /// sourceName may be null or empty; the wrapper passes it on without checking.
        /// </summary>
        public override int GetIntegrationSourceID(string sourceName)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetIntegrationSourceID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetIntegrationSourceID(sourceName);            }
        }
        public override int GetInvoiceMethod(Guid ClientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetInvoiceMethod");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetInvoiceMethod(ClientID);            }
        }
        /// <summary>
        /// defaultReport is passed by reference straight through, so anything the wrapped call
        /// writes lands directly in the caller's variable. The wrapper never reads it. Because ref
        /// aliases the caller's variable, a write made before an exception remains visible
        /// afterwards.
        /// </summary>
        public override Dictionary<string, string> GetInvoiceReports(ref string defaultReport)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetInvoiceReports");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetInvoiceReports(ref defaultReport);            }
        }
        public override JobSite GetJobSite(Guid JobSiteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetJobSite");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetJobSite(JobSiteID);            }
        }
        /// <summary>
        /// The job site list is keyed by client; an empty Guid goes through and the wrapped layer
        /// decides the result.
        /// </summary>
        public override JobSiteList GetJobSitesForClient(Guid ClientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetJobSitesForClient");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetJobSitesForClient(ClientID);            }
        }
        /// <summary>
        /// DateTime is a value type, so a quote with no update record cannot produce null at this
        /// layer.
        /// </summary>
        public override DateTime GetLastUpdateTime(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLastUpdateTime");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLastUpdateTime(QuoteID);            }
        }
        public override NameGUIDList GetLicensedApplications()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLicensedApplications");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLicensedApplications();            }
        }
        /// <summary>
        /// The one-line body still forwards inside the logger's using block, so it behaves exactly
        /// like the multi-line bodies around it.
        /// </summary>
        public override int GetLicenseIDForClient(Guid clientID, string applicationName)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLicenseIDForClient");
            using(oLogger)
            {                return m_oRemoteDataAccessSQL.GetLicenseIDForClient(clientID, applicationName);            }
        }
        /// <summary>
        /// The same applicationName parameter as GetLicenseIDForClient is forwarded, but for a user
        /// and returning a list of license IDs rather than one.
        /// </summary>
        public override List<int> GetLicenseIDsForUser(Guid userID, string applicationName)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLicenseIDsForUser");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLicenseIDsForUser(userID, applicationName);            }
        }
        public override NameGUID GetLimitedClientInfo(Guid clientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLimitedClientInfo");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLimitedClientInfo(clientID);            }
        }
        /// <summary>
        /// The lookup is by the string QuoteNumber rather than a Guid; a null or empty number is
        /// forwarded unchanged.
        /// </summary>
        public override LineItemMasterLimitedList GetLimitedLineItemMasterInfo(string QuoteNumber)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLimitedLineItemMasterInfo");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLimitedLineItemMasterInfo(QuoteNumber);            }
        }
        public override GuidNameList GetLimitedMachineList()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLimitedMachineList");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLimitedMachineList();            }
        }
        public override clsUserList GetLimitedUserInfoBySecurity(string security)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLimitedUserInfoBySecurity");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLimitedUserInfoBySecurity(security);            }
        }
        public override GuidNameList GetLimitedUserList()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLimitedUserList");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLimitedUserList();            }
        }
        /// <summary>
        /// gQuoteID selects charges for a whole quote as a DataTable.
        /// GetLineItemAdditionalChargesByLineItemID below returns a typed list for a single line.
        /// </summary>
        public override DataTable GetLineItemAdditionalCharges(Guid gQuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemAdditionalCharges");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemAdditionalCharges(gQuoteID);            }
        }
        public override List<LineItemAdditionalCharge> GetLineItemAdditionalChargesByLineItemID(Guid gLineItemID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemAdditionalChargesByLineItemID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemAdditionalChargesByLineItemID(gLineItemID);            }
        }
        public override LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemHistoryLineNumbers");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemHistoryLineNumbers(QuoteID);            }
        }
        /// <summary>
        /// This method both returns a value and takes LineItemIDList by ref. The wrapped call may
        /// add to the caller's list or point the caller's variable at a different list, and either
        /// change is seen by the caller with no step here.
        /// </summary>
        public override LineItemIDList GetLineItemIDListForUnitConfigConversion(Guid LIMasterID, ref List<Guid> LineItemIDList)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemIDListForUnitConfigConversion");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemIDListForUnitConfigConversion(LIMasterID, ref LineItemIDList);            }
        }
        /// <summary>
        /// This overload takes only the master ID and is logged under the same name string as the
        /// SqlConnection overload that follows.
        /// </summary>
        public override List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemIDsFromLineItemMasterID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemIDsFromLineItemMasterID(LineItemMasterID);            }
        }
        /// <summary>
        /// The caller's SqlConnection and SqlTransaction are handed on as they are, and this
        /// wrapper does not commit, roll back or close them. The logger still receives
        /// m_oRemoteDataAccessSQL.ConnectionString, not conn's, and the same name string as the
        /// overload above, so the two calls reach LogMethod with identical name arguments.
        /// </summary>
        public override List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID, SqlConnection conn, SqlTransaction trans)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemIDsFromLineItemMasterID");
            using(oLogger)
            {                return m_oRemoteDataAccessSQL.GetLineItemIDsFromLineItemMasterID(LineItemMasterID, conn, trans);            }
        }
        /// <summary>
        /// This method returns nothing; results come back only through the three ref parameters,
        /// which alias the caller's variables. The using block simply ends after the call, and the
        /// values are already in place.
        /// </summary>
        public override void GetLineItemInfo(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemInfo");
            using(oLogger)
            {
                    m_oRemoteDataAccessSQL.GetLineItemInfo(gLineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);
            }
        }
        /// <summary>
        /// The user context is typed as UserContexts here, while GetLineItemsForQuote takes a plain
        /// int. The wrapper converts neither; each is passed as received.
        /// </summary>
        public override DataTable GetLineItemInstallationChargesForQuote(Guid QuoteID, UserContexts userContext)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemInstallationChargesForQuote");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemInstallationChargesForQuote(QuoteID, userContext);            }
        }
        public override List<LineItemInstallLineModification> GetLineItemInstallLineModification(Guid gLineItemID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemInstallLineModification");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemInstallLineModification(gLineItemID);            }
        }
        /// <summary>
        /// Both the hash type and the master ID are forwarded in that order to pick one stored hash
        /// string.
        /// </summary>
        public override string GetLineItemMasterHashCode(LineItemMasterHashCodeTypes type, Guid LineItemMasterID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemMasterHashCode");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemMasterHashCode(type, LineItemMasterID);            }
        }
        /// <summary>
        /// The audit list for one master is returned without change. GetLineItemMasterHashCodeXML
        /// then takes an int ID rather than the master Guid.
        /// </summary>
        public override LineItemMasterHashCodeAuditList GetLineItemMasterHashCodes(Guid LineItemMasterID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemMasterHashCodes");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemMasterHashCodes(LineItemMasterID);            }
        }
        public override string GetLineItemMasterHashCodeXML(int ID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemMasterHashCodeXML");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemMasterHashCodeXML(ID);            }
        }
        /// <summary>
        /// This maps a line item ID back to its master ID. Because the result is a Guid, a missing
        /// line cannot be returned as null.
        /// </summary>
        public override Guid GetLineItemMasterID(Guid lineItemID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemMasterID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemMasterID(lineItemID);            }
        }
        public override List<Guid> GetLineItemMasterIDs(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemMasterIDs");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemMasterIDs(QuoteID);            }
        }
        /// <summary>
        /// UserContext is a plain int and is forwarded without any range check.
        /// </summary>
        public override List<LineItemInformation> GetLineItemsForQuote(Guid QuoteID, int UserContext)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLineItemsForQuote");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLineItemsForQuote(QuoteID, UserContext);            }
        }
        public override WeltaRia.WebCommon.FENMEROCultureList GetLocalizations()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLocalizations");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLocalizations();            }
        }
        /// <summary>
        /// GetLockTime and GetLockUserName are separate forwarded calls. Reading both gives two
        /// logger scopes and two independent results, with nothing tying them together here.
        /// </summary>
        public override DateTime GetLockTime(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLockTime");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLockTime(QuoteID);            }
        }
        public override string GetLockUserName(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLockUserName");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLockUserName(QuoteID);            }
        }
        /// <summary>
        /// Three adjacent bool flags precede PKVendorID. Their order must match the wrapped
        /// signature exactly, because misordering them would still compile.
        /// </summary>
        public override LoginSynchronizationCategories GetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, int PKVendorID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetLoginSynchronizationCategories");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetLoginSynchronizationCategories(IsExternalUser, IsClientSync, IsOnlyClientSync, PKVendorID);            }
        }
        /// <summary>
        /// Logging uses the wrapped instance's MachineID, while the lookup uses the MachineID
        /// argument. The same name refers to two different values on this line.
        /// </summary>
        public override string GetMachineName(Guid MachineID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetMachineName");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetMachineName(MachineID);            }
        }
        /// <summary>
        /// The dictionary is keyed by Guid and returned as the wrapped layer built it. The wrapper
        /// does not check for empty or duplicate content.
        /// </summary>
        public override Dictionary<Guid, MachineDownloadInformation> GetMachinePKDownloadInformationFromClient(Guid clientID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetMachinePKDownloadInformationFromClient");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetMachinePKDownloadInformationFromClient(clientID);            }
        }
        /// <summary>
        /// C# requires every out parameter to be assigned before a normal return. Passing dMinAmt
        /// and dMaxAmt as out to the wrapped call meets that rule, since the wrapped method must
        /// assign them. If that call throws, the caller gets the exception and no usable values.
        /// </summary>
        public override void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetMarginAmtRange");
            using(oLogger)
            {
                    m_oRemoteDataAccessSQL.GetMarginAmtRange(ClientID, twoStepCompanyID, out dMinAmt, out dMaxAmt);
            }
        }
        /// <summary>
        /// This follows the same out pattern as GetMarginAmtRange, for percentages. Minimum comes
        /// before maximum, and swapping them at this call would still compile.
        /// </summary>
        public override void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetMarginPctRange");
            using(oLogger)
            {
                    m_oRemoteDataAccessSQL.GetMarginPctRange(ClientID, twoStepCompanyID, out dMinPct, out dMaxPct);
            }
        }
        /// <summary>
        /// The method returns nothing and has no ref or out parameter, so the only channel back to
        /// the caller in this signature is the MOTDList object itself.
        /// </summary>
        public override void GetMessageOfTheDayToApplications(clsMessageOfTheDayList MOTDList)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetMessageOfTheDayToApplications");
            using(oLogger)
            {
                    m_oRemoteDataAccessSQL.GetMessageOfTheDayToApplications(MOTDList);
            }
        }
        public override List<Message> GetMessagesForQuote(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetMessagesForQuote");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetMessagesForQuote(QuoteID);            }
        }
        /// <summary>
        /// The call takes no input; each call is forwarded, so the wrapper itself keeps no counter
        /// and adds no numbering.
        /// </summary>
        public override string GetNewClientIntegrationID()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNewClientIntegrationID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNewClientIntegrationID();            }
        }
        /// <summary>
        /// The single-argument overload and the LCID overload below pass the same name string to
        /// the logger, so the name alone does not tell them apart.
        /// </summary>
        public override ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNewestVersion");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNewestVersion(ConfiguratorID);            }
        }
        /// <summary>
        /// A null LCID passes through as null; what the wrapped layer does with it is not decided
        /// here.
        /// </summary>
        public override ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, int? LCID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNewestVersion");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNewestVersion(ConfiguratorID, LCID);            }
        }
        /// <summary>
        /// gQuoteID is the parent quote. The child number is produced entirely by the wrapped call
        /// and returned as a string.
        /// </summary>
        public override string GetNextChildQuoteNumber(Guid gQuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNextChildQuoteNumber");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNextChildQuoteNumber(gQuoteID);            }
        }
        /// <summary>
        /// This takes no argument and returns whatever message the wrapped layer supplies next; the
        /// wrapper holds no queue or position.
        /// </summary>
        public override Message GetNextMessage()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNextMessage");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNextMessage();            }
        }
        public override int GetNextReasonCodeID()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNextReasonCodeID");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNextReasonCodeID();            }
        }
        /// <summary>
        /// The int id is forwarded unchecked to fetch one test result record.
        /// </summary>
        public override NomenclaturePKTestResultData GetNomenclatureTestResultData(int id)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNomenclatureTestResultData");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetNomenclatureTestResultData(id);            }
        }
        /// <summary>
        /// The manufacturer flag is forwarded beside userID. This method and
        /// GetNotificationsCountForUser follow the same pattern as the rest despite the different
        /// spacing in their using statements.
        /// </summary>
        public override NotificationList GetNotificationsForUser(Guid userID, bool manufacturer)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNotificationsForUser");
            using (oLogger)
            {
                return m_oRemoteDataAccessSQL.GetNotificationsForUser(userID, manufacturer);
            }
        }
        /// <summary>
        /// The count is a separate wrapped call from the list above. Fetching both gives two logger
        /// scopes, and nothing here keeps the count and list consistent with each other.
        /// </summary>
        public override int GetNotificationsCountForUser(Guid userId, bool manufacturer)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetNotificationsCountForUser");
            using (oLogger)
            {
                return m_oRemoteDataAccessSQL.GetNotificationsCountForUser(userId, manufacturer);
            }
        }
        /// <summary>
        /// The order date comes back as a DateTime value. A quote without one cannot yield null
        /// through this signature.
        /// </summary>
        public override DateTime GetOrderDate(Guid QuoteID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetOrderDate");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetOrderDate(QuoteID);            }
        }
        public override ZALDETIA.CommonLibrary.OrderTypeList GetOrderTypes()
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetOrderTypes");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetOrderTypes();            }
        }
        /// <summary>
        /// IsManufacturer is the only input and is passed as given to select the parent client
        /// list.
        /// </summary>
        public override ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetParentClients(bool IsManufacturer)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetParentClients");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetParentClients(IsManufacturer);            }
        }
        /// <summary>
        /// Pay terms are fetched by Guid and returned unchanged. An unknown ID gives whatever the
        /// wrapped layer returns for it.
        /// </summary>
        public override PayTerms GetPayTerm(Guid ID)
        {
            LogMethod oLogger = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPayTerm");
            using(oLogger)
            {
                   return m_oRemoteDataAccessSQL.GetPayTerm(ID);            }
        }
    }
}
