/*
 * Declares the abstract contract for SQL-backed remote data access. It is one class that
 * implements the data access, PK test, messaging and resource scheduling interfaces plus
 * IDisposable, and it leaves nearly every member abstract for a derived class to fill in. Callers
 * must run Initialize first: it sets ConnectionString, AppConfig and the history, schema,
 * description and hashing flags, and it stores the optional logging callback that derived code
 * reads through LoggingAction. The few concrete members are thin adapters. Two overloads forward
 * to fuller abstract versions, either with a fixed argument or by discarding an out value. The
 * catalog version filtering flag fills the shared GlobalSettings cache on first use through the
 * abstract GetGlobalSettings. SearchForQuoteXMLReaders throws unless a derived class overrides it,
 * and Dispose is abstract, so releasing resources is left entirely to the derived class.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Xml;
using System.Data;
using System.Globalization;
using System.Linq;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.IntegrationLog;
using ZALDETIA.DealerIntegration.Framework;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using MindFusion.Scheduling;

namespace ZALDETIA.IDataAccess
{
  //This is the remote SQLData Access object
  public abstract class ARemoteDataAccessSQL : IDataAccess, IPKTestDataAccess, IMessagesDataAccess, IResourceSchedulingDataAccess, IDisposable
  {
    #region properties and initialize section
    /// <summary>
    /// Initialize never assigns this, so whoever creates the derived instance must set the context
    /// separately. Because it is virtual, a derived class may also compute or redirect it in its
    /// own accessors.
    /// </summary>
    public virtual RemoteDataAccessSQLContext Context { get; set; }
    /// <summary>
    /// Initialize replaces this on every call, and it is null whenever the caller omits the
    /// loggingAction argument. Invoking a null delegate throws NullReferenceException, so derived
    /// code has to test for null, or use ?.Invoke, before logging.
    /// </summary>
    protected Action<DataAccessLoggingMessage> LoggingAction;

    /// <summary>
    /// Stores the connection string and the configuration flags that the rest of the class reads.
    /// When appConfig is present, a non-empty overrideDataBaseLocation takes priority over the
    /// configured SQL connection string. Calling Initialize again overwrites ConnectionString and
    /// LoggingAction. It also overwrites the flags, but only when appConfig is non-null.
    /// </summary>
    public virtual void Initialize(string overrideDataBaseLocation, clsApplicationConfiguration appConfig, Action<DataAccessLoggingMessage> loggingAction = null)
    {
      // With no configuration object, ConnectionString takes overrideDataBaseLocation exactly as
      // given, even null or empty. AppConfig and the five flags are not touched. On a fresh
      // instance they stay null and false; on a reused instance they keep the values from the
      // previous Initialize.
      if (appConfig == null)
      {
        //order backwards to handle mismatch to FileBased data access
        ConnectionString = overrideDataBaseLocation;
      }
      else
      {
        // Override wins only when it has text. For example, override "" and a configured string
        // "Server=A" give "Server=A", while override "Server=B" gives "Server=B" and the
        // configured string is ignored.
        ConnectionString = string.IsNullOrEmpty(overrideDataBaseLocation) ? appConfig.SQLServerConnectionString : overrideDataBaseLocation;
        // These five booleans are value copies taken at this moment. If the caller later changes
        // the same settings on appConfig, the flags here do not follow; only another Initialize
        // call refreshes them.
        GenerateQuoteHistoryDetail = appConfig.GenerateQuoteHistoryDetail;
        GenerateLIHistory = appConfig.GenerateLIHistory;
        SwitchToLatestDBSchemaVersion = appConfig.SwitchToLatestDBSchemaVersion;
        UseUnCompressedDescription = appConfig.UseUnCompressedDescription;
        UseUnitConfigHashing = appConfig.UseUnitConfigHashing;
        // Unlike the copied flags, this keeps the configuration object itself. Reads through
        // AppConfig therefore see whatever state that object has at the time of the read.
        AppConfig = appConfig;
      }
      // This runs in both branches, so passing no callback clears any logger stored by an earlier
      // Initialize.
      LoggingAction = loggingAction;
    }

    /// <summary>
    /// Local database connection string
    /// </summary>
    public string ConnectionString { get; private set; }
    #endregion

    #region Abstract Methods
    /// <summary>
    /// Abstract, with both accessors, so each derived class decides where the current user identity
    /// is kept.
    /// </summary>
    public abstract Guid UserID { get; set; }
    /// <summary>
    /// Like UserID, storage of the machine identity is left to the derived class.
    /// </summary>
    public abstract Guid MachineID { get; set; }
    /// <summary>
    /// Get-only and abstract, so a derived class supplies the stock unit data access object. This
    /// class neither creates nor disposes it.
    /// </summary>
    public abstract IStockUnitDataAccess StockUnitDataAccess { get; }
    /// <summary>
    /// A settable abstract flag. Nothing in this class reads it; its meaning rests with derived
    /// classes and their callers.
    /// </summary>
    public abstract bool RunningFromApplication { get; set; }
    /// <summary>
    /// Returns the DiscountInfoList (with List items, LocalDiscountInfo) for a given ClientID on a given Effective Date
    /// </summary>
    /// <param name="ClientID">GUID for client to retrieve discounts from</param>
    /// <param name="EffectiveDate">DateTime of effective date to retrieve information for</param>
    /// <returns>Returns a List of (LocalDiscountInfo) on a given Effective Date for a given ClientID (when finished) or otherwise returns a null</returns>
    /// <remarks>Helper method to retrieve discounts listing for configurators</remarks>
    public abstract DiscountInfoList GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate);




    /// <summary>
    /// Short overload that always asks for ConfiguratorClasses value zero. The int literal 0
    /// converts implicitly to any enum type in C#, so it means whatever member of
    /// ConfiguratorClasses has the value 0.
    /// </summary>
    public ZALDETIA.CommonLibrary.ConfiguratorStruct GetVersionInfo(Guid VersionID)
    {
      // Delegates to the abstract two-argument GetVersionInfo, so every version lookup ends up in
      // the derived class.
      return GetVersionInfo(VersionID, 0);
    }

    #endregion

    #region Public Helper Methods
    /// <summary>
    /// Convenience form for callers that only need to know whether the lock is held. It drops the
    /// information about whether the lock was newly taken or an existing lock was continued.
    /// </summary>
    public bool LockQuoteOrContinueLock(Guid quoteID, Guid userID)
    {
      bool Ignore;
      // Ignore receives the newLock out value from the abstract overload and is then discarded;
      // the bool result is returned unchanged.
      return LockQuoteOrContinueLock(quoteID, userID, out Ignore);
    }

    #endregion

    #region Remoting Methods
    /// <summary>
    /// The group name lookup is keyed only by the group Guid; the derived class defines what comes
    /// back for an unknown ID.
    /// </summary>
    public abstract string GetGroupName(Guid GroupID);
    /// <summary>
    /// The three ref parameters must be initialised by the caller before the call. The
    /// implementation may read them and overwrite them with the line number, description and
    /// child-line flag for gLineItemID.
    /// </summary>
    public abstract void GetLineItemInfo(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine);
    public abstract DataSet GetUserCompanyInfo(Guid UserID);
    public abstract DataSet GetUsersForClient(Guid ClientID);
    /// <summary>
    /// Returns a name/Guid list rather than the full DataSet that GetUsersForClient returns, and
    /// the Manufacturer flag is passed straight through to the implementation.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetUsersForClientLimitedInfo(Guid ClientID, bool Manufacturer);
    public abstract ZALDETIA.CommonLibrary.Quotation.LineItemMasterList GetAllLineItemMasters(Guid QuoteID);
    /// <summary>
    /// The LineLoadingOptions overload lets the caller control how much of each line is loaded; the
    /// one-argument overload above takes only the quote ID.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.LineItemMasterList GetAllLineItemMasters(Guid quoteID, LineLoadingOptions loadingOptions);
    public abstract string GetQuoteNumber(Guid QuoteID);
    /// <summary>
    /// Takes an open SqlConnection and SqlTransaction, so code already inside a transaction can
    /// hand them to the lookup instead of relying on the plain overload.
    /// </summary>
    public abstract string GetQuoteNumber(Guid QuoteID, SqlConnection conn, SqlTransaction trans);
    /// <summary>
    /// Overloads of GetQuoteLimitedInfo differ in both key and result. This one searches by project
    /// name and returns a list capped by maxNum, with the IDs in quoteIDsToSkip excluded. The Guid
    /// overload below returns one quote and can attach its children.
    /// </summary>
    public abstract QuoteLimitedInfoList GetQuoteLimitedInfo(string projectName, int maxNum, List<Guid> quoteIDsToSkip);
    public abstract QuoteLimitedInfo GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren);

    /// <summary>
    /// Tells whether catalog version filtering rules are enabled, read from the cached global
    /// settings. It returns false when no settings are available or the key is absent. A derived
    /// class may override the whole getter because it is virtual.
    /// </summary>
    public virtual bool CatalogVersionFilteringRulesEnabled
    {
      get
      {
        // False is the answer in every case where no parsable value is found.
        bool Result = false;

        // Settings are loaded lazily on the first read and then reused. If GetGlobalSettings
        // returns null, the cache stays null and the next read calls GetGlobalSettings again.
        if (GlobalSettings == null)
        {
          GlobalSettings = GetGlobalSettings();
        }

        // Checking ContainsKey first means the indexer is read only for a key known to be present.
        if (GlobalSettings != null && GlobalSettings.ContainsKey("EnableCatalogVersionFilteringRules"))
        {
          // For a stored value of "True" or "false" in any letter case, TryParse sets Result
          // accordingly. For text such as "1" or "yes", TryParse fails, writes false into Result,
          // and the getter returns false. The bool return value of TryParse is not used.
          Boolean.TryParse(GlobalSettings["EnableCatalogVersionFilteringRules"].Value, out Result);
        }

        // The getter re-reads settings only while GlobalSettings is null. A change made through
        // SetCatalogVersionFilteringRulesEnabled therefore appears here only if GlobalSettings is
        // cleared or reloaded afterwards.
        return Result;
      }
    }

    /// <summary>
    /// Takes raw SQL command text and returns an ArrayList, but at this level it always throws.
    /// Only a derived class that overrides it can return results.
    /// </summary>
    public virtual ArrayList SearchForQuoteXMLReaders(string sqlCommandText)
    {
     // NotImplementedException reaches any caller that uses this member on a class that does not
     // override it.
     throw new NotImplementedException("This method is not implemented over remote data access.");
    }

    /// <summary>
    /// The cache shared with CatalogVersionFilteringRulesEnabled. The setter is protected, so a
    /// derived class can replace the settings or set them to null to force the getter to reload on
    /// its next read.
    /// </summary>
    protected ZALDETIA.CommonLibrary.GlobalSettings GlobalSettings { get; set; }

    /// <summary>
    /// Null until Initialize receives a non-null appConfig. A later Initialize with a null
    /// appConfig leaves the previous object in place.
    /// </summary>
    public clsApplicationConfiguration AppConfig { get; private set; }
    /// <summary>
    /// This and the following flags are false until Initialize copies them from a non-null
    /// appConfig.
    /// </summary>
    public bool GenerateLIHistory { get; private set; }
    public bool GenerateQuoteHistoryDetail { get; private set; }
    /// <summary>
    /// The only flag with a protected setter, so a derived class may switch it after Initialize,
    /// while the others change only through Initialize.
    /// </summary>
    public bool SwitchToLatestDBSchemaVersion { get; protected set; }
    public bool UseUnCompressedDescription { get; private set; }
    /// <summary>
    /// Copied from appConfig.UseUnitConfigHashing; it keeps its prior value when Initialize is
    /// called without a configuration object.
    /// </summary>
    public bool UseUnitConfigHashing { get; private set; }
    #endregion

    #region IDataAccess

    /// <summary>
    /// Takes a list of quote IDs despite the singular parameter name, and returns one DataTable for
    /// all of them.
    /// </summary>
    public abstract DataTable GetAllQuote(List<Guid> QuoteID);
    /// <summary>
    /// First of ten GetAllClients overloads, which C# tells apart purely by parameter types. For
    /// example, (true, filter, true) binds to the CheckForSubAccounts overload, while (true,
    /// filter, someGuid) binds to the ParentClientID overload further down.
    /// </summary>
    public abstract DataSet GetAllClients(bool IsManufacturer);
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filer);
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filer, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields);
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter Filter, bool CheckForSubAccounts);
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter Filter, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields, bool CheckForSubAccounts);
    /// <summary>
    /// The longest search overload, adding SearchShipAddresses to the search-field and sub-account
    /// options.
    /// </summary>
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter Filter, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses);
    public abstract string GetClientName(Guid ClientID);
    /// <summary>
    /// Transactional twin of GetClientName: the caller passes an open connection and transaction
    /// instead of letting the lookup work on its own.
    /// </summary>
    public abstract string GetClientName(Guid ClientID, SqlConnection conn, SqlTransaction trans);
    /// <summary>
    /// Lists all versions for a grouping by its Guid. GetClientVersion below is keyed by the int
    /// version ID instead, and GetCurrentClientVersion picks one version by group Guid.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientGroupingVersionList GetAllClientVersions(Guid groupID);
    public abstract ZALDETIA.CommonLibrary.ClientGroupingVersion GetClientVersion(int versionID);
    public abstract ZALDETIA.CommonLibrary.ClientGroupingVersion GetCurrentClientVersion(Guid groupID);
    public abstract ZALDETIA.CommonLibrary.Clients GetClientBasicInfo(Guid clientID);
    public abstract ZALDETIA.CommonLibrary.ClientGroupingHierarchyList GetAllClientGroupingHierarchies();
    /// <summary>
    /// The three bool flags and hierarchyID are passed straight through. The parameterless overload
    /// below carries no filtering arguments at all.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientGroupingForAdminList GetAllClientGroupings(bool forVendorExport, bool loadChildGroupIDs, bool loadClientIDs, int hierarchyID);
    public abstract ZALDETIA.CommonLibrary.ClientGroupingForAdminList GetAllClientGroupings();
    /// <summary>
    /// Besides the name and type, takes the ID of the group being edited, so the implementation can
    /// tell that group's own name apart from a clash with another group.
    /// </summary>
    public abstract bool DoesClientGroupingNameExist(string ClientName, string GroupType, Guid EditedGroupID);
    public abstract ZALDETIA.CommonLibrary.ClientGroupingForAdminList GetClientGroupingsForExport(Guid[] groupIDs);
    public abstract ZALDETIA.CommonLibrary.ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs);
    /// <summary>
    /// versionID is an int?, so null is a valid argument. forceLoadUnversionedData is a separate
    /// switch alongside it.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs, int? versionID, bool forceLoadUnversionedData);
    /// <summary>
    /// Returns an int, and the Version argument is an int of the same kind that
    /// GetClientDistributorVersion returns for a backend name.
    /// </summary>
    public abstract int ImportClientDistributor(string backendName, int Version, bool isImportFromFTP);
    public abstract int GetClientDistributorVersion(string backendName);
    public abstract HashSet<string> GetEmailFromPKVendorTable();
    /// <summary>
    /// All three parameters are ref, so the caller must assign each variable (null is allowed)
    /// before the call. The implementation may then replace the client list, the grouping list and
    /// the nullable hierarchy ID.
    /// </summary>
    public abstract void GetBrandsToClientsAndGroupings(int brandID, ref ZALDETIA.CommonLibrary.ClientsList clients, ref ZALDETIA.CommonLibrary.ClientGroupingForAdminList groupings, ref int? hierarchyID);
    public abstract void SaveBrandsToClientsAndClientGroupings(int brandID, int hierarchyID, List<Guid> clientIDs, List<Guid> clientGroupingIDs);
    public abstract bool IsClientGroupingUsedForBrandFiltering(Guid clientGroupingID);
    public abstract ZALDETIA.CommonLibrary.ClientsList GetClientsNotInSyncWithUsers(int brandID);
    public abstract void GenerateClientsToBrandRecords(List<Guid> clientList);
    /// <summary>
    /// Each brand ID is paired with a System.Windows.Forms.CheckState. CheckState has three values,
    /// Unchecked, Checked and Indeterminate, so the result carries a three-way state per brand
    /// rather than a bool.
    /// </summary>
    public abstract List<KeyValuePair<int, CheckState>> GetBrandsAllowedForClientGrouping(Guid clientGroupingID);
    /// <summary>
    /// Import methods take a searchOnly flag alongside the records and the distributor ID, and
    /// return the resulting IDs as an array: ints here, Guids for clients and groupings.
    /// </summary>
    public abstract int[] ImportClientGroupingHierarchies(ZALDETIA.CommonLibrary.ClientGroupingHierarchyList recordsToImport, int distributorID, bool searchOnly);
    public abstract Guid[] ImportClients(ZALDETIA.CommonLibrary.ClientsList recordsToImport, int distributorID, bool searchOnly);
    /// <summary>
    /// Unlike the other two import methods, this one takes updateTimestamps and a
    /// change-user-details object instead of searchOnly.
    /// </summary>
    public abstract Guid[] ImportClientGroupings(ZALDETIA.CommonLibrary.ClientGroupingForAdminList recordsToImport, int distributorID, bool updateTimestamps, ZALDETIA.CommonLibrary.ClientGroupingChangeUserDetails oClientGroupingChangeUserDetails);
    public abstract int ImportClientGroupingVersion(Guid ClientGroupID, ZALDETIA.CommonLibrary.ClientGroupingVersion ClientGroupingVersion);
    /// <summary>
    /// Takes the whole grouping object rather than an ID, so whatever fields the implementation
    /// compares come from that object.
    /// </summary>
    public abstract bool ClientGroupingVersionExists(ZALDETIA.CommonLibrary.ClientGroupingForAdmin ClientGroup);
    public abstract void UpdateUserLastUpdatedForClients(Guid[] clientIDs);
    public abstract void UpdateUserLastUpdatedForClientGrouping(Guid clientGroupingID);
    /// <summary>
    /// GetCustomClientGroups
    /// </summary>
    /// <returns>a dictionary of the custom groups with the ID as key and the Name as value</returns>
    public abstract Dictionary<Guid, string> GetCustomClientGroups();
    /// <summary>
    /// Maps each parent grouping Guid to a list of child grouping Guids, while
    /// GetClientsToClientGroupings below maps groupings to client Guids in the same shape.
    /// </summary>
    public abstract Dictionary<Guid, List<Guid>> GetClientGroupingsToClientGroupings();
    public abstract Dictionary<Guid, List<Guid>> GetClientsToClientGroupings();
    /// <summary>
    /// This overload and AddClientToCustomGroup(ClientIDs, GroupID) below carry no VersionID. Their
    /// twins further down take an explicit int VersionID.
    /// </summary>
    public abstract void AddClientGroupingToCustomGroup(List<Guid> ChildIDs, Guid ParentID);
    /// <summary>
    /// Returns an int, the same type as the VersionID the versioned Add overloads accept.
    /// </summary>
    public abstract int AddNewClientGroupVersion(Guid GroupID);
    public abstract void AddClientToCustomGroup(List<Guid> ClientIDs, Guid GroupID, int VersionID);
    public abstract void AddClientGroupingToCustomGroup(List<Guid> ChildIDs, Guid ParentID, int VersionID);
    public abstract void AddClientToCustomGroup(List<Guid> ClientIDs, Guid GroupID);
    /// <summary>
    /// Returns a bool result, while UpdateClientGroupValues takes the same value set and returns
    /// nothing.
    /// </summary>
    public abstract bool AddCustomGroupToClientGroupings(Guid GroupID, string GroupBackendName, string GroupType, bool ExcludeFromVendorExport, int GroupHierarchyID, string IntegrationID, string IntegrationID2);
    public abstract void DeleteClientGroupingToCustomGroup(Guid ParentID);
    public abstract void DeleteClientToCustomGroup(Guid GroupID);

    /// <summary>
    /// UpdateClientGroupValues
    /// </summary>
    /// <param name="GroupID">GroupID of the Custom Client to perform an update on,  The Update subroutine requires that it be </param>
    /// <param name="GroupBackendName">Name of the Group in the Backend System</param>
    /// <param name="GroupType">Type of the Custom Client Group, any text is allowed, Existing ones are "Dealer" and "Region"</param>
    /// <param name="ExcludeFromVendorExport">If True then this group and its members should be excluded from being included in the VendorExport of the clients over the Web</param>
    /// <param name="GroupHierarchyID">The hierarchy to be applied to this group</param>
    /// <param name="IntegrationID">The IntegrationID which is a unique identifier of 20 charachters assigned to each group when it is created, this is used to uniqueluy and indefinately
    /// identify a group</param>
    /// <param name="IntegrationID2">The IntegrationID2 of 20 charachters used only for future proofing only</param>
    /// <remarks>The subroutine updates a custom client group in the SQL Server Database</remarks>
    public abstract void UpdateClientGroupValues(Guid GroupID, string GroupBackendName, string GroupType, bool ExcludeFromVendorExport, int GroupHierarchyID, string IntegrationID, string IntegrationID2);
    public abstract void DeleteCustomClientGroup(Guid GroupID);
    /// <summary>
    /// Returns true if there are any active client groupings (other than the default group)
    /// </summary>
    public abstract bool HasActiveClientGroupings();
    /// <summary>
    /// Both the argument and the result are int?, so a null DefaultValue can come back as null when
    /// no client-specific value applies.
    /// </summary>
    public abstract int? GetLockPricesForXDaysFromQuoteCreation(Guid ClientID, int? DefaultValue);
    /// <summary>
    /// Unlike the int? method above, the default here is a plain DateTime, so the result is never
    /// null.
    /// </summary>
    public abstract DateTime GetPriceLockClearDate(Guid ClientID, DateTime DefaultValue);
    /// <summary>
    /// Quote and line deletes report success as a bool, and DeleteLineItemMaster needs the owning
    /// QuoteID as well as the line ID.
    /// </summary>
    public abstract bool DeleteQuote(Guid QuoteID);
    public abstract bool DeleteLineItemMaster(Guid oIMid, Guid QuoteID);
    public abstract ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(Guid quoteId);
    /// <summary>
    /// A separate name rather than an overload, since it has the same single Guid parameter as
    /// LoadQuote.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteWithoutLineInformation(Guid quoteId);

    /// <summary>
    /// The schema version overload lets the caller say which row schema version to read the quote
    /// with.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuote(Guid quoteId, ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions Version);
    /// <summary>
    /// Looks the quote up by its number string instead of its Guid.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteFromQuoteNumber(string QuoteNumber);

    /// <summary>
    /// Returns a list of QuoteRelationship objects that are child quotes of the quote with gQuoteID.
    /// </summary>
    /// <param name="QuoteID">The ID of the parent quote to find child quotes for</param>
    /// <returns>The ChildQuoteIDList contining ID and Quote Number for child Quotes</returns>
    public abstract ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList LoadChildQuotes(Guid QuoteID);
    /// <summary>
    /// Fetches one relationship between a given parent and child, where LoadChildQuotes returns all
    /// children of a parent.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.QuoteRelationShip LoadChildQuote(Guid ParentQuoteID, Guid ChildQuoteID);
    /// <summary>
    /// The reverse direction: the parents of the quote given.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.QuoteRelationShipList LoadParentQuotes(Guid QuoteID);
    /// <summary>
    /// AddSmartLineItemMaster - Adds a new Line Item to a specific quote
    /// </summary>
    /// <param name="QuoteID">Quote to add the Line Item to</param>
    /// <param name="oIM">Line Item to be added to the Quote</param>
    /// <returns>True if addition is successfully completed</returns>
    public abstract bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, Guid quoteHistoryID);
    /// <summary>
    /// Full form of AddSmartLineItemMaster. quoteLastModified, overrideHistoryAction and
    /// quoteHashCodeTypeVersion are nullable, so callers can pass null for any of them.
    /// ForceSaveAllLines is a plain bool.
    /// </summary>
    public abstract bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, Guid quoteHistoryID, bool ForceSaveAllLines, DateTime? quoteLastModified, ZALDETIA.CommonLibrary.Quotation.HistoryAction? overrideHistoryAction, QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion);
    /// <summary>
    /// Shortest form, with neither a history ID nor the extra options.
    /// </summary>
    public abstract bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM);
    /// <summary>
    /// AddSmartQuote - Adds a new smart quote object to the SQL database and verifies that it doesn't exists already first
    /// </summary>
    /// <param name="oQD">An existing quote object for verification and addition</param>
    /// <param name="gUserID">The user adding the quote</param>
    /// <returns>True if addition is completed successfully</returns>
    /// <remarks>Check for the existance of the quote based on the quote number, if one does already exist with that quote number
    /// make it a new quote by assigning it a new Guid
    /// This is the Smart Data Access method version
    /// </remarks>
    public abstract bool AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Guid gUserID);
    /// <summary>
    /// The out quoteHistoryID must be assigned by every override before it returns normally, so
    /// callers can read it right after a successful call.
    /// </summary>
    public abstract bool AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Guid gUserID, out Guid quoteHistoryID);
    /// <summary>
    /// Returns void and reports through four out parameters: the history ID, whether this was
    /// likely the first save, and two modification timestamps. C# requires each to be assigned on
    /// every normal return.
    /// </summary>
    public abstract void AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.HistoryAction? overrideHistoryAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, out DateTime quoteLastModified, out DateTime existingQuoteLastModified);

    /// <summary>
    /// AddQuote
    /// </summary>
    public abstract bool AddQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, out Guid quoteHistoryID);
    /// <summary>
    /// Plain form without the out history ID; the overload above hands it back.
    /// </summary>
    public abstract bool AddQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD);
    /// <summary>
    /// EditQuote
    /// </summary>
    /// <remarks>Adds the quote with a new revision and history</remarks>
    public abstract bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, out Guid quoteHistoryID);
    /// <summary>
    /// Four EditQuote overloads combine two choices: with or without DeleteMissingLines, and with
    /// or without the out quoteHistoryID.
    /// </summary>
    public abstract bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD);
    public abstract bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines, out Guid quoteHistoryID);
    public abstract bool EditQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, bool DeleteMissingLines);

    /// <summary>
    /// Used when we just want to quickly check to see if a line id is part of the database yet
    /// </summary>
    /// <param name="lineItemMasterID">the id to check on</param>
    /// <returns>true/false</returns>
    public abstract bool LineItemMasterExists(Guid lineItemMasterID);
    /// <summary>
    /// The LineLoadingOptions form controls how much is loaded. The one-Guid and quote-scoped forms
    /// below take no options.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, LineLoadingOptions loadingOptions);

    public abstract ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId);
    public abstract ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LoadLineItemMaster(Guid lineItemMasterId, Guid QuoteID);
    /// <summary>
    /// Read side of the quote error message; ClearQuoteError is the matching reset for the same
    /// QuoteID.
    /// </summary>
    public abstract string GetQuoteErrorMessage(Guid QuoteID);
    public abstract void ClearQuoteError(Guid QuoteID);
    /// <summary>
    /// Marking a quote with a flag
    /// </summary>
    /// <param name="QuoteID">The quoteid the quote to flag</param>
    /// <param name="Flag">The suspect type of error server-side</param>
    /// <param name="FlagMessage">The message that indicates what is suspect</param>
    public abstract void SetQuoteFlag(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteFlags Flag, string FlagMessage);
    /// <summary>
    /// Viewing if the quote has been flagged and yet the details of the flag
    /// </summary>
    /// <param name="QuoteID">Id of the quote to view the flag</param>
    /// <param name="Flag">The ref that gets passed back as the flag being viewing</param>
    /// <param name="FlagMessage">The message indicating the flag that is being set</param>
    public abstract void ViewQuoteFlag(Guid QuoteID, ref ZALDETIA.CommonLibrary.Quotation.QuoteFlags Flag, ref string FlagMessage);
    /// <summary>
    /// Clearing the quote flag only
    /// </summary>
    /// <param name="QuoteID">The Unique ID of the Quote to have the flag removed</param>
    /// <remarks>Doesn't clear any errors or messages that are associated only the flag setting</remarks>
    public abstract void ClearQuoteFlag(Guid QuoteID);

    /// <summary>
    /// GetQuoteErrorCount - Helper method to determine how many quotes contain errors/flags
    /// Returns the number of quotes that have error messages against
    /// </summary>
    /// <returns>An Integer that represents the number of quotes that have error Notes against them</returns>
    /// <remarks>This method returns the number of quotes that have the Note object populated and Qa_Status does not = clear</remarks>
    public abstract int GetQuoteErrorCount();
    /// <summary>
    /// The dirty bit comes back as a plain int, while UpdateQuoteDirtyBit writes it using the
    /// LocalQuoteDirtyBit type.
    /// </summary>
    public abstract int GetQuoteDirtyBit(Guid QuoteID);
    /// <summary>
    /// The bManufacturer flag is passed through unchanged. The three-argument overload adds an int
    /// sort option, and GetAllClientsForUser2 is a separate name with this same signature.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer);
    /// <summary>
    /// The full version lookup that the concrete one-argument GetVersionInfo forwards to.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStruct GetVersionInfo(Guid VersionID, ZALDETIA.CommonLibrary.ConfiguratorClasses ClassToLoad);
    /// <summary>
    /// Turns an int PK version number plus a configurator type into the version Guid.
    /// </summary>
    public abstract Guid GetVersionID(int pkVersion, ZALDETIA.CommonLibrary.ConfiguratorTypes configuratorType);
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID);
    /// <summary>
    /// LCID is an int?, so null is accepted; the one-argument overload above takes no LCID at all.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, int? LCID);
    /// <summary>
    /// Reports through newLock whether a fresh lock was taken as opposed to an existing one
    /// continued. The two-argument LockQuoteOrContinueLock above discards this value.
    /// </summary>
    public abstract bool LockQuoteOrContinueLock(Guid quoteID, Guid userID, out bool newLock);
    public abstract bool LockQuoteExclusive(Guid quoteID, Guid userID);
    /// <summary>
    /// evenRemoveServerLocks widens the forced unlock beyond the quoteID alone; UnlockQuote below
    /// instead requires the userID.
    /// </summary>
    public abstract void ForceUnlockQuote(Guid quoteID, bool evenRemoveServerLocks);
    public abstract void UnlockQuote(Guid quoteID, Guid userID);
    /// <summary>
    /// Returns a LockReason rather than a bool, so callers can tell apart the kinds of lock on the
    /// quote.
    /// </summary>
    public abstract LockReason QuoteLocked(Guid QuoteID);
    public abstract string GetLockUserName(Guid QuoteID);
    /// <summary>
    /// GetLockTime and GetLastUpdateTime return plain DateTime values, so they cannot signal
    /// absence with null.
    /// </summary>
    public abstract DateTime GetLockTime(Guid QuoteID);
    public abstract DateTime GetLastUpdateTime(Guid QuoteID);
    public abstract ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferencesAll();
    /// <summary>
    /// AllPrefs is passed through to choose between all preferences and a subset for the quote.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetQuotePreferences(Guid QuoteID, bool AllPrefs);
    public abstract void SavePreferences(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alPrefs);
    //LocalUserDefinedPreferences
    public abstract bool SaveFavorite(Favorite favorite);
    /// <summary>
    /// loadUnitConfiguraton controls whether the unit configuration is loaded with the favorite.
    /// </summary>
    public abstract Favorite GetUserFavorite(int favoriteID, bool loadUnitConfiguraton);
    /// <summary>
    /// Two separate flags control loading of unit configuration and unit drawing for each favorite.
    /// </summary>
    public abstract Favorites GetAllUserFavorites(Guid userID, bool loandUnitConfiguration, bool LoadUnitDrawing);
    public abstract int GetUserFavoriteCount(Guid userID);
    /// <summary>
    /// Deletes by favorite ID and also takes the user ID, so a favorite is addressed together with
    /// its owner.
    /// </summary>
    public abstract bool DeleteFavorite(int favoriteID, Guid userID);
    public abstract bool IsFavoriteNameUnique(Guid userID, string favoriteName);
    /// <summary>
    /// Takes the caller's local favorites along with the user ID and returns a Favorites result.
    /// </summary>
    public abstract Favorites GetUserSyncFavorites(Favorites localFavorites, Guid userID);


    //LocalExcluded Dates
    public abstract ExcludedDatesList GetAllExcludedDates();
    /// <summary>
    /// Writes the status as the QuoteStatus type; SetQuoteStatus further down has the same
    /// parameter shape under a different name.
    /// </summary>
    public abstract void UpdateQuoteStatus(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus qs);
    public abstract void UpdateQuoteDirtyBit(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.LocalQuoteDirtyBit DirtyBit);
    /// <summary>
    /// Returns the Quote GUID for a specific Quote Number
    /// </summary>
    /// <param name="QuoteNumber">The quote Number to get the value from</param>
    /// <returns>Returns the Quote GUID for a specific Quote Number</returns>
    /// <remarks>If the quote doesn't exist, then it returns Guid.Empty() as returned value</remarks>
    public abstract Guid GetQuoteID(string QuoteNumber);
    /// <summary>
    /// Transactional twin of GetQuoteID(string): the caller supplies an open connection and
    /// transaction.
    /// </summary>
    public abstract Guid GetQuoteID(string QuoteNumber, SqlConnection conn, SqlTransaction trans);
    /// <summary>
    /// Checks to see if a quote already exists with this quote number
    /// </summary>
    /// <param name="QuoteNumber">The quote number that we want to verify</param>
    /// <returns>True if the quote does already exists and False if it doesn't</returns>
    public abstract bool QuoteExists(string QuoteNumber);

    /// <summary>
    /// Overload chosen by argument type. A string checks by quote number (above) and a Guid checks
    /// by quote ID.
    /// </summary>
    public abstract bool QuoteExists(Guid quoteID);

    /// <summary>
    /// Checks for an int line number within one quote.
    /// </summary>
    public abstract bool QuoteLineNumberExists(Guid quoteID, int lineNumber);

    /// <summary>
    /// GetIntegrationID and GetClientIntegrationID have the identical signature (Guid ClientID)
    /// returning string. They are separate members, and the 2 and 3 variants below return further
    /// integration ID fields.
    /// </summary>
    public abstract string GetIntegrationID(Guid ClientID);
    /// <summary>
    /// Reverse lookup from an integration ID string to a single client Guid.
    /// GetClientIDsByIntegrationID and GetClientByClientIntegrationID return lists for the same
    /// kind of key.
    /// </summary>
    public abstract Guid GetClientID(string IntegrationID);
    /// <summary>
    /// Takes no arguments and returns a string integration ID for a new client.
    /// </summary>
    public abstract string GetNewClientIntegrationID();
    public abstract string GetClientIntegrationID(Guid ClientID);
    public abstract string GetClientIntegrationID2(Guid ClientID);
    public abstract string GetClientIntegrationID3(Guid ClientID);
    public abstract List<string> GetClientInitials(Guid ClientID);
    /// <summary>
    /// Picks the client field by name as a string. GetClientExtraField below selects a field by int
    /// number instead.
    /// </summary>
    public abstract string GetClientFieldAsString(Guid ClientID, string Field);
    public abstract DataSet GetPostalCodes(string PostalCode);
    /// <summary>
    /// Maps a list of sales rep IDs to user IDs; the parameterless methods below return the whole
    /// user-to-sales-rep relation in different shapes.
    /// </summary>
    public abstract List<Guid> GetUserIDsForSalesPeople(List<Guid> SalesRepIDs);
    public abstract List<Guid> GetUsersToSalesRepIDs();
    public abstract NameGUIDList GetUsersToSalesRepIDsAndNames();
    public abstract List<string> GetUsersToSalesRepCodes();
    public abstract string GetClientExtraField(Guid ClientID, int Field);
    /// <summary>
    /// Parent and child client lists both take only the manufacturer flag; GetChildClientIDs
    /// narrows to one parent.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetChildClients(bool IsManufacturer);
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetParentClients(bool IsManufacturer);
    public abstract List<Guid> GetChildClientIDs(Guid ParentClientID);
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filter, Guid ParentClientID);
    /// <summary>
    /// ExcludeParent extends the ParentClientID overload above. Both are told apart from the
    /// CheckForSubAccounts overload by the Guid argument type.
    /// </summary>
    public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filter, Guid ParentClientID, bool ExcludeParent);
    /// <summary>
    /// Three overloads select shipping by integration ID string, by client Guid, or by both.
    /// </summary>
    public abstract DataSet GetClientShipping(string IntegrationID);
    public abstract DataSet GetClientShipping(Guid ClientID);
    public abstract DataSet GetClientShipping(Guid ClientID, string IntegrationID);
    /// <summary>
    /// A differently named variant keyed by a Guid called just ID.
    /// </summary>
    public abstract DataSet GetClientShipping2(Guid ID);
    public abstract DataSet GetClientAddressList(Guid ClientID);
    //Client billing methods
    public abstract DataSet GetClientBilling2(Guid ClientID);
    /// <summary>
    /// Returns a Clients object, whereas GetClientBilling2 above returns a DataSet for the same
    /// client key.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Clients GetClientBilling(Guid ClientID);
    public abstract List<string> GetClientShippingExtraFields(Guid shippingID);
    public abstract DataSet GetClientShippingForUser(Guid UserID);
    /// <summary>
    /// SortField, a string, is passed through for ordering; the one-argument overload takes no sort
    /// field.
    /// </summary>
    public abstract DataSet GetClientShippingForUser(Guid UserID, string SortField);
    public abstract DataSet GetClientShippingDefault(Guid ClientID);
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID);
    /// <summary>
    /// Adds a ClientFilter to the three-argument overload above.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsForUser(Guid UserID, bool Manufacturer, bool DisplayIntegrationID, ZALDETIA.CommonLibrary.ClientFilter filter);
    /// <summary>
    /// Returns a single client Guid for the user, unlike the list-returning overloads around it.
    /// </summary>
    public abstract Guid GetClientForUser(Guid UserID);
    public abstract ClientDataList GetClientListForContactInfo(ZALDETIA.CommonLibrary.ClientsStruct ContactInfo);
    public abstract int GetClientsForUserCount(Guid UserID, bool Manufacturer);
    /// <summary>
    /// Five out values: client count, name, bill city, state and phone. C# requires an override to
    /// assign every one before returning normally, even when the user has no client.
    /// </summary>
    public abstract void GetClientInformationForUserInfoFile(Guid UserID, bool IsInternalUser, bool LoadClientsOnDemand, out int ClientCount, out string ClientName, out string BillCity, out string BillState, out string BillPhone);
    public abstract UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer);
    public abstract UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, Guid? filterByUserId);
    /// <summary>
    /// Boolean check for one specific user. GetUsersCorrespondingTo with a non-null filterByUserId
    /// returns a list for the same question.
    /// </summary>
    public abstract bool DoesUserCorrespondTo(Guid userID, bool isManufacturer, Guid lookForUserId);
    public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetClientsIntegrationIDForUser(Guid UserID, bool bManufacturer);
    /// <summary>
    /// Takes the user IDs as one string, whereas GetUsersFromIDs takes a List&lt;Guid&gt;.
    /// </summary>
    public abstract clsUserList GetUsers(bool AllUsers, string UserIDs);
    public abstract DataSet GetShippingZones();
    /// <summary>
    /// Typed list of shipping zones, where GetShippingZones above returns a DataSet.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList GetShippingZoneList();
    /// <summary>
    /// ClientShippingID is a Guid?, so null is a valid argument, and OnlyVisibleToConsumer narrows
    /// the methods returned.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer);
    /// <summary>
    /// ClientID is nullable here, so a call with null is allowed.
    /// </summary>
    public abstract PayTermsList GetPayTerms(Guid? ClientID);
    /// <summary>
    /// Single pay term lookups: by ship address, by code string, and by the pay term's own Guid.
    /// </summary>
    public abstract PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID);
    public abstract PayTerms GetPayTermByCode(string payTermsCode);
    public abstract PayTerms GetPayTerm(Guid ID);

    /// <summary>
    /// Get specific information about all sales people or sales people for a specific client
    /// </summary>
    /// <param name="ClientID">The ClientID of the client that you would like information about their Sales reps, leave null to get all sales people</param>
    /// <returns>A list containing the Sales Person information as requested from the method</returns>
    public abstract SalesRepList GetSalesPeople(Guid? ClientID);
    public abstract ShippingBranchList GetShippingBranches();
    public abstract ShippingBranch GetShippingBranch(Guid ID);
    /// <summary>
    /// Maps a product group name, a string, to a list of shipping branch Guids.
    /// </summary>
    public abstract List<Guid> GetShippingBranchIdsForProductGroup(string productGroupName);
    /// <summary>
    /// Gathers header data for a client and ship address, taking a discount date and an int
    /// promotion ID. HaveQuote says whether a quote already exists.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableData(Guid ClientID, Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, int QuotePromotionID);
    /// <summary>
    /// Returns the allowed margin amount range through two out doubles, for a client plus a
    /// two-step company.
    /// </summary>
    public abstract void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt);
    public abstract void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct);
    /// <summary>
    /// System-wide margin bounds come back through four out doubles. SaveSystemMarginSettings takes
    /// the same four values in the same order and returns a bool.
    /// </summary>
    public abstract void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt);
    /// <summary>
    /// Mixes float and double parameters: the tax values are double, while margin, freight and
    /// labor are float. Callers passing doubles for the float slots need an explicit cast.
    /// </summary>
    public abstract void SaveQuotePrefs(float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, ZALDETIA.CommonLibrary.Quotation.MarkupTypes pricingType, string disclaimer);
    public abstract ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetUserPreferences();
    /// <summary>
    /// Saves a discount code list under a DiscountCodesContext, the same context type used by
    /// GetClientDiscountCodes and SaveClientDiscountCodes.
    /// </summary>
    public abstract void SaveUserDiscountCodes(ZALDETIA.CommonLibrary.NameValue.DiscountCodeList discountCodes, ZALDETIA.CommonLibrary.DiscountCodesContext discountCodesContext);
    public abstract bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt);
    /// <summary>
    /// This method returns a list of ConfiguratorStructure objects that contains all the configurator versions for our system.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK);
    /// <summary>
    /// Four GetAllConfigurators overloads combine IncludeTestPK and a nullable LCID; the
    /// parameterless one takes neither.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK, int? LCID);
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators();
    public abstract ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(int? LCID);
    /// <summary>
    /// Search input and output are both typed, so callers never pass raw SQL to this member.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.AdvancedSearch.QuoteSearchResultList SearchForQuote(ZALDETIA.CommonLibrary.AdvancedSearch.SqlSearchParameters SearchParams);
    /// <summary>
    /// GetDisclaimer and SaveDisclaimer(string) carry no quote. Their QuoteID overloads read and
    /// write a disclaimer tied to one quote.
    /// </summary>
    public abstract string GetDisclaimer();
    public abstract string GetQuoteDisclaimer(Guid QuoteID);
    public abstract void SaveDisclaimer(string Disclaimer);
    public abstract void SaveDisclaimer(string Disclaimer, Guid QuoteID);
    /// <summary>
    /// Returns security as a string; the client overload below scopes it to one ClientID.
    /// </summary>
    public abstract string GetUserSecurity();
    public abstract string GetUserClientSecurity(Guid ClientID);
    /// <summary>
    /// This method returns true if the PK version passed in is used any Paradigm+ Quote, UnitConfig, LineItem or Season record
    /// </summary>
    /// <param name="VersionID">The version to check</param>
    public abstract bool CheckForPKVersion(Guid VersionID);

    /// <summary>
    /// Retrieves the info needed to display the quotes and their children (if specified via loadChildren param).
    /// </summary>
    /// <param name="QuoteIDs">The IDs for the quotes that you wish to retrieve info for.</param>
    /// <param name="loadChildren">Indicates whether or not child quote info should also be loaded into the QuoteLimitedInfo objects (5x hit on performance!).</param>
    /// <returns>The quote info corresponding to the quote ids passed in.</returns>
    public abstract QuoteLimitedInfoList BuildQuoteTree(List<Guid> QuoteIDs, bool loadChildren);

    /// <summary>
    /// Returns all the data necessary to show a list of project folders and their attributes in a grid view
    /// </summary>
    /// <param name="metaData">A list created from whatever is the current View Layout </param>
    /// <param name="numberOfQuotesLimit">Max number of quotes to return</param>
    /// <param name="QuoteIDs">List of Quote GUIDs to restrict the data returned by</param>
    /// <param name="loadRelatedQuotes">True to load related quote data, false to not</param>
    /// <remarks>Created for Project Grid Display (modal layout Manager) which is used by CenterPoint, OrderProcessing, CalnoVio, and Performance Quoting</remarks>
    public abstract ZALDETIA.CommonLibrary.Quotation.ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, int numberOfQuotesLimit, List<Guid> QuoteIDs, bool loadRelatedQuotes);

    /// <summary>
    /// Simple overload for the complete method that Actually builds the information.
    /// </summary>
    public abstract QuoteLimitedInfo BuildQuoteTree(Guid QuoteID, bool loadChildren);
    /// <summary>
    /// Message-of-the-day members follow a load, edit and delete pattern. MessageOfTheDayCount is
    /// scoped to one user.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList GetAllMessageOfTheDay();
    /// <summary>
    /// Returns void and takes the list as its argument, so any result is delivered through that
    /// list object.
    /// </summary>
    public abstract void GetMessageOfTheDayToApplications(ZALDETIA.CommonLibrary.MessageOfTheDay.clsMessageOfTheDayList MOTDList);
    public abstract void AddEditMessageOfTheDay(ZALDETIA.CommonLibrary.MessageOfTheDay.clsMessageOfTheDay MOTD);
    public abstract void DeleteMessageOfTheDay(Guid MessageID);
    public abstract void UpdateLastMsgOfTheDayUpdated();
    public abstract int MessageOfTheDayCount(Guid userID);
    /// <summary>
    /// Ship, requested and order dates come back as plain DateTime, which cannot be null.
    /// </summary>
    public abstract DateTime GetShipDate(Guid QuoteID);
    public abstract DateTime GetDateRequested(Guid QuoteID);
    public abstract DateTime GetOrderDate(Guid QuoteID);
    public abstract ZALDETIA.CommonLibrary.ClientInfo GetConfiguratorClientInfo(Guid ClientID);
    public abstract ZALDETIA.CommonLibrary.ClientShippingInfo GetConfiguratorClientShippingInfo(Guid ShippingID);
    /// <summary>
    /// GetClientShippingInfo decides whether shipping data is included. EffectiveDate,
    /// LoadWarranties and the list of forced promotion IDs are passed alongside it.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientInformationPassedToConfigurator GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo, DateTime EffectiveDate, bool LoadWarranties, List<int> forcedPromotions);
    public abstract string GetUserName(Guid UserID);
    /// <summary>
    /// Transactional twin of GetUserName for callers holding an open connection and transaction.
    /// </summary>
    public abstract string GetUserName(Guid UserID, SqlConnection conn, SqlTransaction trans);
    public abstract ZALDETIA.CommonLibrary.Quotation.MarkupTypes GetClientMarkupType(Guid ClientID);
    /// <summary>
    /// Keyed by a shipping ID. GetDefaultShippingMethods further down, with the trailing s, is
    /// keyed by ClientID instead; both return a single Guid.
    /// </summary>
    public abstract Guid GetDefaultShippingMethod(Guid ShippingID);
    public abstract TwoStepCompanyDataList GetCompanyList(Guid ClientID);
    public abstract TwoStepCompanyData GetCompany(Guid CompanyID);
    /// <summary>
    /// Two-step company lookups all take the company Guid; GetTwoStepCompanyName also has a
    /// transactional overload.
    /// </summary>
    public abstract TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceType(Guid companyID);
    public abstract TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupType(Guid companyID);
    public abstract TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID);
    public abstract string GetTwoStepCompanyName(Guid companyID);
    public abstract string GetTwoStepCompanyName(Guid companyID, SqlConnection conn, SqlTransaction trans);
    public abstract LineItemMasterHashCodeList GetHashCodesForLineItemMasters(Guid QuoteID);
    /// <summary>
    /// DayOfWeek has only the seven weekdays and no empty member, so this return value cannot
    /// express that no day is set. HasShippingDay is the separate bool query for that.
    /// </summary>
    public abstract DayOfWeek GetShipDay(Guid ShippingID);
    public abstract bool HasDeferredConversionCompleted(ZALDETIA.CommonLibrary.DeferredConversion deferredConversion);
    public abstract bool HasShippingDay(Guid ShippingID);
    /// <summary>
    /// A discount code description is looked up by name together with an int brand ID.
    /// </summary>
    public abstract string GetDiscountCodeDescription(string Name, int BrandID);
    public abstract ZALDETIA.CommonLibrary.JobSiteList GetJobSitesForClient(Guid ClientID);
    public abstract ZALDETIA.CommonLibrary.JobSite GetJobSite(Guid JobSiteID);
    /// <summary>
    /// Keyed by string, with a list of effective dates per key. The two later
    /// GetClientDiscountEffectiveDates overloads take discount IDs and key their results
    /// differently.
    /// </summary>
    public abstract Dictionary<string, List<ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDates(Guid clientId);
    public abstract ZALDETIA.CommonLibrary.PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscount(Guid presetId);
    public abstract void SetQuoteChangedFlag(Guid QuoteID, bool Changed);
    /// <summary>
    /// Maps a configurator type to its Guid; GetConfiguratorType further down does the reverse.
    /// </summary>
    public abstract Guid GetConfiguratorID(ZALDETIA.CommonLibrary.ConfiguratorTypes type);
    public abstract ZALDETIA.CommonLibrary.ClientTaxCodeList GetClientTaxCodes();
    /// <summary>
    /// Tax code by int ID; GetClientTaxCodes has a parameterless form and a county-string form.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientTaxCode GetClientTaxCode(int ID);
    /// <summary>
    /// Returns bool and takes the quote and user, recording the pair in the user's recent quotes.
    /// </summary>
    public abstract bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID);
    public abstract ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOLineItemStatusCodes();
    public abstract ZALDETIA.CommonLibrary.Quotation.POLineItemStatusCodeList GetPOHeaderStatusCodes();
    public abstract ZALDETIA.CommonLibrary.DealerCustomerPaymentTermList GetDealerCustomerPaymentTerms(Guid ClientID);
    public abstract ZALDETIA.CommonLibrary.DealerCustomerPaymentTerm GetDealerCustomerPaymentTerm(int paymentTermID);
    /// <summary>
    /// Business segments by user Guid, or by a code string in the overload below.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegmentsForUser(Guid UserID);
    public abstract ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegments(string Code);
    public abstract ZALDETIA.CommonLibrary.OrderTypeList GetOrderTypes();
    public abstract ZALDETIA.CommonLibrary.TaxCodeBillingList GetTaxCodeBillingList(Guid ClientID);
    public abstract ZALDETIA.CommonLibrary.TaxCodeBilling GetTaxCodeBilling(int iTaxCodeID);
    public abstract DataSet GetTaxCodeSchedule(int iTaxCodeID);
    /// <summary>
    /// The EffectiveDate overload narrows the tax schedule to a date; the one-argument form takes
    /// only the tax code ID.
    /// </summary>
    public abstract DataSet GetTaxCodeSchedule(int iTaxCodeID, DateTime EffectiveDate);
    public abstract DataSet GetTaxCodeGroup(int iTaxCodeID);
    public abstract int GetSalesRepWindowStore(Guid SalesRepID);
    /// <summary>
    /// The three strings select the color code type, the field and the search text.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.ColorCodeList GetColorCodes(string ColorCodeType, string Field, string SearchString);
    /// <summary>
    /// Six independent bool switches filter reason codes. OnlyActive and AllowDeleted are separate
    /// flags, so callers set each explicitly.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ReasonCodeList GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry, bool OnService, bool AllowDeleted);
    public abstract void SaveReasonCodes(ZALDETIA.CommonLibrary.ReasonCodeList oRCL);
    /// <summary>
    /// Returns the next int ID for a reason code, for use when building new codes before
    /// SaveReasonCodes.
    /// </summary>
    public abstract int GetNextReasonCodeID();

    /// <summary>
    /// <para>Returns an InstallationCategoryList which contains a list of InstallationCategory objects which contain the name, visibility, and a list of InstallationCharge objects in each category.</para>
    /// </summary>
    /// <param name="loadCharges">If true, loads inst charges for each category.  If false, this returned InstallationCategoryList will have an empty list of InstallationChages for each category.</param>
    /// <param name="licenseID">License ID to filter installation charges on.</param>
    /// <param name="useLicenseFiltering">True to apply installation charge filtering logic using the specified license ID.</param>
    /// <param name="clientID">Client ID to filter installation charges on.</param>
    /// <param name="categoryName">Optional installation category name to filter the search on.</param>
    /// <remarks>Call this method with false to load charges for categories after specific categories have been selected.</remarks>
    public abstract ZALDETIA.CommonLibrary.InstallationChargeList GetInstallationChargesAll(int licenseID, bool useLicenseFiltering, Guid? clientID, string chargeName);
    /// <summary>
    /// Optional parameters declared here are bound at compile time, so a call through this type
    /// such as GetInstallationCategories(true, 5, false) passes null for both clientID and
    /// categoryName, whatever defaults an override declares.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.InstallationCategoryList GetInstallationCategories(bool loadCharges, int licenseID, bool useLicenseFiltering, Guid? clientID = null, string categoryName = null);
    /// <summary>
    /// Deleting categories takes the whole list of deleted entries rather than IDs;
    /// DeleteInstallationCharges follows the same pattern for charges.
    /// </summary>
    public abstract void InstallationCategoriesDelete(ZALDETIA.CommonLibrary.InstallationCategoryList deletedCategories);
    public abstract void SaveInstallationCategoryList(ZALDETIA.CommonLibrary.InstallationCategoryList installCategories);
    public abstract void DeleteInstallationCharges(ZALDETIA.CommonLibrary.InstallationChargeList deletedCharges);
    public abstract void SaveInstallationCharges(ZALDETIA.CommonLibrary.InstallationChargeList installCharges);
    /// <summary>
    /// Returns whether work order pricing for the line is adjusted for the given Price.
    /// </summary>
    public abstract bool WorkOrderPricingAdjusted(Guid LineItemID, double Price);
    #region CalnoVio functions
    //returns responsibility codes
    public abstract ZALDETIA.CommonLibrary.ResponsibilityCodeList GetResponsibilityCodes();
    #endregion

    //client notes for center:point
    public abstract ZALDETIA.CommonLibrary.ClientNoteList GetClientNotes(Guid ClientID);
    /// <summary>
    /// The NoteType overload narrows client notes to one ClientNoteTypes value.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientNoteList GetClientNotes(Guid ClientID, ZALDETIA.CommonLibrary.ClientNoteTypes NoteType);

    //installers for client:point
    public abstract bool GetWhetherClientAssociatedWithInstaller(Guid gClientID);
    /// <summary>
    /// Installer charges are looked up per client; GetClientInstallation returns an int for the
    /// same client key.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ClientInstallersList GetInstallerClientCharges(Guid gClientID);
    public abstract int GetClientInstallation(Guid gClientID);
    public abstract List<Guid> GetClientIDsByClientName(string ClientSearchText);
    /// <summary>
    /// SubClients extends the name search to sub clients; the one-argument overload takes no such
    /// flag.
    /// </summary>
    public abstract List<Guid> GetClientIDsByClientName(string ClientSearchText, bool SubClients);
    #region Center:Point
    /// <summary>
    /// Returns the configurator XML for the specified Configurator Type and PK version.
    /// </summary>
    /// <param name="ConfiguratorType">The configurator type in which the PK Version is associated with.</param>
    /// <param name="PKVersion">The PK version number for which to retrieve the configurator XML.</param>
    /// <returns>The configurator XML for the specified Configurator Type and PK version.</returns>
    public abstract string GetPKVersionXML(int ConfiguratorType, int PKVersion);
    /// <summary>
    /// ActiveBrandsOnly narrows the list to active brands; GetCPBrands takes the same flag under
    /// another name.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Brands.CPBrandList GetAllBrands(bool ActiveBrandsOnly);
    public abstract string GetBrandName(int ConfiguratorType, int PKVersion, int BrandID);
    /// <summary>
    /// Brand IDs for one configurator type and PK version; the parameterless overload takes no
    /// version.
    /// </summary>
    public abstract List<int> GetBrandIDs(int ConfiguratorType, int PKVersion);
    public abstract List<int> GetBrandIDs();
    /// <summary>
    /// Writes the setting that CatalogVersionFilteringRulesEnabled reads. Because that getter
    /// caches GlobalSettings, the new value is seen there only once the cache is null again or
    /// replaced.
    /// </summary>
    public abstract bool SetCatalogVersionFilteringRulesEnabled(bool Enabled);

    /// <summary>
    /// clientID and brandID are nullable, so either can be passed as null while the grouping list
    /// is passed alongside.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSets LoadCentralizedProductFilterSets(Guid? clientID, ZALDETIA.CommonLibrary.ClientGroupingList clientGroupings, int? brandID);
    public abstract FastSerializableDataSet GetPKArchiveInfoForBrand(int BrandID);
    /// <summary>
    /// IncludeArchivedAndPurged widens the version list; the two-argument overload below omits it.
    /// </summary>
    public abstract List<int> GetVersionsByBrand(int BrandID, ZALDETIA.CommonLibrary.VersionType RuleType, bool IncludeArchivedAndPurged);
    public abstract List<int> GetVersionsByBrand(int BrandID, ZALDETIA.CommonLibrary.VersionType RuleType);
    public abstract List<int> GetBrandIDsHasPKDLLListFile();
    /// <summary>
    /// Returns a single bool for all brands at once, where GetBrandIDsHasPKDLLListFile returns the
    /// matching brand IDs.
    /// </summary>
    public abstract bool AllBandsHasPKDLLListFile();
    public abstract ZALDETIA.CommonLibrary.VersionFilterRuleList GetBrandVersionFilteringRules(Guid ClientID, ZALDETIA.CommonLibrary.VersionType RuleType);
    public abstract bool PKBrandHasDLLListFile(Guid ConfiguratorID, int PKVersion, int BrandID);
    public abstract void MarkPKBrandVersionsForPurging();
    /// <summary>
    /// brandSpecific changes how versionsToCheck are evaluated for purging.
    /// </summary>
    public abstract ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetPKVersionsForPurge(List<int> versionsToCheck, bool brandSpecific);
    public abstract ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetPKDependencies(int ConfiguratorType, int PKVersion, List<int> BrandsToCheck);
    public abstract string GetPKVersionComment(Guid VersionID);
    #endregion
    /// <summary>
    /// A single bool per client; GetPromotionName has a transactional overload like the other name
    /// lookups.
    /// </summary>
    public abstract bool GetClientPORequired(Guid ClientID);
    public abstract string GetPromotionName(int PromotionID);
    public abstract string GetPromotionName(int PromotionID, SqlConnection conn, SqlTransaction trans);
    /// <summary>
    /// The one-argument form takes no CommandType. The two-argument form lets the caller mark the
    /// string as SQL text, a stored procedure name or a table name, the three
    /// System.Data.CommandType values.
    /// </summary>
    public abstract DataSet GetDataSetFromQuery(string SqlQuery);
    public abstract DataSet GetDataSetFromQuery(string SqlQuery, CommandType eType);
    /// <summary>
    /// Takes a procedure name and an int license ID instead of free SQL.
    /// </summary>
    public abstract DataSet GetDataSetFromLicensedProcedure(string procedure, int iLicenseID);
    /// <summary>
    /// Get-only, and ClearOutputErrors is the paired reset, so errors collected in the list stay
    /// there until that call.
    /// </summary>
    public abstract OutputErrorList OutputErrors { get; }
    public abstract void ClearOutputErrors();
    /// <summary>
    /// The loader that CatalogVersionFilteringRulesEnabled calls when its cache is null; a null
    /// return leaves the cache empty.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.GlobalSettings GetGlobalSettings();
    public abstract DateTime GetQuoteBookDate(Guid QuoteID);
    public abstract bool QuoteHasMissingData(Guid QuoteID);
    /// <summary>
    /// Despite the question-like name it returns void, so any outcome is recorded rather than
    /// returned.
    /// </summary>
    public abstract void QuoteHasNoManufacturerLines(Guid gQuoteID);
    public abstract ZALDETIA.CommonLibrary.CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted);
    public abstract int GetDefaultClientTaxCodeID(Guid ClientID);
    public abstract float GetCustomUpchargeForClient(Guid ClientID);
    /// <summary>
    /// InternalUser and EditMode both shape which expandable fields come back.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode);
    /// <summary>
    /// <para>Returns a quote header expandable field value by field ID</para>
    /// </summary>
    /// <param name="ID">ID of the field that you are requesting the value for</param>
    /// <param name="includeTitle">Optional parameter for whether or not to include the title before the value</param>
    public abstract string GetQuoteHeaderExpandableFieldValueByID(int ID, bool includeTitle);
    /// <summary>
    /// Saving a list returns bool; SaveQuoteHeaderExpandableFied saves one field and also returns
    /// bool.
    /// </summary>
    public abstract bool AddQuoteHeaderExpandableFields(ZALDETIA.CommonLibrary.QuoteHeaderExpandableFieldList oList);
    /// <summary>
    /// Three out price book lists: associated, restricted and all. C# requires an override to
    /// assign each of them before returning normally.
    /// </summary>
    public abstract void GetClientPriceBooks(Guid ClientID, out ZALDETIA.CommonLibrary.clsPriceBookList ClientAssociatedPriceBooks, out ZALDETIA.CommonLibrary.clsPriceBookList RestrictedByClientPriceBooks, out ZALDETIA.CommonLibrary.clsPriceBookList AllClientPriceBooks);
    public abstract ZALDETIA.CommonLibrary.clsPriceBookList GetPriceBooks(bool ShowAll, Guid ClientID, DateTime effectiveDate);
    /// <summary>
    /// Price books are passed as a Dictionary&lt;int, int&gt;, so a given key can appear only once
    /// in one call.
    /// </summary>
    public abstract void SaveClientToPriceBooks(Guid ClientID, Dictionary<int, int> PriceBooks);
    public abstract ZALDETIA.CommonLibrary.clsPriceBook GetPriceBookObject(int ID);
    public abstract bool SavePriceBook(ZALDETIA.CommonLibrary.clsPriceBook priceBook);
    public abstract ZALDETIA.CommonLibrary.ClientOrderIntegrationData GetClientOrderIntegrationData(Guid clientID);
    public abstract ZALDETIA.CommonLibrary.clsTemplate GetTemplateByID(int ID);
    public abstract bool SaveTemplate(ZALDETIA.CommonLibrary.clsTemplate template);
    public abstract ZALDETIA.CommonLibrary.clsTemplateList GetAllTemplatesForClientID(Guid ClientID);
    /// <summary>
    /// Template lookups are keyed by int ID or by quote Guid, and GetTemplateNameByID returns only
    /// the name.
    /// </summary>
    public abstract string GetTemplateNameByID(int ID);
    public abstract ZALDETIA.CommonLibrary.clsTemplate GetTemplateByQuoteID(Guid quoteID);
    public abstract bool AddTemplates(ZALDETIA.CommonLibrary.clsTemplateList oList);
    /// <summary>
    /// Extends GetCustomSetupCharges(bool) with an inactive flag and a list of charge types.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted, bool bIncludeInactive, List<ZALDETIA.CommonLibrary.Quotation.CustomSetupChargeType> listCustomSetupChargeTypes);
    public abstract List<int> GetUsersToBrands(Guid UserID);
    public abstract List<int> GetClientsToBrands(Guid ClientID);
    /// <summary>
    /// UserID is required and ClientID is nullable, so a brand filter can be computed with or
    /// without a client.
    /// </summary>
    public abstract List<int> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter, Guid UserID, Guid? ClientID, bool ActiveBrandsOnly);
    public abstract ZALDETIA.CommonLibrary.SalesTerritoryList GetSalesTerritories();
    public abstract void DeleteSalesTerritory(int salesTerritoryID);
    public abstract ZALDETIA.CommonLibrary.ProductTypeList GetProductTypes();
    public abstract void DeleteProductType(int ProductTypeID);
    public abstract void SaveProductType(ZALDETIA.CommonLibrary.ProductType ProductType);
    public abstract List<string> GetIntegrationGroups();
    public abstract Guid GetIDForDefaultShippingAddress(Guid clientID);
    public abstract HeldItemTypeList GetHeldItemTypes();
    public abstract bool SaveHeldItemTypes(HeldItemTypeList lHeldItems);
    /// <summary>
    /// Both out values, the timespan and the delivery method, must be assigned by every override
    /// before it returns normally.
    /// </summary>
    public abstract void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan, out HeldItemDeliveryMethods eDeliveryMethod);
    public abstract float GetDefaultRetentionPct(Guid gClientID);
    public abstract bool DoesClientRequireRetention(Guid gClientID);
    public abstract bool DoesOrderTypeRequireRetention(int iOrderTypeID);

    /// <summary>
    /// Takes a SqlConnection but, unlike the other connection-taking members, no SqlTransaction.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.Quotation.ChargeList LoadLineLevelInstallationCharges(Guid lineItemId, SqlConnection pplusConn);
    /// <summary>
    /// Besides the charges, takes UpdateLIMHashCode, the line item master ID, the hash code and the
    /// QuoteID, so the hash update travels with the save.
    /// </summary>
    public abstract void SaveLineLevelInstallationCharges(Guid LineItemID, ZALDETIA.CommonLibrary.Quotation.ChargeList InstallationCharges, bool UpdateLIMHashCode, Guid LineItemMasterID, string HashCode, Guid QuoteID);
    public abstract bool ClientHasUserWithTwoStepSecurity(Guid clientID);
    public abstract ZALDETIA.CommonLibrary.PKConformanceRules.PKConformanceRuleList GetPKConformanceRules(bool activeOnly, ZALDETIA.CommonLibrary.PKConformanceRules.AvailableRuleContexts context);
    /// <summary>
    /// Reports the fulfillment type and warranty eligibility through two out values.
    /// </summary>
    public abstract void GetClientInstallWarrantyInfo(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty);
    public abstract ZALDETIA.CommonLibrary.NomenclaturePKTestResultData GetNomenclatureTestResultData(int id);
    public abstract ZALDETIA.CommonLibrary.PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID);
    /// <summary>
    /// The userID overload adds a user to the client, business segment and market segment keys.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID);
    public abstract ZALDETIA.CommonLibrary.PKTestGroup GetPKTestGroup(string Name, Guid clientID);
    public abstract ZALDETIA.CommonLibrary.PKTestGroup GetPKTestGroup(int ID);
    /// <summary>
    /// Existence checks come in two forms: by int ID, or by name plus client Guid.
    /// </summary>
    public abstract bool PKGroupExists(int PKTestGroupID);
    public abstract bool PKGroupExists(string Name, Guid clientID);
    public abstract bool PKTestExists(int PKTestID);
    public abstract Guid GetClientIDFromPKGroup(int PKTestGroupID);
    public abstract bool PKTestExists(string Name, Guid clientID);
    /// <summary>
    /// Adds return an int, the same type used as the ID by GetPKTestGroup(int) and
    /// DeletePKTestGroup.
    /// </summary>
    public abstract int AddPKTestGroup(ZALDETIA.CommonLibrary.PKTestGroup Group);
    public abstract void DeletePKTestGroup(int ID);
    public abstract ZALDETIA.CommonLibrary.PKTestList GetAllPKTestsLimitedInfo(int PKTestGroupID, bool includePriceMods);
    public abstract ZALDETIA.CommonLibrary.PKTestList GetAllPKTests(int ID);
    public abstract ZALDETIA.CommonLibrary.PKTest GetPKTest(string Name, int GroupID);
    public abstract ZALDETIA.CommonLibrary.PKTest GetPKTest(int ID);
    public abstract void DeletePKTest(int ID);
    public abstract void MovePKTest(int PKTestID, int GroupID);
    public abstract int AddPKTest(ZALDETIA.CommonLibrary.PKTest Test);
    public abstract void AddEditPKTestGroupAttributes(int groupID, ZALDETIA.CommonLibrary.Preferences.clsPreferencesList attributes);
    /// <summary>
    /// The Comp variants exchange attributes as a byte array, while the non-Comp pair uses a
    /// preferences list.
    /// </summary>
    public abstract void AddEditPKTestGroupAttributesComp(int groupID, byte[] attributes);
    public abstract ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetPKTestGroupAttributes(int groupID);
    public abstract byte[] GetPKTestGroupAttributesComp(int groupID);
    /// <summary>
    /// PKTestCaseID is an array of nullable ints, so individual entries may be null; the overload
    /// below takes a single input parameter object instead.
    /// </summary>
    public abstract void SavePKTestSessionTestCases(int PKTestSessionID, int?[] PKTestCaseID);
    public abstract void SavePKTestSessionTestCases(SavePKTestSessionTestCaseInputParam inputParam);
    /// <summary>
    /// Returns the int session ID that SavePKTestSessionTestCases takes as its first argument.
    /// </summary>
    public abstract int SavePKTestSessionInformation(ZALDETIA.CommonLibrary.PKTestRunSessionInformation session);
    public abstract void SavePKTestResultInformation(ZALDETIA.CommonLibrary.PKTestCaseResultsList results);
    public abstract ZALDETIA.CommonLibrary.BaseLineDataList GetBaseLineSessionInfo();
    /// <summary>
    /// Declared with params, so GetTestCaseCount() with no arguments passes an empty array rather
    /// than null; a caller can still pass null explicitly as the array.
    /// </summary>
    public abstract Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs);
    public abstract bool TestSessionClientResultsHasData();
    public abstract void SetBaseLineSessionInfo(int iSessionID, string[] sIDs);
    public abstract void SavePKTestSessionClientResults(ZALDETIA.CommonLibrary.PKTestSessionClientResultList results);
    public abstract ZALDETIA.CommonLibrary.PKTestTemplate GetPKTestTemplate(int templateID);
    public abstract void SavePKTestTemplate(ZALDETIA.CommonLibrary.PKTestTemplate template);
    /// <summary>
    /// limitedInfo switches between limited and full template loading for one template type.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.PKTestTemplateList GetAllPKTestTemplates(ZALDETIA.CommonLibrary.PKAutomationTemplateTypeEnum type, bool limitedInfo);
    public abstract void SavePKTestTemplateActiveStatus(Dictionary<int, bool> templatesToUpdate);
    /// <summary>
    /// Takes the template's own id with the name, so a template can be checked without matching
    /// itself.
    /// </summary>
    public abstract bool PKTestTemplateNameUnique(string name, int id, ZALDETIA.CommonLibrary.PKAutomationTemplateTypeEnum type);
    public abstract void DeletePKTestTemplate(ZALDETIA.CommonLibrary.PKTestTemplate template);

    /// <summary>
    /// Returns a list of users that have the security specified.
    /// </summary>
    /// <param name="security">The security to search for in the user's security field.</param>
    /// <returns>Limited user information for users with specified security.</returns>
    public abstract clsUserList GetLimitedUserInfoBySecurity(string security);

    #region Translation

    /// <summary>
    /// Each translation member takes the table name, key columns and translation columns as
    /// strings, so the column layout is supplied by the caller on every call. The CultureInfo picks
    /// the language.
    /// </summary>
    public abstract DataSet LoadTranslationData(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo);
    /// <summary>
    /// Returns bool and takes a DataTable using the same table and column arguments that
    /// LoadTranslationData takes.
    /// </summary>
    public abstract bool SaveTranslationData(string Table, DataTable data, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo);
    public abstract bool IsTableNeedExport(string Table);
    public abstract DataTable GetDataTableFromSQL(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo culture);
    /// <summary>
    /// Saves one DataRow under the same table and column description as the table-level members.
    /// </summary>
    public abstract void SaveRowToDatabase(string Table, List<string> KeyColumns, List<string> TranslationColumns, DataRow row, CultureInfo culture);
    public abstract void DeleteEmptyRows(string Table, List<string> TranslationColumns);
    #endregion

    #region VersionFilterRule
    /// <summary>
    /// Version filter rules for one brand and one VersionType.
    /// </summary>
    public abstract List<ZALDETIA.CommonLibrary.VersionFilterRuleForAdmin> LoadBrandVersionFilterRulesForBrand(int BrandID, ZALDETIA.CommonLibrary.VersionType RuleTye);
    public abstract ZALDETIA.CommonLibrary.VersionFilterRule LoadBrandVersionFilterRule(int RuleID, bool AllClients);
    /// <summary>
    /// Takes both a rule and its admin form, plus the brand ID and user name, and returns an int.
    /// </summary>
    public abstract int SaveBrandVersionFilterRule(ZALDETIA.CommonLibrary.VersionFilterRule oRule, ZALDETIA.CommonLibrary.VersionFilterRuleForAdmin oAdminRule, int BrandID, string UserName);
    public abstract List<ZALDETIA.CommonLibrary.VersionFilterRuleForStoreView> LoadBrandVersionFilterRulesForClient(ZALDETIA.CommonLibrary.CatalogVersionFilterRulesSearchType eType, Guid? ClientID, bool bIncludeInactiveRule);
    /// <summary>
    /// Deletion also takes a user name string along with the rule ID.
    /// </summary>
    public abstract void DeleteBrandVersionFilterRule(int RuleID, string UserNam);
    public abstract List<Guid> GetBrandVersionFilterRuleClients(int RuleID);
    public abstract List<Guid> GetBrandVersionFilterRuleClientGroupings(int RuleID);
    /// <summary>
    /// Keyed by client Guid, each holding a list of rules, for clients matched through one
    /// integration ID.
    /// </summary>
    public abstract Dictionary<Guid, List<ZALDETIA.CommonLibrary.VersionFilterRule>> GetBrandVersionFilteringRulesByClientIntegrationID(string IntegrationID, ZALDETIA.CommonLibrary.VersionType RuleType);
    public abstract List<Guid> GetClientByClientIntegrationID(string IntegrationID);
    /// <summary>
    /// IncludeInactiveRules and RuleType narrow the history returned for one rule.
    /// </summary>
    public abstract List<ZALDETIA.CommonLibrary.VersionRuleHistory> LoadBrandVersionRuleHistory(int RuleID, bool IncludeInactiveRules, ZALDETIA.CommonLibrary.VersionType RuleType);
    public abstract string LoadBrandVersionRuleDetails(int RuleID);
    public abstract ZALDETIA.CommonLibrary.VersionFilterRuleList GetAvailableBrandVersionsByClient(Guid clientID, int brandID, int PKVersion);
    #endregion

    public abstract List<ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleForStoreView> LoadCentralizedProductFilterRulesForClient(Guid? ClientID, ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRulesSearchType SearchType);
    public abstract List<ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleForAdmin> LoadCentralizedProductFilterRulesForBrand(int BrandID);
    public abstract ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSet LoadCentralizedProductFilterRuleSetForBrand(int BrandID);
    public abstract ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRule LoadCentralizedProductFilterRule(int RuleID, bool AllClients);
    /// <summary>
    /// Returns an int and also hands back RuleOrder through out, so an override must assign
    /// RuleOrder before returning normally.
    /// </summary>
    public abstract int SaveCentralizedProductFilterRule(ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRule oRule, ZALDETIA.CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleForAdmin oAdminRule, int BrandID, out int RuleOrder);
    public abstract void DeleteCentralizedProductFilterRule(int RuleID);
    /// <summary>
    /// Rule order is changed one rule at a time by ID and new order value.
    /// </summary>
    public abstract void UpdateCentralizedProductFilterRuleOrder(int ruleID, int ruleOrder);
    /// <summary>
    /// Maps int to int for one user.
    /// </summary>
    public abstract Dictionary<int, int> GetCentralizedProductFilterRuleVersions(Guid UserID);
    #region Brand And Full PK Locks Methods
    /// <summary>
    /// AddLock returns a LockResult for the Lock passed in, and RemoveLock takes a Lock of the same
    /// type and reports success as bool.
    /// </summary>
    public abstract LockResult AddLock(Lock oLock);
    public abstract bool RemoveLock(Lock oLock);
    public abstract DateTime GetUserLastUpdated(Guid userId);
    #endregion
    #region limited user and machine lists
    /// <summary>
    /// Both limited lists return GuidNameList, one for machines and one for users.
    /// </summary>
    public abstract GuidNameList GetLimitedMachineList();
    public abstract GuidNameList GetLimitedUserList();

    #endregion

/// <summary>
/// Hands back an int LockKey through out, the same type UnlockRestoreQuote takes, and returns bool.
/// An override must assign LockKey even when it returns false.
/// </summary>
public abstract bool LockRestoreQuote(string QuoteNumber, int serverProcessingLockID, out int LockKey);
	public abstract string GetRestoreQuoteUser();
	public abstract void UnlockRestoreQuote(int LockKey);
	/// <summary>
	/// ClearPKCache and ClearCache take no arguments, so what each clears is decided entirely by
	/// the override.
	/// </summary>
	public abstract void ClearPKCache();
	public abstract void ClearCache();
	/// <summary>
	/// IDisposable.Dispose is abstract here, so a using block around this type runs whatever the
	/// derived class implements.
	/// </summary>
	public abstract void Dispose();
	public abstract void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount);
	public abstract void AddLineItemMasterVerificationHoldHistory(Guid QuoteID, Guid LineItemID, Guid UserID, int MasterNumber, int MinorNumber);
        /// <summary>
        /// Adds pkVersion to the same quote, line, user and number arguments as the verification
        /// hold history method above.
        /// </summary>
        public abstract void AddLineItemMasterBomUpdateHistory(Guid QuoteID, Guid LineItemID, Guid UserID, int MasterNumber, int MinorNumber, int pkVersion);
	public abstract void AddEditDiscountCode(ZALDETIA.CommonLibrary.NameValue.DiscountCode DiscountCode);
	/// <summary>
	/// Two overloads told apart by the search object type, function or audit, and each returns its
	/// own display list type.
	/// </summary>
	public abstract FunctionRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(FunctionRemotingMessageLogSearch search);
	public abstract AuditRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(AuditRemotingMessageLogSearch search);
	public abstract BaseRemotingMessageLogDetailDisplayList GetRemotingMessageLogDetailForDisplay(int ID);
	public abstract ExceptionRemotingMessageLogDisplayList GetExceptionRemotingMessageLogForDisplay(BaseRemotingMessageLogSearch search);
	public abstract TokenRemotingMessageLogDisplayList GetTokenRemotingMessageLogForDisplay(BaseRemotingMessageLogSearch search);
	/// <summary>
	/// Checks one line item master within a quote.
	/// </summary>
	public abstract bool LinesNeedEngineering(Guid QuoteID, Guid LineItemMasterID);
	public abstract void AddExclusionDate(DateTime date, int ID);
	public abstract void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML);
	/// <summary>
	/// The Note overload adds a free-text note to the hash code audit record.
	/// </summary>
	public abstract void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML, string Note);
	public abstract void AddIntegrationLog(ZALDETIA.IntegrationLog.IntegrationLog log);
	/// <summary>
	/// Records a quote against a machine and user together with the quote's last-modified time.
	/// </summary>
	public abstract void AddQuoteToUserAndMachine(Guid quoteID, DateTime quoteLastModified, Guid machineID, Guid userID);
	public abstract QuoteLimitedInfoList GetQuoteChildren(Guid QuoteID);
	public abstract void CancelQuoteVerificationHold(Guid QuoteID);
	public abstract int ClientNoteCount(Guid ClientID, ZALDETIA.CommonLibrary.ClientNoteTypes NoteType);
	public abstract int ClientNoteCount(Guid ClientID);
	public abstract void CompleteQuoteVerificationHold(Guid QuoteID, Guid UserID);
	/// <summary>
	/// Creating a verification hold takes a pending action value. Cancel, Complete, Delete and
	/// Remove are separate members for ending a hold.
	/// </summary>
	public abstract void CreateQuoteVerificationHold(Guid QuoteID, Guid UserID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationPendingActions PendAction);
	public abstract void DeleteClientDiscount(Guid ClientID, Guid DiscountID);
	public abstract void DeleteClientNote(Guid ID);
	public abstract void DeleteClientNotes(Guid ClientID);
	public abstract void DeleteClientShipAddrDiscount(Guid ShipID, Guid DiscountID);
	public abstract void DeleteClientShipAddrDiscounts(Guid ShipID);
	public abstract void DeleteClientShipping(Guid ID);
	public abstract void DeleteClientTaxCode(int ID);
	public abstract void DeleteCreditMemo(Guid ID);
	public abstract bool DeleteCreditMemoType(Guid CreditMemoTypeID);
	public abstract void DeleteDiscountCode(Guid ID);
	public abstract void DeleteExclusionDate(int ID);
	public abstract void DeleteInstaller(Guid InstallerID);
	public abstract void DeleteLineItemMasters(List<Guid> LineItemMasterIDs);
	public abstract void DeletePayTerm(Guid ID);
	public abstract void DeleteQuoteHeaderExpandableField(int ID);
	public abstract void DeleteQuoteVerificationHold(Guid QuoteID);
	public abstract void DeleteQuoteWarrantyInfoLineItem(int ID);
	/// <summary>
	/// Returns bool and hands back the quote ID and original order number through out values, which
	/// an override must assign even when nothing is found.
	/// </summary>
	public abstract bool FindQuoteForWarrantyInfo(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber);
	/// <summary>
	/// SetReadOnly is passed with the design name lookup.
	/// </summary>
	public abstract Guid FindQuoteByDesignName(string DesignName, bool SetReadOnly);
	public abstract ZALDETIA.CommonLibrary.Quotation.QuoteWarrantyLineItemInfoList GetAllLinesForWarrantyInfo(Guid quoteID);
	public abstract void DeleteSalesPerson(Guid ID);
	public abstract void DeleteShippingBranch(Guid ID);
	public abstract void DeleteShippingMethod(Guid ID);
	public abstract void DeleteShippingZone(Guid ID);
	public abstract bool DoesUserTerritoryMatchQuoteTerritory(Guid QuoteID, string UserName, string ColumnNameInClientsTable, string ColumnNameInUsersTable);
	public abstract bool FaxSentForQuote(Guid QuoteID);
	public abstract void SaveTouchQuoteProductCategories(Guid quoteID, ZALDETIA.CommonLibrary.Quotation.TouchQuoteProductCategories categories);
	public abstract List<Guid> GetAllClientInstallersClientIDs();
	/// <summary>
	/// The iSortBy int chooses ordering; otherwise the arguments match the two-argument
	/// GetAllClientsForUser.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer, int iSortBy);
	public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetAllClientsForUser2(Guid UserID, bool bManufacturer);
	public abstract DataTable GetAllCreditMemoType(bool IncludeNew);
	public abstract DataTable GetAllCreditMemoType();
	public abstract ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetAllDealerVendors();
	public abstract string GetDealerVendorName(int VendorID);
	/// <summary>
	/// Transactional twin of GetDealerVendorName for callers with an open connection and
	/// transaction.
	/// </summary>
	public abstract string GetDealerVendorName(int VendorID, SqlConnection conn, SqlTransaction trans);
	public abstract ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinitionList GetVendorList();
	public abstract void SaveUserVendorSettings(ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinition dealerVendor);
	public abstract bool ActivePKVendorsExist(bool OnlyUsingClientDB);
	public abstract ZALDETIA.CommonLibrary.ClientToPKVendorClientDataList GetClientToPKVendorClientData(Guid ClientID);
	public abstract void SaveClientToPKVendorClientDataList(ZALDETIA.CommonLibrary.ClientToPKVendorClientDataList list);
	public abstract WeltaRia.WebCommon.PKVendorList GetActivePKVendors(bool OnlyUsingClientDB);
	public abstract WeltaRia.WebCommon.LimitedActionsList GetAllLimitedActionInformation(string sAssociatedSecurity);
	public abstract void SaveAllLimitedActionInformation(WeltaRia.WebCommon.LimitedActionsList lal);
	/// <summary>
	/// Returns another IDataAccess for the given vendor, so callers may end up holding more than
	/// one data access object.
	/// </summary>
	public abstract IDataAccess GetPKVendorDataAccess(WeltaRia.WebCommon.PKVendor vendor);
	public abstract ZALDETIA.CommonLibrary.Brands.CPBrandList GetBrandLimitedInfo(int ConfiguratorType, int PKVersion);
	public abstract Dictionary<int, int> GetBrandPKVersions(int ConfiguratorType, int PKVersion);
	/// <summary>
	/// Maps int keys to client Guids for one client; the ship-address version below does the same
	/// for a ship address ID.
	/// </summary>
	public abstract Dictionary<int, Guid> GetPKVendorClientIDs(Guid clientID);
	public abstract Dictionary<int, Guid> GetPKVendorClientShipIDs(Guid clientShipID);
	public abstract void SaveWorkflowStatus(ZALDETIA.CommonLibrary.WorkflowStatusList wsl);
	public abstract ZALDETIA.CommonLibrary.WorkflowStatusList LoadWorkflowStatus(int type);
	public abstract void SaveWorkflowGroup(ZALDETIA.CommonLibrary.WorkflowGrpList wgl);
	public abstract ZALDETIA.CommonLibrary.WorkflowGrpList LoadWorkflowGroup();
	/// <summary>
	/// AddHistory and isUndo are separate switches for the workflow status change.
	/// </summary>
	public abstract bool UpdateQuoteWorkflowStatus(Guid QuoteID, int WorkflowStatus, bool AddHistory, bool isUndo);
	/// <summary>
	/// Takes status IDs as one string rather than a list.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.WorkflowInfoList LoadWorkflowInfo(string StatusIDs);
	public abstract int CountWorkflowStatusUsedByQuote(int StatusID);
	public abstract int CountWorkflowStatusUsedByGroup(int StatusID);
	public abstract void DeleteFromWorkflowGroupToWorkflowStatuses(int StatusID);
	public abstract ZALDETIA.CommonLibrary.DealerVendor.DealerVendorPOList GetDealerVendorPOData(bool GeneratePOs, Guid QuoteID, List<int> ids);
	/// <summary>
	/// Takes a frequency value with the vendor ID; DealerCallBackSaveResponse records the bool
	/// answer.
	/// </summary>
	public abstract bool DealerCallBackNeedsQuestion(int DealerVendorID, int DealerCallBackQuestionFrequency);
	public abstract void DealerCallBackSaveResponse(int DealerVendorID, bool Response);
	/// <summary>
	/// The Guid is passed by ref, so the caller must assign it first, and the override may replace
	/// it.
	/// </summary>
	public abstract void LoadEnvironmentInfo(ref System.Guid ParadigmGuid);
	/// <summary>
	/// attachmentHashCode is passed along with the attachment and quote IDs, and the data returns
	/// as a byte array.
	/// </summary>
	public abstract byte[] FillQuoteAttachmentData(Guid AttachmentId, Guid QuoteId, string attachmentHashCode);
	public abstract ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetAllDiscountCodes();
	public abstract DataSet GetAllDiscountPresets();
	public abstract ZALDETIA.CommonLibrary.DiscountsList GetAllDiscounts();
	public abstract ZALDETIA.CommonLibrary.InstallerList GetAllInstallers();
	public abstract IntegrationLogList GetAllIntegrationLogEntries();
	/// <summary>
	/// The search overload filters integration log entries; the parameterless one takes no filter.
	/// </summary>
	public abstract IntegrationLogList GetAllIntegrationLogEntries(IntegrationLogSearch search);
	public abstract List<Guid> GetAllLineItemMasterIDs(Guid QuoteID);
	public abstract DataSet GetAllMessages(bool LimitByUser);
	public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetAllQuotesForClient(Guid ClientID);
	public abstract ServerProcessingAuditDetailList GetAllServerProcessingAuditDetailEntries(Guid ParentID);
	public abstract ServerProcessingAuditList GetAllServerProcessingAuditEntries();
	public abstract ServerProcessingAuditList GetAllServerProcessingAuditEntries(ServerProcessingAuditSearch search);
	public abstract ServerProcessingAuditMessageList GetAllServerProcessingAuditMessages(Guid ParentID);
	public abstract DataSet GetUserNamesAndIDs();
	/// <summary>
	/// Returns a user list, while GetAllUsers(int, bool, int) in the scheduling region returns a
	/// DataTable. C# tells them apart only by parameters.
	/// </summary>
	public abstract clsUserList GetAllUsers();
	public abstract DataSet GetAllValidClientsLockup();
	public abstract ZALDETIA.CommonLibrary.Inventory.VendorLimitedInfoList GetAllVendorsLimitedInfo();
	public abstract ZALDETIA.CommonLibrary.ApplicationsList GetApplications();
	public abstract int GetAutoProcessStatus();
	public abstract string GetBomXML(Guid lineItemID);
	public abstract bool GetClientContractAdjustments(Guid ClientID);
	public abstract WeltaRia.WebCommon.ClientData GetClientData(Guid ClientID);
	public abstract string GetClientPreferencesSerialized(Guid ClientID);
	public abstract ZALDETIA.CommonLibrary.Preferences.QuotingPreferences GetClientPreferences(Guid ClientID);
	public abstract ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetClientDiscountCodes(Guid ClientID, ZALDETIA.CommonLibrary.DiscountCodesContext eDiscountType);
	public abstract string GetClientEmail(Guid ClientID);
	/// <summary>
	/// Takes a connection string as its first argument, so this call names its own database rather
	/// than relying on ConnectionString.
	/// </summary>
	public abstract string GetWBCProductTypes(string paradigmPlusUserConnectionString, int WBCProductType);
	public abstract string GetClientFaxNumber(Guid ClientID);
	/// <summary>
	/// Keyed by client and ship address; the EmailAddressOptions value chooses the default fax
	/// number option.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.FaxNumberForFaxFormList GetClientFaxNumbers(Guid gClientID, Guid gClientShipAddressID, ZALDETIA.CommonLibrary.EmailAddressOptions DefaultFaxNumberOption);
	/// <summary>
	/// One-Guid overload keyed by QuoteID. GetClientID(string) above is keyed by integration ID, so
	/// the argument type decides which lookup runs.
	/// </summary>
	public abstract Guid GetClientID(Guid QuoteID);
	public abstract Guid GetClientIDForInvoice(Guid InvoiceID);
	public abstract WeltaRia.WebCommon.UserClientDataList GetClientListForUser(Guid UserID, bool Manufacturer);
	/// <summary>
	/// Narrows GetClientListForUser to the given client IDs.
	/// </summary>
	public abstract WeltaRia.WebCommon.UserClientDataList GetClientListForUserFromClientIDs(Guid UserID, bool Manufacturer, List<Guid> clientIDs);
	public abstract ZALDETIA.CommonLibrary.ClientNote GetClientNote(Guid ID);
	/// <summary>
	/// IncludeEnum decides whether enum-defined note types are included.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.ClientNoteTypeList GetClientNoteTypes(bool IncludeEnum);
	public abstract ZALDETIA.CommonLibrary.Quotation.OrderAcknowledgementTypes GetClientReportType(Guid ClientID);
	public abstract WeltaRia.WebCommon.ClientShipCalenderData GetClientShipCalendarData(Guid ID);
	public abstract WeltaRia.WebCommon.ClientShipCalenderData GetClientDefaultShipCalendarData(Guid ClientID);
	public abstract WeltaRia.WebCommon.ClientShipData GetClientShipData(Guid ID);
	public abstract ZALDETIA.CommonLibrary.ClientsLockup GetClientsLockup(Guid gClientID);
	public abstract ZALDETIA.CommonLibrary.ClientTaxCodeList GetClientTaxCodes(string County);
	public abstract ZALDETIA.CommonLibrary.ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID);
	public abstract ZALDETIA.CommonLibrary.CreditMemo GetCreditMemo(Guid ID);
	public abstract DataSet GetCreditMemosForDisplay(Guid ClientID);
	public abstract DataSet GetCreditMemosForDisplay();
	public abstract ZALDETIA.CommonLibrary.CreditMemoType GetCreditMemoType(Guid CreditMemoTypeID);
	public abstract ZALDETIA.CommonLibrary.CustomSetupCharge GetCustomSetupCharge(int CustomSetupChargeID);
	public abstract Guid GetDefaultPayTerms(Guid ClientID);
	public abstract Guid GetDefaultShippingMethods(Guid ClientID);
	public abstract ZALDETIA.CommonLibrary.DeferredConversionDataList GetDeferredConversionData();
	public abstract DataSet GetDiscountInfoForClient(Guid ClientID);
	public abstract DataSet GetDiscountInfoForClientShipAddr(Guid ShipID);
	public abstract ZALDETIA.CommonLibrary.FaxDataTypes GetFaxDataType();
	public abstract ZALDETIA.CommonLibrary.FaxQueueData GetFaxQueueData(Guid ID, bool IncludeFaxData);
	public abstract ZALDETIA.CommonLibrary.FaxQueueDataList GetFaxQueueForDisplay(Guid ParentID, ZALDETIA.CommonLibrary.FaxStatuses status);
	public abstract string GetGroupNameForUser(Guid UserID);
	public abstract ZALDETIA.CommonLibrary.GroupSecuritysList GetGroupSecuritys();
	/// <summary>
	/// Returns hash codes for a whole quote as the WebCommon list type;
	/// GetHashCodeEntryForLineItemMaster returns one entry.
	/// </summary>
	public abstract WeltaRia.WebCommon.LineItemMasterHashCodeList GetHashCodesForQuote(Guid QuoteID);
	public abstract WeltaRia.WebCommon.LineItemMasterHashCode GetHashCodeEntryForLineItemMaster(Guid LineItemMasterID);
	public abstract DataSet GetInstallerClientList(Guid InstallerID);
	public abstract ZALDETIA.IntegrationLog.IntegrationLog GetIntegrationLog(int ID);
	public abstract IntegrationLogSourceList GetIntegrationLogSources();
	public abstract int GetIntegrationLogTransactionID();
	public abstract int GetIntegrationSourceID(string sourceName);
	public abstract int GetInvoiceMethod(Guid ClientID);
	public abstract ZALDETIA.CommonLibrary.Quotation.LineItemMasterLimitedList GetLimitedLineItemMasterInfo(string QuoteNumber);
	/// <summary>
	/// Both returns a list and takes a ref List&lt;Guid&gt;, so the caller must pass an assigned
	/// variable and the override may replace or fill it.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Quotation.LineItemIDList GetLineItemIDListForUnitConfigConversion(Guid LIMasterID, ref List<Guid> LineItemIDList);
	public abstract List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID);
	public abstract List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID, SqlConnection conn, SqlTransaction trans);
	public abstract ZALDETIA.CommonLibrary.Quotation.LineItemMasterHashCodeAuditList GetLineItemMasterHashCodes(Guid LineItemMasterID);
	public abstract string GetLineItemMasterHashCodeXML(int ID);
	public abstract List<Guid> GetLineItemMasterIDs(Guid QuoteID);
	public abstract string GetMachineName(Guid MachineID);
	public abstract NameGUID GetLimitedClientInfo(Guid clientID);
	/// <summary>
	/// Two overloads: by PK version number plus configurator Guid, or by the version Guid alone.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.PKTypes GetPKType(int PKVersion, Guid ConfiguratorID);
	public abstract ZALDETIA.CommonLibrary.PKTypes GetPKType(Guid VersionID);
	/// <summary>
	/// Converts a version number to its Guid; GetPKVersionNumber converts back.
	/// </summary>
	public abstract Guid GetPKVersionID(int PKVersion, Guid ConfiguratorID);
	public abstract int GetPKVersionNumber(Guid VersionID);
	public abstract bool GetPrepayStatus(Guid ClientID);
	public abstract string GetPresetName(Guid PresetID);
	public abstract float GetPresetPercent(Guid PresetID);
	public abstract ZALDETIA.CommonLibrary.ClientsStruct GetQuoteClientInfo(Guid gQuoteID);
	/// <summary>
	/// This GetQuoteID takes a line item ID, not a quote ID. Both are Guids, so passing the wrong
	/// one compiles without complaint.
	/// </summary>
	public abstract Guid GetQuoteID(Guid LineItemID);
	public abstract Guid GetQuoteID(Guid LineItemID, SqlConnection conn, SqlTransaction trans);
	/// <summary>
	/// A separate name because GetQuoteID(string) already takes a quote number string.
	/// </summary>
	public abstract Guid GetQuoteIDByIntegrationID(string IntegrationID);
	public abstract QuoteInfoList GetQuoteIDs();
	public abstract bool UpdateProjectName(int projectID, string projectName);
	public abstract ZALDETIA.CommonLibrary.Quotation.ProjectConfigQuestionList LoadProjectQuestionsConfig();
	/// <summary>
	/// Returns bool, hands back the project ID through out, and takes the last server update time
	/// of the caller's copy.
	/// </summary>
	public abstract bool AddOrSaveProject(ZALDETIA.CommonLibrary.Quotation.ProjectData project, out int projectID, DateTime lastServerUpdate);
	public abstract ZALDETIA.CommonLibrary.Quotation.ProjectData LoadProject(int projectID);
	/// <summary>
	/// Both out values must be assigned by an override before it returns normally, even when it
	/// returns false.
	/// </summary>
	public abstract bool GetProjectLastServerUpdateAndHashcode(int projectID, out DateTime lastUpdated, out int hashCode);
	/// <summary>
	/// The bool chooses whether opportunityID is used to find the project.
	/// </summary>
	public abstract int GetProjectID(string projectName, string opportunityID, bool UseOpportunityIDForProjects);
	public abstract string GetProjectName(int projectID);
	public abstract bool UnlockProject(int projectID);
	/// <summary>
	/// stealLock lets the caller take an existing lock. The LockReason held before the call comes
	/// back through the out prevLock.
	/// </summary>
	public abstract LockReason GetProjectLock(int projectID, Guid userID, bool stealLock, out LockReason prevLock);
	public abstract LockReason GetQuoteLock(Guid QuoteID, Guid UserID);
	/// <summary>
	/// Schema version by quote Guid, or by quote number in the string overload below.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions GetQuoteSchemaVersion(Guid QuoteID);
        public abstract ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions GetQuoteSchemaVersion(string QuoteNumber);
	public abstract ZALDETIA.CommonLibrary.Quotation.QuoteStatus GetQuoteStatus(Guid QuoteID);
	public abstract ZALDETIA.CommonLibrary.Quotation.QuoteVerificationPendingActions GetQuoteVerificationPendingActionForQuote(Guid QuoteID);
	public abstract ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses GetQuoteVerificationStatus(Guid QuoteID);
	public abstract ZALDETIA.CommonLibrary.Quotation.RapidResponseCategoryList GetRapidResponseCategories();
	public abstract ZALDETIA.CommonLibrary.Quotation.RapidResponseReasonList GetRapidResponseReasons();
	public abstract ZALDETIA.CommonLibrary.Quotation.RapidResponseTypeList GetRapidResponseTypes();
	public abstract ZALDETIA.CommonLibrary.SalesRep GetSalesPerson(Guid ID);
	public abstract ZALDETIA.CommonLibrary.SecuritySettingsList GetSecuritySettings();
	/// <summary>
	/// The server's time, as distinct from the local clock of the calling machine.
	/// </summary>
	public abstract DateTime GetServerTime();
	public abstract ZALDETIA.CommonLibrary.ServiceOrderList GetServiceOrders(Guid gClientID);
	public abstract ZALDETIA.CommonLibrary.Scheduling.ShippingMethod GetShippingMethod(Guid ID);
	public abstract string GetShippingMethodName(Guid shippingMethodID);
	public abstract string GetShippingMethodName(Guid shippingMethodID, SqlConnection conn, SqlTransaction trans);
	public abstract ZALDETIA.CommonLibrary.Scheduling.ShippingZone GetShippingZone(Guid ID);
	public abstract string GetShippingZoneName(Guid shippingZoneID);
	public abstract string GetShippingZoneName(Guid shippingZoneID, SqlConnection conn, SqlTransaction trans);
	/// <summary>
	/// Takes a status int, a criteria string and an array of dates; the Dynamic variants add a
	/// quote number and client-table columns.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderLines(int SpecialUnitStatus, string SearchCriteria, DateTime[] DateParameters);
	public abstract ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, DateTime[] DateParameters);
	public abstract ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, bool IncludeClientsTable, string ColumnsFromClientsTable, DateTime[] DateParameters);
	public abstract ZALDETIA.CommonLibrary.SpecialOrderDisplayList GetSpecialOrderQuotesDynamic(int SpecialUnitStatus, string QuoteNumber);
	/// <summary>
	/// Returns the Guid assigned for a quote and status pair; SetSpecialOrderStatusAssignment
	/// writes the same pair with a user.
	/// </summary>
	public abstract System.Guid GetSpecialOrderStatusAssignment(System.Guid QuoteID, int Status);
	public abstract ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatusList GetSpecialOrderStatuses();
	/// <summary>
	/// Overload by argument type: a string looks up by user name, a Guid by user ID.
	/// </summary>
	public abstract string GetUserEmail(string UserName);
	public abstract string GetUserEmail(Guid UserID);
	public abstract string GetUserEmailForOriginalUserOnQuote(Guid QuoteID);
	/// <summary>
	/// GetUserID(Guid) is keyed by QuoteID, while GetUserID(string) below is keyed by user name.
	/// </summary>
	public abstract Guid GetUserID(Guid QuoteID);
	public abstract Guid GetUserID(string Username);
	public abstract bool GetUserManufacturerFlag(Guid UserID);
	public abstract clsUserList GetUsersFromIDs(List<Guid> UserIDs);
	public abstract string GetUserTerritory(string UserName, string ColumnNameInUsersTable);
	/// <summary>
	/// These vendor lookups take a database location string, so each call names the database it
	/// reads.
	/// </summary>
	public abstract string GetVendorEmail(Guid VendorID, string invDataBaseLocation);
	public abstract string GetVendorFaxNumber(Guid VendorID, string invDataBaseLocation);
	public abstract Guid GetVendorID(Guid POID, string schedulerDataBaseLocation);
	public abstract bool IsQuoteVerificationRequiredForClient(Guid ClientID);
	public abstract bool IsUsedCreditMemoType(Guid CreditMemoTypeID);
	/// <summary>
	/// Stores the given last-modified time against the quote.
	/// </summary>
	public abstract void UpdateQuoteLastModified(Guid quoteID, DateTime quoteLastModified);
	public abstract ZALDETIA.CommonLibrary.Quotation.clsLineItem LoadLineItem(Guid lineItemId, ZALDETIA.CommonLibrary.Quotation.QuoteRowSchemaVersions quoteRowSchemaVersion);
	/// <summary>
	/// History is selected by quote plus major and minor numbers; the master form below takes only
	/// the major number.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Quotation.HistoryEntryList LoadLineItemHistory(Guid QuoteID, int majorNumber, int minorNumber);
	public abstract ZALDETIA.CommonLibrary.Quotation.HistoryEntryList LoadLineItemMasterHistory(Guid quoteID, int majorNumber);
	public abstract ZALDETIA.CommonLibrary.LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(Guid QuoteID);
	public abstract ZALDETIA.CommonLibrary.Quotation.HistoryEntryList LoadQuoteHistory(Guid QuoteID);
	/// <summary>
	/// Reads by hash code and check digit, the same pair UnitHashExists and UnitDrawingHashExists
	/// take.
	/// </summary>
	public abstract byte[] LoadUnitConfigHash(string hashCode, int checkDigit);
	public abstract void PostCancelQuoteMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate);
	public abstract void PostDeleteQuoteMessage(Guid QuoteID, string QuoteNumber);
	/// <summary>
	/// PostDownloadQuoteMessage has three overloads: quote ID with user quote number, quote ID
	/// alone, or the whole quotation object.
	/// </summary>
	public abstract void PostDownloadQuoteMessage(Guid QuoteID, string UserQuoteNumber);
	public abstract void PostDownloadQuoteMessage(Guid QuoteID);
	public abstract void PostDownloadQuoteMessage(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote);
	public abstract void PostEngineeringFinishedMessage(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote);
	public abstract void PostQuotePendingVerificationMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate, Guid UserID);
	public abstract void PostQuoteVerificationCompleteMessage(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote);
	public abstract void PostUpdateQuoteVerificationFieldsMssage(Guid QuoteID, string QuoteNumber, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses VerificationStatus, DateTime LastServerUpdate);
	/// <summary>
	/// Two flags control background processing and whether the message is shown to the user.
	/// </summary>
	public abstract void PostMessageForQuote(Guid QuoteID, string Message, string MessageName, bool BackGroundProcessing, bool DisplayMessageToUser, Guid UserID);
	/// <summary>
	/// Counts child quotes of one ChildQuoteTypes value.
	/// </summary>
	public abstract int QuoteChildCountByChildType(Guid oQuoteID, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes eType);
	public abstract bool QuoteIntegrationIDExists(string IntegrationID);
	public abstract void RemoveQuoteVerificationHold(Guid QuoteID, Guid UserID);
	public abstract void ResetClientShippingDefault(Guid ClientID);
	public abstract void SaveAutoProcessFlag(int ProcessFlag);
	/// <summary>
	/// Takes a user ID with the client data.
	/// </summary>
	public abstract void SaveClient(WeltaRia.WebCommon.ClientData updateClients, Guid userId);
	/// <summary>
	/// Returns a list of duplicates for the client data passed, so an empty list means none
	/// matched.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.DuplicateClientList CheckForDuplicateClients(WeltaRia.WebCommon.ClientData client);
	public abstract void SaveClientPreferences(Guid ClientID, ZALDETIA.CommonLibrary.Preferences.QuotingPreferences oPreferences);
	public abstract void DeleteClientPreferences(Guid ClientID);
	public abstract void SaveClientDiscountCodes(Guid ClientID, ZALDETIA.CommonLibrary.NameValue.DiscountCodeList lCodes, ZALDETIA.CommonLibrary.DiscountCodesContext eDiscountType);
	public abstract void DeleteClientDiscountCodes(Guid ClientID, ZALDETIA.CommonLibrary.DiscountCodesContext eDiscountType);
	public abstract void SaveClientAddrToShipMethods(Guid ShipID, ZALDETIA.CommonLibrary.NameValue.NameGUIDList alData);
	/// <summary>
	/// Takes both the current DiscountID and a NewDiscountID, so a discount row can be saved under
	/// a different ID.
	/// </summary>
	public abstract void SaveClientDiscount(Guid ClientID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID);
	public abstract void SaveClientNote(ZALDETIA.CommonLibrary.ClientNote clientNote, Guid ClientID);
	public abstract void SaveClientNotes(ZALDETIA.CommonLibrary.ClientNoteList alClientNotes, Guid ClientID);
	public abstract void SaveClientShipAddrDiscount(Guid ShipID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID);
	public abstract void SaveClientShipCalenderData(Guid ID, Guid ClientID, WeltaRia.WebCommon.ClientShipCalenderData data);
	public abstract void SaveClientShipping(WeltaRia.WebCommon.ClientShipData updateClients);
	public abstract void SaveClientsLockup(ZALDETIA.CommonLibrary.ClientsLockup oCL);
	public abstract void SaveClientsToInstallers(Guid InstallerID, DataSet dsSaveData);
	public abstract void SaveClientTaxCode(ZALDETIA.CommonLibrary.ClientTaxCode taxCode);
	public abstract void SaveClientToPayTerms(Guid ClientID, ZALDETIA.CommonLibrary.NameValue.NameGUIDList alData);
	public abstract void SaveClientToSalesRep(Guid ClientID, ZALDETIA.CommonLibrary.NameValue.NameGUIDList alData);
	public abstract void SaveCreditMemo(ZALDETIA.CommonLibrary.CreditMemo cm);
	public abstract bool SaveCreditMemoType(ZALDETIA.CommonLibrary.CreditMemoType oCreditMemoType);
	public abstract int SaveCustomSetupCharge(ZALDETIA.CommonLibrary.CustomSetupCharge customSetupCharge);
	public abstract void SaveDealerVendor(ZALDETIA.CommonLibrary.DealerVendor.DealerVendorDefinition dv);
	public abstract bool SaveFaxDataToDatabase();
	public abstract void SaveFaxQueueData(ZALDETIA.CommonLibrary.FaxQueueData data);
	/// <summary>
	/// Takes the report name and report options as XML, plus the submitting user; the non-quote
	/// variant below adds a report type and data source XML.
	/// </summary>
	public abstract bool SendReportEmail(ZALDETIA.CommonLibrary.Quotation.clsQuotation currentQuote, string subject, string emailAddress, string fromEmail, string emailMessage, string reportName, string reportOptionXML, Guid submittedByUserID);
	public abstract bool SendEmailMessage(string emailTo, string emailFrom, string emailSubject, string emailMessage);
	public abstract bool SendNonQuoteReportEmail(string messageTo, string messageFrom, string subject, string message, ZALDETIA.CommonLibrary.EmailPriority priority, string reportName, string reportOptionsXML, ZALDETIA.CommonLibrary.EmailQueueNonQuoteReportTypes reportType, string dataSourceXML);
	public abstract string GetLineItemMasterHashCode(ZALDETIA.CommonLibrary.LineItemMasterHashCodeTypes type, Guid LineItemMasterID);
	public abstract void UpdateLineItemMasterSentToBackendSystem(Guid lineItemMasterID, bool sentToBackendSystem);
	public abstract void SaveClientRecordsToProcess(Guid clientID, double dNewManufacturerCharge, double dNewDealerCharge, double dNewCustomerCharge, ZALDETIA.CommonLibrary.InstallationLineType installerType);
	public abstract void UpdateLineItemMasterIntegrationHashCodeToNullForQuote(Guid quoteID);
	public abstract void UpdateLineItemMasterSentToBackendSystemForQuote(Guid quoteID, bool sentToBackendSystem);
	public abstract void SaveInstaller(ZALDETIA.CommonLibrary.Installer InstallerToSave);
	public abstract void SavePayTerm(ZALDETIA.CommonLibrary.PayTerms payTerm);
	public abstract void SaveQuoteCertification(string certification, Guid quoteID);
	public abstract void SaveQuoteCertification(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote);
	public abstract bool SaveQuoteHeaderExpandableFied(ZALDETIA.CommonLibrary.QuoteHeaderExpandableField QHEF);
	public abstract void SaveResourceSchedulingQuoteNotesHistory(ZALDETIA.CommonLibrary.Quotation.HistoryEntry he, Guid quoteId);
	public abstract void SaveQuoteHistory(ZALDETIA.CommonLibrary.Quotation.HistoryEntry he);
	public abstract void SaveQuoteOrderAck(string orderAck, Guid quoteID);
	public abstract void SaveSalesPerson(ZALDETIA.CommonLibrary.SalesRep salesRep);
	public abstract void SaveSalesTerritory(ZALDETIA.CommonLibrary.SalesTerritory salesTerritory);
	public abstract void SaveShippingBranch(ZALDETIA.CommonLibrary.ShippingBranch sb);
	public abstract void SaveShippingMethod(ZALDETIA.CommonLibrary.Scheduling.ShippingMethod sm);
	public abstract void SaveShippingZone(ZALDETIA.CommonLibrary.Scheduling.ShippingZone sz);
	public abstract void SetClientShippingDefault(Guid ID, bool flag);
	public abstract bool SetFaxSentFlagForQuote(Guid QuoteID, int Value);
	/// <summary>
	/// Writes one quote column by name, with the value as object and its Type given separately, and
	/// returns bool. ViewFieldForQuote is the read side.
	/// </summary>
	public abstract bool SetFieldForQuote(Guid QuoteID, string columnName, object data, Type type);
	/// <summary>
	/// Like SetFieldForQuote but for any table, naming the selection column and value and the
	/// column to update.
	/// </summary>
	public abstract void SetFieldForTable(string TableName, string SelectCriteriaColumn, string SelectCriteriaValue, string ColumnNameToUpdate, object data, Type type);
	/// <summary>
	/// SetLastUpdateTime(id, time) binds here with source "Source not set". Adding a bool third
	/// argument selects the overload below, because a bool never converts to the string source.
	/// </summary>
	public abstract bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, string source = "Source not set");
	/// <summary>
	/// As with every optional parameter here, the default source comes from this declaration when
	/// the call goes through this abstract type.
	/// </summary>
	public abstract bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, bool Log, string source = "Source not set");
	public abstract void SetQuoteStatus(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus status);
	public abstract void SetQuoteVerificationStatusFields(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID);
	public abstract void SetLineItemMasterVerificationStatusFields(Guid LineItemMasterID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses Status, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID);
	public abstract void SetReportInfoComp(Guid QuoteID, string ReportInfoXML);
	public abstract bool SetSpecialOrderAssignment(Guid QuoteID, Guid AssignedToUserID, Guid OwnerUserID);
	public abstract bool SetSpecialOrderAssignment(Guid QuoteID, Guid AssignedToUserID);
	public abstract void SetSpecialOrderStatusAssignment(Guid QuoteID, int Status, Guid UserID);
	/// <summary>
	/// Two overloads: a list of child quote types, or a single type.
	/// </summary>
	public abstract DataSet SumOfLineItems(Guid oQuoteID, List<ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes> TypesList);
	public abstract DataSet SumOfLineItems(Guid oQuoteID, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes eType);
	public abstract WeltaRia.WebCommon.QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersion(Guid quoteID);
	public abstract bool UnitDrawingHashExists(string hashCode, int checkDigit);
	/// <summary>
	/// checkAttributeXML extends the check; UnitDrawingHashExists takes only the hash and check
	/// digit.
	/// </summary>
	public abstract bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXML);
	public abstract void UpdateEngineerFlagOnUsers(Guid GroupID);
	public abstract void UpdateGroupSecuritys(ZALDETIA.CommonLibrary.GroupSecuritys oGroupSecuritys, bool bCanUpdate);
	/// <summary>
	/// Takes the group plus two separate settings lists, new and checked.
	/// </summary>
	public abstract void UpdateGroupSecurityAndSecurityPermissions(ZALDETIA.CommonLibrary.GroupSecuritys group, ZALDETIA.CommonLibrary.SecuritySettingsList newSettings, ZALDETIA.CommonLibrary.SecuritySettingsList checkedSettings);
	public abstract void UpdateQuoteVerificationStatus(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteVerificationStatuses Status, Guid UserID, bool AddHistoryEntry);
	public abstract void UpdateReadOnlyFlag(Guid QuoteID, bool ReadOnly);
	public abstract void UpdateSecuritySettings(ZALDETIA.CommonLibrary.SecuritySettings oSecuritySettings, bool bCanUpdate);
	public abstract void UpdateSpecialOrderEmail(Guid LineItemID, DateTime timestamp);
	public abstract void UpdateSpecialOrderOpened(Guid LineItemID, bool status);
	public abstract bool UserIsManufacturer(Guid userID);
	public abstract ZALDETIA.CommonLibrary.Quotation.LineItemMasterHashCodeReturnDataList CheckLineItemMasterUnitHashCodes(ZALDETIA.CommonLibrary.Quotation.LineItemMasterHashCodeData data);
	public abstract bool ValidateGroups(string sName);
	public abstract bool DuplicateGroupIntegrationID(Guid groupID, string integrationID, out List<string> duplicateGroupNames);
	public abstract bool ValidateSecuritySettings(string sName, Guid SecuritySettingID);
	/// <summary>
	/// data is passed by ref as object together with its Type. The caller must assign it first, and
	/// the override may replace it with the field value.
	/// </summary>
	public abstract bool ViewFieldForQuote(Guid QuoteID, string columnName, ref object data, Type type);
	public abstract List<Guid> GetClientIDsByIntegrationID(string IntegrationID);
	/// <summary>
	/// The fullest ParentClientID overload, adding search fields and ExcludeParent.
	/// </summary>
	public abstract DataSet GetAllClients(bool IsManufacturer, ZALDETIA.CommonLibrary.ClientFilter filter, ZALDETIA.CommonLibrary.NameValue.SqlSearchList searchFields, Guid ParentClientID, bool ExcludeParent);
	//Credit Check Methods
	public abstract bool WillQuoteExceedClientCreditLimit(Guid ClientID, Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity);
	public abstract bool IsClientOnCreditHold(Guid clientID);
	#region Client Invoice Reports
	/// <summary>
	/// defaultReport is passed by ref, so the caller must assign it first and can read the
	/// override's choice afterwards; the report map itself is the return value.
	/// </summary>
	public abstract Dictionary<string, string> GetInvoiceReports(ref string defaultReport);
	public abstract string GetClientToMPInvoiceReport(Guid clientID);
	public abstract void UpdateClientToMPInvoiceReport(Guid clientID, string reportID);
	#endregion
	/// <summary>
	/// Like GetInvoiceReports, the default currency ID travels by ref alongside the returned
	/// ID-to-name map.
	/// </summary>
	public abstract Dictionary<int, string> GetCurrencies(ref int defaultCurrencyID);
	public abstract List<string> GetUserAllowedApplications();
	public abstract List<string> GetUsersToApps(Guid userID);
	public abstract List<string> GetGroupsToApps(Guid GroupID);
	/// <summary>
	/// Six bools in a fixed order, each one per application flag; SaveUsersToApps below uses the
	/// same order for a user.
	/// </summary>
	public abstract void SaveGroupsToApps(Guid GroupID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager);
	public abstract void SaveUsersToApps(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager);
	public abstract bool UseCustomerListPriceCodesForUser(Guid UserID, bool Manufacturer);

	#region marketing methods
	public abstract ZALDETIA.CommonLibrary.PromotionList GetAllPromotions();
	public abstract ZALDETIA.CommonLibrary.Promotion GetPromotion(int PromotionID);
	public abstract PromotionDiscountList GetPromotionDiscounts(int PromotionID);
	public abstract PromotionClientList GetPromotionClients(int PromotionID);
	public abstract ClientDataLimitedList GetPromotionClientList(int PromotionID);
	public abstract PromotionClientDiscountOverrideList GetPromotionDiscountOverrides(int PromotionID);
	public abstract bool DeletePromotion(int PromotionID);
	public abstract bool SavePromotion(ZALDETIA.CommonLibrary.Promotion Promotion, int CopyPromotionID);
	public abstract bool SavePromotionDiscounts(int PromotionID, PromotionDiscountList PromotionDiscounts);
	public abstract bool SavePromotionClients(int PromotionID, PromotionClientList PromotionClients);
	public abstract bool SavePromotionOverrideDiscounts(int PromotionID, PromotionClientDiscountOverrideList PromotionClientDiscountOverrides);
	public abstract ClientDataLimitedList GetClientsNamesAndIntegrationIDs(string WhereClause);
	public abstract void UpdateClientLastPricingUpdate(int PromotionID, List<Guid> SpecifiedClients);
	/// <summary>
	/// Takes both the last checked date and the current date, so the caller supplies the time
	/// window.
	/// </summary>
	public abstract bool PromotionsOutOfDate(Guid ClientID, DateTime LastCheckedDate, DateTime CurrentDate);
	#endregion

	#region Delay Ship Methods
	/// <summary>
	/// The int Option selects which quotes with releasable screens are returned.
	/// </summary>
	public abstract QuoteWithReleasableScreensList GetQuotesWithReleasableScreens(int Option);
	/// <summary>
	/// Acts on many quotes at once, with one ship date, user and instruction text for all of them.
	/// </summary>
	public abstract bool ReleaseDelayedReleaseScreenLinesForQuotes(List<Guid> QuoteIDs, bool MarkAsReadyForRelease, DateTime ShipDate, Guid UserID, string ShippingInstructions);
	#endregion

	public abstract void UpdateLastQuoteHeaderChange(Guid QuoteID);
	public abstract string LoadSupportData(string appPath, Guid tableID);
	public abstract List<string> RetreiveSupportFileList(Guid userID);
	public abstract bool SendEmailMessage(Guid quoteID, string subject, string emailAddress, string fromEmail, string emailMessage);
	public abstract ZALDETIA.CommonLibrary.Brands.CPBrandList GetCPBrands(bool ActiveBrandsOnly);
	public abstract ZALDETIA.CommonLibrary.TouchTime GetTouchTime(int ID);
	public abstract ZALDETIA.CommonLibrary.TouchTimeList GetAllTouchTimes(int licenseID);
	public abstract int UpdateTouchTime(int ID, int Time, int licenseID);
	public abstract void DeleteTouchTime(ZALDETIA.CommonLibrary.TouchTimesContext eContext, int ID);
	public abstract ZALDETIA.CommonLibrary.TouchTimeData GetTouchTimeData(int ID, ZALDETIA.CommonLibrary.TouchTimesContext eContext);
	public abstract ZALDETIA.CommonLibrary.TouchTimeDataList GetAllTouchTimeData(ZALDETIA.CommonLibrary.TouchTimesContext eContext, int licenseID);
	public abstract int UpdateTouchTimeData(ZALDETIA.CommonLibrary.TouchTimesContext eContext, int ID, string Code, string Name, string Description, int licenseID);
	public abstract List<int> GetTouchTimeServiceRelationships(int problemID, int componentID);
	public abstract List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID);
	public abstract List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID);
	public abstract bool TouchTimeInUse(ZALDETIA.CommonLibrary.TouchTimesContext eContext, int ID);
	public abstract bool TouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID);
	public abstract ZALDETIA.CommonLibrary.TouchTimeRelationshipList GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);
	public abstract void UpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);
	public abstract void DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID);
	public abstract ZALDETIA.CommonLibrary.TouchTimePricingList GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID);
	public abstract void UpdateTouchTimePricing(ZALDETIA.CommonLibrary.TouchTimePricing TTPricing, int licenseID);
	public abstract void DeleteTouchTimePricing(int? CrewSize, int? RateType, int licenseID);
	#region Warranties
	public abstract ZALDETIA.CommonLibrary.Warranty GetWarranty(int WarrantyID);
	public abstract ZALDETIA.CommonLibrary.WarrantyList GetAllWarranties();
	public abstract ZALDETIA.CommonLibrary.WarrantyLength GetWarrantyLength(int WarrantyLengthID);
	public abstract ZALDETIA.CommonLibrary.WarrantyLength GetWarrantyLength(int WarrantyID, DateTime WarrantyDate);
	public abstract ZALDETIA.CommonLibrary.WarrantyLengthList GetAllWarrantyLengths();
	public abstract ZALDETIA.CommonLibrary.WarrantyLengthList GetWarrantyLengthsForWarranty(int WarrantyID);
	public abstract int UpdateWarranty(ZALDETIA.CommonLibrary.Warranty warranty);
	public abstract int UpdateWarrantyLength(ZALDETIA.CommonLibrary.WarrantyLength warrantyLength);
	public abstract void DeleteWarranty(int WarrantyID);
	public abstract void DeleteWarrantyLength(int WarrantyLengthID);
	public abstract List<int> GetClientsToWarranties(Guid ClientID);
	#endregion

	#region Archiving
	public abstract ArchiveApplicationErrorList GetArchiveApplicationErrors(ArchiveLogSearch search, ArchiveLogViewSource source);
	public abstract ArchiveDMOAutomationErrorList GetArchiveDMOAutomationErrors(ArchiveLogSearch search, ArchiveLogViewSource source);
	public abstract bool QuoteExistsInArchive(Guid quoteID);
	public abstract DateTime GetQuoteArchiveDate(Guid quoteID);
	/// <summary>
	/// ThreadID is nullable. The list of database names is passed in so the restore knows which
	/// databases already have their stored procedure generated.
	/// </summary>
	public abstract bool RestoreQuoteFromArchive(string QuoteNumber, int? ThreadID, List<string> DatabasesWithStoredProcedureAlreadyGenerated);
	public abstract string GetArchiveQuoteNumber(Guid QuoteID);
	public abstract List<string> GetArchiveUsers(ArchiveLogViewSource source);
	#endregion

	#region Enterprise Data Management Methods
	public abstract bool GetClientGroupsIntegration(Guid ClientID);
	/// <summary>
	/// Security XML is scoped to a parent client and a client.
	/// </summary>
	public abstract string GetClientSecurityXML(Guid ParentClientID, Guid ClientID);
	#endregion
	#region Workflow Engine
	public abstract WorkflowList GetAllWorkflows(bool bCustomProcess);
	public abstract int SaveWorkflow(ZALDETIA.CommonLibrary.Workflow oWorkflow);
	public abstract bool DeleteWorkflow(int iWorkflowID);
	public abstract TaskList GetAllTasks(bool customProcess);
	public abstract int SaveTask(ZALDETIA.CommonLibrary.Task oTask);
	public abstract WorkflowGroupList GetAllWorkflowGroups();
	public abstract WorkflowGroup GetWorkflowGroup(int groupID);
	public abstract int SaveWorkflowGroup(WorkflowGroup oGroup);
	public abstract int GetCountTasksWithWorkflowGroup(int groupID);
	public abstract int GetCountTasksWithTaskID(int taskID);
	public abstract bool DeleteWorkflowGroup(int groupID);
	public abstract bool DeleteTask(int taskID);
	public abstract ZALDETIA.CommonLibrary.Workflow FindWorkflow(QuoteWFInfo oQuote);
	public abstract ZALDETIA.CommonLibrary.Workflow GetWorkflow(int workflowID);
	public abstract bool SaveQuoteWFInfo(QuoteWFInfo oQuote);
	public abstract bool DeleteQuoteWFInfo(Guid quoteID);
	public abstract QuoteWFInfoList GetAllQuoteWFInfos();
	/// <summary>
	/// Paged by start index and page length, with a sort option.
	/// </summary>
	public abstract QuoteWFInfoList GetQuoteWFInfosForUser(Guid userID, bool manufacturer, int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption);
	/// <summary>
	/// Adds group IDs and show-inactive and show-finished flags to the paging arguments.
	/// </summary>
	public abstract QuoteTaskList GetQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption);
	public abstract QuoteTaskList GetCustomProcessQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, List<int> brandIDs, List<int> salesTerritories);
	public abstract WorkflowTaskList GetCustomProcessTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs);
	public abstract NotificationList GetNotificationsForUser(Guid userID, bool manufacturer);
	public abstract int GetNotificationsCountForUser(Guid userId, bool manufacturer);
	public abstract ZALDETIA.CommonLibrary.QuoteWFInfo GetQuoteWFInfo(Guid quoteID);
	/// <summary>
	/// Saves a list of dates for one license; GetWorkflowUnavailableDates reads them back.
	/// </summary>
	public abstract bool SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID);
	public abstract List<DateTime> GetWorkflowUnavailableDates(int licenseID);
	#endregion
	/// <summary>
	/// Checks that a disclaimer ID belongs to the client.
	/// </summary>
	public abstract bool ValidClientDisclaimerForClient(int id, Guid clientID);
	public abstract ClientDisclaimerList GetDisclaimersForClient(Guid clientID);
	public abstract void DeleteClientDisclaimer(int id);
	public abstract void SaveClientDisclaimer(ClientDisclaimer disclaimer);
	public abstract void SetClientDisclaimerAsDefault(int ID, int value);
	public abstract string GetClientDisclaimer(int id);
	public abstract NameIDList GetDisclaimersForClientLimitedInfo(Guid clientID);
	public abstract int GetDefaultDisclaimerForClient(Guid clientID);
	/// <summary>
	/// License IDs for a user and application come back as a list, while the client form below
	/// returns one int.
	/// </summary>
	public abstract List<int> GetLicenseIDsForUser(Guid userID, string applicationName);
	public abstract int GetLicenseIDForClient(Guid clientID, string applicationName);
	public abstract TemplateInfo GetTemplateInfo(int templateID);
	/// <summary>
	/// Combines integration ID and name search strings with a parent-only flag and a restricting
	/// parent client.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.StockUnits.ClientSearchInformationList GetAllClientIDsNamesIIDs(string IntegrationIDSearchString, string NameSearchString, bool OnlyParentClients, Guid RestrictByParentClient);
	public abstract ZALDETIA.CommonLibrary.StockUnits.ClientSearchInformationList GetClientSearchResults(ClientSearchOptions oCSO);
	public abstract bool AreParentChildClientRelationshipsUsed();
	public abstract int SaveQuotePayment(Guid gQuoteID, ZALDETIA.CommonLibrary.QuotePayment oPayment);
	public abstract QuotePaymentList GetQuotePaymentsToRefundForClient(Guid clientID);
	public abstract QBMSAccountList GetQBMSAccounts();
	public abstract void SaveQBMSAccount(QBMSAccount oAccount);
	/// <summary>
	/// Returns a connection ticket string for the client.
	/// </summary>
	public abstract string GetQBMSConnectionTicketForClient(Guid gClientID);
	/// <summary>
	/// The two bools choose whether parent links, child links or both are checked.
	/// </summary>
	public abstract bool ClientRelationshipExists(Guid clientID, bool checkForParent, bool checkForChildren);
	public abstract WeltaRia.WebCommon.FENMEROCultureList GetLocalizations();
	public abstract bool QuoteTaskHasAppointments(int taskID);

	public abstract ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList);
	/// <summary>
	/// Paged contact search. maxPage is ref, so the caller must assign it before the call and reads
	/// the override's value afterwards.
	/// </summary>
	public abstract ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage);
	public abstract ClientsStruct GetContact(Guid contactID);
	public abstract void AddContact(ClientsStruct oCD, Guid userID);
	public abstract void DeleteContact(Guid contactID);
	public abstract DateTime GetContactLastUpdated(Guid contactID);

	//Line Item Guids
	public abstract Guid GetLineItemMasterID(Guid lineItemID);
	/// <summary>
	/// Maps a sales rep code string to its Guid.
	/// </summary>
	public abstract Guid GetSalesRepID(string SalesRepCode);

	#region Child Quote Methods
	/// <summary>
	/// Builds the next child quote number from the parent quote ID.
	/// </summary>
	public abstract string GetNextChildQuoteNumber(Guid gQuoteID);
	#endregion

	public abstract TrainingAreaList GetTrainingDataCombined();
	public abstract TrainingAreaList GetTrainingAreas();
	/// <summary>
	/// Groups are selected by area ID and custom area ID together.
	/// </summary>
	public abstract TrainingGroupList GetTrainingGroups(int AreaID, int CustomAreaID);
	public abstract TrainingLinkList GetTrainingLinks(int GroupID, int CustomGroupID);

	public abstract int UpdateCustomTrainingArea(ZALDETIA.CommonLibrary.TrainingArea Area);
	/// <summary>
	/// Each update returns an int and is keyed by the parent's standard and custom IDs.
	/// </summary>
	public abstract int UpdateCustomTrainingGroup(int AreaID, int CustomAreaID, ZALDETIA.CommonLibrary.TrainingGroup Group);
	public abstract int UpdateCustomTrainingLink(int GroupID, int CustomGroupID, ZALDETIA.CommonLibrary.TrainingLink Link);

	/// <summary>
	/// The quote is passed by ref, so the override may replace the caller's StandardQuote object.
	/// additionalSettings is an untyped object.
	/// </summary>
	public abstract bool LoadIntegrationQuoteInfo(ref ZALDETIA.DealerIntegration.Framework.StandardQuote quote, object additionalSettings);
	public abstract bool LoadIntegrationQuoteInfo(ref ZALDETIA.DealerIntegration.Framework.StandardQuote quote, object additionalSettings, bool includePendingQuotes);
	/// <summary>
	/// Takes a password the caller has already hashed, and returns the user's ID through ref. The
	/// caller must assign userID first, for example to Guid.Empty.
	/// </summary>
	public abstract bool VerifyUserCredentials(string userName, string hashedPassword, ref System.Guid userID);
	public abstract bool UpdateQuoteDealerIntegrationFlag(System.Guid quoteID, int dealerIntegrationFlag);
	public abstract void UpdateQuoteErrorStatusAndMessage(Guid quoteID, ZALDETIA.CommonLibrary.Quotation.QuoteErrors errorStatus, string errorStatusMessage);
	public abstract List<Guid> GetQuotesForUserByDealerFlag(Guid userID, int quoteStatus, int dealerIntegrationFlag, DateTime minimumOrderDate);
	/// <summary>
	/// Adds pendingIntegrationTimeLimit to the four-argument overload above.
	/// </summary>
	public abstract List<Guid> GetQuotesForUserByDealerFlag(Guid userID, int quoteStatus, int dealerIntegrationFlag, DateTime minimumOrderDate, int pendingIntegrationTimeLimit);
	/// <summary>
	/// userIDtoSkip names a user to be left out, and the updated fields travel as a name/value
	/// list.
	/// </summary>
	public abstract bool PostUpdateQuoteFieldsMessage(Guid quoteID, Guid userIDtoSkip, string quoteNumber, ZALDETIA.CommonLibrary.NameValue.clsNameValueList updateFields, bool backgroundProcessing, bool displayMessageToUser, DateTime lastServerUpdate);
	public abstract List<string> GetUsersInGroup(Guid groupID);
	public abstract void DeleteGroup(Guid groupID);

	#region SecuritySettings
	/// <summary>
	/// Takes the settings to delete as a single string.
	/// </summary>
	public abstract void DeleteSecuritySettings(string settingsToDelete);
	/// <summary>
	/// Optional parameters make UpdateSecuritySettings("x") bind here with three nulls. The
	/// (SecuritySettings, bool) overload needs two arguments, so it is never chosen for a single
	/// string.
	/// </summary>
	public abstract void UpdateSecuritySettings(string settingName, string newName = null, string newShortDescription = null, string newLongDescription = null);
	public abstract void CleanUpDuplicateSecuritySettings();
	#endregion

	#region Terminal Server Information
	/// <summary>
	/// Updates if a given user uses our terminal server, so our logging can properly track the physical machine being used.
	/// </summary>
	/// <param name="userID">The user to update</param>
	/// <param name="terminalLogin">Whether or not the user uses the terminal server</param>
	/// <remarks>
	/// The Database column is MachineIsCitrix, but I wanted a more clear named based on current product usages
	/// </remarks>
	public abstract void UpdateTerminalServerLoginFlag(Guid userID, bool terminalLogin);
	#endregion

	#region CenterpointViews
	/// <summary>
	/// includeDefinitionXML decides whether view definitions are loaded with the list.
	/// </summary>
	public abstract CenterpointViewDBList GetAllCenterpointViews(bool includeDefinitionXML);
	public abstract CenterpointViewDB GetCenterpointView(int id);
	public abstract int SaveCenterpointView(CenterpointViewDB view);
	public abstract void DeleteCenterpointview(int id);
	/// <summary>
	/// Sets or clears the default flag for one view and view type.
	/// </summary>
	public abstract void SetCenterpointviewDefaultFlag(int id, CenterpointViewTypes type, bool isDefault);
	/// <summary>
	/// Takes the user's default view number as an int alongside the view type.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.CenterpointView GetDefaultCenterpointView(CenterpointViewTypes type, int userDefaultView);
	#endregion
	#region Project folder grid related methods
	/// <summary>
	/// Builds the grid row for one quote from the given field metadata.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Quotation.ProjectGridDisplayQuoteInfo GetProjectGridDisplayQuoteInfo(ZALDETIA.CommonLibrary.Quotation.DisplayFieldMetaDataList metaData, Guid quoteID);
	#endregion

    /// <summary>
    /// Request to scan a quote for complete.
    /// </summary>
    /// <param name="quoteID">The quote id which will scan</param>
    /// <param name="machineID">The machine id on which the quote resides</param>
    /// <param name="userID">The user id performing the scan</param>
    public abstract void ScanQuoteAsComplete(Guid quoteID, Guid machineID, Guid userID, ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus manufacturingStatus);

    /// <summary>
    /// Retrieval of active reports for PKTest.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ActiveReportList GetAllPKTestActiveReports();

    /// <summary>
    /// Retrieval of active reports for Conformance Reports.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ActiveReportList GetAllConformanceTestActiveReports();

    /// <summary>
    /// Retrieval of active reports for UnitTest.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ActiveReportList GetAllUnitTestActiveReports();

    /// <summary>
    /// Retrieval of all sub reports.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ActiveReportList GetAllSubReports();

    /// <summary>
    /// Retrieval of single report for ThawingNitDownload.
    /// </summary>
    public abstract ZALDETIA.CommonLibrary.ActiveReport GetReport(Guid reportID);

	#region Transformation PK Info
	/// <summary>
	/// Retrieving PK info for any brand that has the "Is Updated When Transformation PK Is Updated" flag.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Brands.TransformationPKInfoList GetTransformationPKInfo();
	#endregion

	#region Attribute Sign Off Disclaimer
	/// <summary>
	/// Gets the value that is used for the Attribute Sign Off Disclaimer.
	/// </summary>
	public abstract string GetAttributeSignOffDisclaimer();

	/// <summary>
	/// A method used to save the Attribute Sign Off Disclaimer value to the database.
	/// </summary>
	public abstract void SaveAttributeSignOffDisclaimer(string signOffDisclaimer);
	
	/// <summary>
	/// A method used to delete the Attribute Sign Off Disclaimer value from the database.
	/// </summary>
	public abstract void DeleteAttributeSignOffDisclaimer();

	#endregion

	/// <summary>
	/// Client status comes back as the StatusTypes type.
	/// </summary>
	public abstract StatusTypes GetClientStatus(Guid ClientID);
	public abstract SalesTerritoryList GetSalesTerritoriesForUser(Guid userID, bool isManufacturer);
	/// <summary>
	/// Seven out arrays. C# requires an override to assign every one before returning normally,
	/// even when nothing is found.
	/// </summary>
	public abstract void GetPreferencesGlobalChanges(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated);
	/// <summary>
	/// Adds two out int arrays of LCIDs to the seven outputs of GetPreferencesGlobalChanges.
	/// </summary>
	public abstract void GetPreferencesGlobalChangesTranslation(out Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out DateTime[] PreferencesLastUpdated, out DateTime[] GlobalChangesLastUpdated, out DateTime[] GlobalSeriesChangesLastUpdated, out int[] PreferencesLCIDs, out int[] GlobalChangesLCIDs);
	/// <summary>
	/// Takes the language ID, a switch between global changes and preferences, and the configurator
	/// Guid.
	/// </summary>
	public abstract string GetTranslatedPrefsGlobalChanges(int LCID, bool isGlobalChange, Guid configuratorGuid);
	public abstract string GetClientsToReports(Guid ClientID);
	public abstract string GetClientsToReportsAssociationSetting();

	#region Login Synchronization

	/// <summary>
	/// Three bools and a vendor ID select the synchronization categories returned.
	/// </summary>
	public abstract WeltaRia.WebCommon.LoginSynchronizationCategories GetLoginSynchronizationCategories(bool IsExternalUser, bool IsClientSync, bool IsOnlyClientSync, int PKVendorID);
	#endregion

	#region Licensing
	/// <summary>
	/// This will be the entire list of Applications from the licensing licensee group
	/// </summary>
	/// <returns>NameGUIDList with ID being an ID of the LicenseID for the particular application and Name with the particularly application name</returns>
	public abstract ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetLicensedApplications();
	#endregion

	#region Licensing
	/// <summary>
	/// This will be the entire list of Accessory Management Information for the appropriate Applications
	/// </summary>
	/// <returns>Collection of AccessoryManagementInformation with all accessory management information for the appropriate Applications</returns>
	public abstract List<AccessoryManagementInformation> GetAccessoryManagement();
	#endregion

	// The following discount code opperations are being migrated away from the custom discounts 
	// on clients approach to the discount codes entity approach
	public abstract ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetDiscountCodes();
	public abstract ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetDiscountCodes(int brandID, ZALDETIA.CommonLibrary.NameValue.DiscountCode.AutoGeneratedTypes autoGeneratedType);
	public abstract ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetDiscountCodesForBrand(int BrandID);
	// End new discount code operations

	#region Customer Price Items
	public abstract ZALDETIA.CommonLibrary.CustomerPriceItemList GetQuoteCustomerPriceItems(Guid clientID, Guid quoteID);
	/// <summary>
	/// Customer price items follow a get-all, get-one, save and delete pattern keyed by an int item
	/// ID.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.CustomerPriceItemList GetAllCustomerPriceItems();
	public abstract ZALDETIA.CommonLibrary.CustomerPriceItem GetCustomerPriceItem(int itemID);
	public abstract bool SaveCustomerPriceItem(ZALDETIA.CommonLibrary.CustomerPriceItem item);
	public abstract void DeleteCustomerPriceItem(int itemToDelete);
	#endregion

	public abstract ZALDETIA.CommonLibrary.GroupList GetAllGroups();
	/// <summary>
	/// Returns IEnumerable rather than a list, so callers that need to enumerate more than once may
	/// want to materialise it first.
	/// </summary>
	public abstract System.Collections.Generic.IEnumerable<ZALDETIA.User.clsUser> GetAllUsersForSync();
	/// <summary>
	/// Takes many line item master IDs at once.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Quotation.LineItemMasterReorderLineList GetAllOtherReorderLinesForLineItemMaster(List<Guid> lineItemMasterIDs);
	public abstract void SaveBusinessSegment(BusinessSegment businessSegment);
	public abstract void DeleteBusinessSegment(int businessSegmentID);
	public abstract void SaveOrderType(OrderType orderType);
	public abstract void DeleteOrderType(int orderTypeID);
	public abstract void LoadDiscountsTranslations();

	#region QuotePrintHeaders
	/// <summary>
	/// IncludeAssignedHeader controls whether the user's assigned header is part of the list.
	/// </summary>
	public abstract QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID, bool IncludeAssignedHeader);
	public abstract QuotePrintHeader GetDefaultQuotePrintHeaderForUser(Guid userID);
	public abstract void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders);
	#endregion

	#region Robo App EDI Methods
	public abstract string LoadEDIString(Guid lineItemID);
	#endregion

	#region Integration Designer App methods
	/// <summary>
	/// Checks a header name, a string, for an existing print header.
	/// </summary>
	public abstract bool IsQuotePrintHeaderExist(string HeaderName);
	#endregion

	#region Client Grouping Change Notification
	/// <summary>
	/// Returns bool and three out ints: the last change viewed, the total changes and the latest
	/// change. Each must be assigned by an override.
	/// </summary>
	public abstract bool UserHasNewRecordsToView(Guid gUserID, out int iLastChngRecordViewed, out int iTotalNumberOfChanges, out int LatestChange);
	/// <summary>
	/// Selects history rows by a from-row and to-row range.
	/// </summary>
	public abstract ClientGroupingChangeLogList GetClientGroupingHistoryData(int iFromRow, int iToRow);
	public abstract void UpdateGroupChangedLogViewed(int GrpChangeNumber, Guid gUserID);
	/// <summary>
	/// Takes the change log and who performed the change.
	/// </summary>
	public abstract bool SaveClientGroupingChangeLog(ClientGroupingChangeLog oChangeLog, ZALDETIA.CommonLibrary.ChangeActionBy oChangeActionBy);
	#endregion Client Grouping Change Notification

	#region Update PK
	/// <summary>
	/// Update PK results for a whole quote come back as one dictionary.
	/// </summary>
	public abstract ZALDETIA.UpdatePKBusinessLogic.UpdatePKResultDictionary GetUpdatePKResultsForQuote(Guid QuoteID);
	/// <summary>
	/// generationTime is an optional nullable DateTime, so a call through this type that omits it
	/// passes null.
	/// </summary>
	public abstract void SaveLineItemMasterUpdatePKResult(Guid lineItemMasterID, ZALDETIA.UpdatePKBusinessLogic.UpdatePKResult updateResult, DateTime? generationTime = null);
	public abstract void MarkLineItemMasterUpdatePKResultAsViewed(Guid LineItemMasterID, bool Viewed);
	#endregion Update PK

	#region EFront Eligibility Methods
	/// <summary>
	/// Returns external data for the quote as a string.
	/// </summary>
	public abstract string GetExternalQuoteData(Guid QuoteID);
	#endregion

	#region Upload Quote Logging
	/// <summary>
	/// Takes one logging info object.
	/// </summary>
	public abstract void SendUploadQuoteLoggingInfo(UploadQuoteErrorLoggingInfo info);
	#endregion Upload Quote Logging

	#region Messaging

	/// <summary>
	/// Saves a batch of messages and reports success as bool; the single-message update and delete
	/// members below also return bool.
	/// </summary>
	public abstract bool SaveMessages(List<ZALDETIA.CommonLibrary.Message> alMessages);
	/// <summary>
	/// Returns one message per call.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Message GetNextMessage();
	public abstract bool DeleteMessage(Guid MessageID);
	public abstract bool DeleteAllMessages();
	public abstract bool UpdateMessage(ZALDETIA.CommonLibrary.Message m);
	public abstract ZALDETIA.CommonLibrary.MessageList GetDisplayMessages();
	/// <summary>
	/// Takes the line item masters as an XmlNode along with the quote ID.
	/// </summary>
	public abstract bool UpdateLeadTime(Guid QuoteID, XmlNode LineItemMasters);
	/// <summary>
	/// Takes an IFormatProvider, the standard .NET hook for culture-aware parsing and formatting,
	/// such as a CultureInfo, along with the quote node.
	/// </summary>
	public abstract bool UpdateQuoteFields(System.Xml.XmlNode quoteNode, System.Guid QuoteID, System.IFormatProvider format);

	/// <summary>
	/// The unread count is an int; GetMessagesForQuote returns a list for one quote.
	/// </summary>
	public abstract int GetUnreadMessageCount();
	public abstract List<ZALDETIA.CommonLibrary.Message> GetMessagesForQuote(Guid QuoteID);
	#endregion

	#region IResourceSchedulingDataAccess methods
	/// <summary>
	/// Schedulable users are looked up per license ID.
	/// </summary>
	public abstract List<ResourceSchedulingClassLibrary.ContactObject> GetSchedulableUsers(int licenseID);

	/// <summary>
	/// Returns a DataTable and takes a resource group ID, an external-user switch and a license ID.
	/// It is an overload of the parameterless GetAllUsers, which returns a user list.
	/// </summary>
	public abstract DataTable GetAllUsers(int resourceGroupID, bool allowExternalUsers, int licenseID);
	/// <summary>
	/// Saves a DataTable, the same shape GetAllUsers(int, bool, int) returns.
	/// </summary>
	public abstract void SaveUsers(DataTable dtUsers);

	/// <summary>
	/// Loads appointments for a list of contacts between two dates, with an int user context.
	/// </summary>
	public abstract List<ResourceSchedulingClassLibrary.AppointmentObject> LoadAppointmentsForContacts(List<Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext);

	/// <summary>
	/// Returns a string, the same type DeleteAppointment takes as an appointment ID.
	/// </summary>
	public abstract string SaveAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext);
	public abstract List<ResourceSchedulingClassLibrary.ResourceGroup> LoadResourceGroups(Guid UserID, int licenseID);

	/// <summary>
	/// Saving a resource group is scoped to a license; deleting takes only the group.
	/// </summary>
	public abstract void SaveResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup, int licenseID);
	public abstract void DeleteResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup);
	public abstract void DeleteAppointment(String AppointmentID);

	/// <summary>
	/// A bool check keyed by user ID.
	/// </summary>
	public abstract bool CheckUserAccessToResourceSchedules(Guid UserID);
	/// <summary>
	/// Returns MindFusion.Scheduling.WinForms DateStyle objects, so callers of this member depend
	/// on that library's types.
	/// </summary>
	public abstract List<MindFusion.Scheduling.WinForms.DateStyle> GetAvailableSchedulePercentages(DateTime dtStart, DateTime dtEnd, int iResourceGroupID);

	public abstract DataTable GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID);
	/// <summary>
	/// Cancellation reasons come back as a DataTable per license, and
	/// SaveAppointmentCancellationReasons takes a DataTable back.
	/// </summary>
	public abstract DataTable GetAppointmentCancellationReasons(int licenseID);
	public abstract void SaveAppointmentCancellationReasons(DataTable reasons);
	/// <summary>
	/// recentOnly narrows the returned dates; the resource group form below takes the same flag.
	/// </summary>
	public abstract List<DateTime> GetUnavailableDatesForUser(Guid userID, bool recentOnly);
	public abstract void SaveUnavailableDatesForUser(Guid userID, List<DateTime> modifiedDateTimes);
	public abstract void SaveUnavailableDatesForResourceGroup(int resourceGroupID, List<DateTime> modifiedDateTimes);
	/// <summary>
	/// Takes the candidate dates and returns a list of dates, given one user.
	/// </summary>
	public abstract List<DateTime> CheckUserAvailability(Guid userID, List<DateTime> dateTimes);
	/// <summary>
	/// Takes the to-addresses as one string, plus an optional calendar text body.
	/// </summary>
	public abstract void AddToEmailQueue(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText);
	public abstract void SaveUserContactType(Guid userID, ResourceSchedulingClassLibrary.ContactType type);
	public abstract void SaveSetupCharges(ZALDETIA.CommonLibrary.Quotation.SetupChargeList alList, System.Guid QuoteID);
	public abstract List<DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly);

	public abstract List<ResourceSchedulingClassLibrary.ContactObject> GetContactsForResourceGroup(int iResourceGroupID);
	public abstract void UpdateLineItemDescriptions(List<ResourceSchedulingClassLibrary.LineItemInformation> LineItems);
	/// <summary>
	/// The one-argument overload takes only the quote; the overload below also fixes a Date.
	/// </summary>
	public abstract void UpdatePlannedShipDates(Guid QuoteID);
	public abstract void UpdatePlannedShipDates(Guid QuoteID, DateTime Date);
	/// <summary>
	/// Saves touch times from a DataTable, while GetTouchTimeInfoForQuote returns one for a quote
	/// object.
	/// </summary>
	public abstract void SaveTouchTimeInfoForQuote(DataTable LineItemTouchTimes);
	/// <summary>
	/// Overload of GetTouchTimeData by parameter list: a single int is a license ID returning a
	/// DataSet, while (int, context) returns one item.
	/// </summary>
	public abstract DataSet GetTouchTimeData(int licenseID);
	public abstract DataTable GetTouchTimeInfoForQuote(ResourceSchedulingClassLibrary.QuoteInformation Quote);
	public abstract DataTable GetServiceQuoteSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters);
	/// <summary>
	/// Service info by quote or by appointment, each with an int user context.
	/// </summary>
	public abstract ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForQuote(Guid QuoteID, int userContext);
	public abstract ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForAppointment(ResourceSchedulingClassLibrary.AppointmentObject Appointment, int userContext);
	public abstract DataTable GetClientInformation(Guid UserID, bool manufacturer, int userContext);
	public abstract List<ResourceSchedulingClassLibrary.LineItemInformation> GetLineItemsForQuote(Guid QuoteID, int UserContext);
	/// <summary>
	/// GetHistoricalServiceTable returns a new DataTable, while FillHistoricalServiceTable takes
	/// one by ref for the caller to provide.
	/// </summary>
	public abstract DataTable GetHistoricalServiceTable(System.Guid QuoteID);
	public abstract void FillHistoricalServiceTable(System.Guid QuoteID, ref System.Data.DataTable HistoricalInfo);
	public abstract void UpdateQuoteToScheduledStatus(ResourceSchedulingClassLibrary.QuoteInformation oQuote);
	/// <summary>
	/// Uses the UserContexts type for context here, where the neighbouring methods take a plain
	/// int.
	/// </summary>
	public abstract DataTable GetLineItemInstallationChargesForQuote(Guid QuoteID, ZALDETIA.CommonLibrary.UserContexts userContext);
	/// <summary>
	/// Takes quote IDs as one string; UpdateConfirmedByForAppointments does the same for
	/// appointment IDs.
	/// </summary>
	public abstract void UpdateConfirmedByForQuotes(string quoteIDs, Guid userID);
	public abstract ZALDETIA.CommonLibrary.ReasonCodeList GetServiceReasonCodes();
	public abstract DataTable GetLineItemAdditionalCharges(System.Guid gQuoteID);
	/// <summary>
	/// Charges are saved from a DataTable; the by-line read returns a typed list instead.
	/// </summary>
	public abstract void SaveLineItemAdditionalCharges(System.Data.DataTable dtCharges);
	public abstract void SaveLineItemInstallLineModification(LineItemInstallLineModification oLineItemInstallLineModification);
	public abstract List<LineItemAdditionalCharge> GetLineItemAdditionalChargesByLineItemID(Guid gLineItemID);
	public abstract List<LineItemInstallLineModification> GetLineItemInstallLineModification(Guid gLineItemID);
	public abstract List<ResourceSchedulingClassLibrary.AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID);
	public abstract DataTable GetSchedulableHeldItemsForQuote(Guid gQuoteID);
	/// <summary>
	/// Takes back a DataTable of held items, the same shape GetSchedulableHeldItemsForQuote
	/// returns.
	/// </summary>
	public abstract void UpdateSchedulableHeldItemsForQuote(DataTable oData);
	/// <summary>
	/// Complete and Cancel both take the appointment object and an int user context.
	/// </summary>
	public abstract void CompleteAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext);
	public abstract void CancelAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext);
	public abstract void UpdateConfirmedByForAppointments(string appointmentIDs, Guid userID);
	public abstract DataTable GetQuoteTaskSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters);
	public abstract DataTable GetClientsForScheduledQuoteTasks();
	public abstract ResourceSchedulingClassLibrary.ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext);
	/// <summary>
	/// The history table is passed by ref and filled for one quote task.
	/// </summary>
	public abstract void GetScheduledQuoteTaskHistory(int quoteTaskID, ref DataTable historicalInfo);
	public abstract void SaveQuoteNotes(Guid quoteID, string quoteNotes);
	public abstract DataTable GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID);
	/// <summary>
	/// Maps each quote Guid to its notes string for many quotes at once.
	/// </summary>
	public abstract Dictionary<Guid, string> GetQuoteNotesForQuotes(List<Guid> quoteIDs);
	#endregion IResourceSchedulingDataAccess methods

	#region Publicadmin Legacy methods
	/// <summary>
	/// Publish version for a brand and PK version; GetPublishVersionsForBrand lists all versions
	/// for one brand.
	/// </summary>
	public abstract int GetPublishVersion(int brandID, int pkVersion);
	public abstract Dictionary<int, string> GetProductTreeImageLocation(List<int> brandIDs);
	/// <summary>
	/// numberOfBrands is an int passed with the brand list.
	/// </summary>
	public abstract Dictionary<int, int> GetBrandByHighestPKVersion(List<int> brandIDs, int numberOfBrands);
	public abstract Dictionary<int, string> GetAllMPShippingCompletionReports();
	public abstract bool UpdateClientsToMPShippingCompletionReport(Guid clientID, int shippingCompletionReportID, bool sendByFax);
	/// <summary>
	/// Returns the report ID and reports the fax choice through out sendByFax.
	/// </summary>
	public abstract int GetShippingCompletionReportForClient(Guid clientID, out bool sendByFax);
	public abstract void AddClientsToBrands(Guid ClientID, List<int> lBrands);
	public abstract void AddUsersToBrands(Guid UserID, List<int> lBrands);
	/// <summary>
	/// Copies rules from one client to many destination clients and returns a DataTable.
	/// UpdateBrandVersionRulesConditionDescription takes a DataTable back with a user name.
	/// </summary>
	public abstract DataTable CopyBrandVersionRulesForClient(Guid clientID, List<Guid> destinationClientIDs, ZALDETIA.CommonLibrary.VersionType RuleType, bool includeInactiveRules);
	public abstract void UpdateBrandVersionRulesConditionDescription(DataTable ruleDataTable, string userName);
	public abstract DataTable CopyCentralizedProductFilterRulesForClient(Guid clientID, List<Guid> destinationClientIDs);
	public abstract void UpdateCentralizedProductFilterRulesConditionDescription(DataTable ruleDataTable);
	public abstract List<int> GetPublishVersionsForBrand(int brandID);
	/// <summary>
	/// Returns bool and three out values: downloaded date, publish date and PK version. An override
	/// must assign each even when returning false.
	/// </summary>
	public abstract bool GetPublishInfoForBrandAndVersion(int brandID, int versionNumber, out DateTime downloadedDate, out DateTime publishDate, out int pkVersion);
	public abstract List<ZALDETIA.CommonLibrary.Clients> GetClientsForPKVersionAndBrand(int pkVersion, int brandID);
	/// <summary>
	/// Takes a list of clients and a list of brands.
	/// </summary>
	public abstract void SyncBrandFilteringToUsers(List<Guid> clientIDs, List<int> brandIDs);
	/// <summary>
	/// Keyed by machine Guid, for one client.
	/// </summary>
	public abstract Dictionary<Guid, ZALDETIA.CommonLibrary.Brands.MachineDownloadInformation> GetMachinePKDownloadInformationFromClient(Guid clientID);
	public abstract List<ZALDETIA.CommonLibrary.Clients> GetClientsForBrand(int brandID);
	public abstract List<Guid> GetClientsForClientGrouping(Guid clientGroupingID);
	public abstract ZALDETIA.CommonLibrary.Brands.CPBrandList GetBrandsAndVersionsForClient(Guid clientID);
	#endregion

	#region Shipping Calendar

	/// <summary>
	/// Branches are keyed by int and calendars by Guid, each mapping to a name string.
	/// </summary>
	public abstract Dictionary<int, string> LoadAllManufacturingBranches();
	public abstract Dictionary<System.Guid, string> LoadAllShippingCalendars();
	public abstract ZALDETIA.CommonLibrary.ShippingCalendar LoadShippingCalendarRowsByShippingCalendarID(System.Guid CalendarID);
	public abstract bool SaveShippingCalendar(ZALDETIA.CommonLibrary.ShippingCalendar shippingCalendar);
	public abstract List<ZALDETIA.CommonLibrary.ClientShippingCalendarAssociation> LoadShippingCalendarAssociationByClientShipAddress(System.Guid ClientShipAddressID);
	public abstract bool SaveShippingCalendarAssociation(List<ZALDETIA.CommonLibrary.ClientShippingCalendarAssociation> shippingCalendarAssociations);
	/// <summary>
	/// Keyed by client plus shipping and manufacturing branch IDs.
	/// </summary>
	public abstract List<ZALDETIA.CommonLibrary.ShippingCalendarRow> GetDatesForLineItemsFromShippingCalendar(System.Guid ClientID, System.Guid ShippingBranchID, System.Guid ManufacturingBranchID);

	#endregion Shipping Calendar

	#region PricingProfile Management
	/// <summary>
	/// activeOnly narrows the user's pricing profiles.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.Preferences.PricingProfiles GetUserPricingProfiles(System.Guid userID, bool activeOnly);
	public abstract ZALDETIA.CommonLibrary.Preferences.PricingProfile GetPricingProfile(int ProfileID);
	/// <summary>
	/// Adding returns the new int profile ID, while update and delete return bool.
	/// </summary>
	public abstract int AddPricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile);
	public abstract bool UpdatePricingProfile(ZALDETIA.CommonLibrary.Preferences.PricingProfile pricingProfile);
	public abstract bool DeletePricingProfile(int ProfileID);
	#endregion PricingProfile Management

	#region ProductTreePictureOverlay
	public abstract void CleanupUnusedImagePaths();
	public abstract List<ZALDETIA.CommonLibrary.ImageOverlayTreeNode> LoadProductTreeOverlayImageRules(int brandID);
	/// <summary>
	/// Saves the whole overlay rule list for one brand.
	/// </summary>
	public abstract void SaveProductTreeImageOverlayRules(List<ZALDETIA.CommonLibrary.ImageOverlayTreeNode> list, int brandID);
	public abstract CommonLibrary.ProductTreeOverlayImageToFilePathEntityList GetProductTreeOverlayImageFilePaths();

	public abstract CommonLibrary.ProductTreeOverlayImageRuleEntityList GetProductTreeOverlayImageRules();

	/// <summary>
	/// Takes a query filter string and returns an IEnumerable.
	/// </summary>
	public abstract IEnumerable<CommonLibrary.ProdNodeImageOverlay> GetProductTreeImageOverlay(string queryFilter);

	#endregion ProductTreePictureOverlay

	/// <summary>
	/// Reads one named setting directly, apart from the GlobalSettings cache used by
	/// CatalogVersionFilteringRulesEnabled.
	/// </summary>
	public abstract string GetGlobalSetting(string settingName);
	public abstract bool IsCalnovioEnvironment();

	#region Automated Customer Discounts
	/// <summary>
	/// Overloads by the second argument: one discount ID returns a list, a list of discount IDs
	/// returns a dictionary keyed by discount Guid.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.ClientDiscountEffectiveDateList GetClientDiscountEffectiveDates(Guid clientID, Guid discountID);
	public abstract Dictionary<Guid, ClientDiscountEffectiveDateList> GetClientDiscountEffectiveDates(Guid clientID, List<Guid> discountIDs);
	/// <summary>
	/// Client and client ship address dates are saved through separate members with matching
	/// shapes.
	/// </summary>
	public abstract bool SaveClientDiscountEffectiveDates(Guid clientID, Guid discountID, ClientDiscountEffectiveDateList oClientDiscountEffectiveDates);
	public abstract bool SaveClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID, ClientShipAddrDiscountEffectiveDateList oClientShipAddrDiscountEffectiveDates);
	public abstract ClientShipAddrDiscountEffectiveDateList GetClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID);
	public abstract DiscountEffectiveDateList GetDiscountEffectiveDates(Guid discountID);
	/// <summary>
	/// Preset discounts are keyed by their own Guid, as is GetEffectiveDatesForPresetDiscount
	/// earlier.
	/// </summary>
	public abstract PresetDiscountEffectiveDateList GetPresetDiscountEffectiveDates(Guid presetDiscountID);
	#endregion Automated Customer Discounts

	public abstract ZALDETIA.CommonLibrary.ABTesting.ABTestDefinitionCollection GetAllABTests();
	/// <summary>
	/// Returns the last-modified time for one synchronization table type.
	/// </summary>
	public abstract DateTime GetSynchronizationTableLastModified(LocalSynchronizationTableType tableType);

	#region QTE-300 SKU Filtering methods
	/// <summary>
	/// The four filter option strings are positional, so callers must keep their order.
	/// </summary>
	public abstract bool SaveSKUFilteringInformation(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4);
	/// <summary>
	/// Takes client and company IDs, a SKU identifier, the same four filter option strings and a
	/// description.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.ProductBuilderRecordList FindProductBuilderSKURecords(Guid ClientID, Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description);
	#endregion QTE-300 SKU Filtering methods

	#region Center:Point 2-step methods
	/// <summary>
	/// Takes a user and a client list, while the method below takes an optional client.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.UserToTwoStepCompanyList GetUsersToTwoStepCompanies(Guid userId, ZALDETIA.CommonLibrary.ClientsList clientList);
	/// <summary>
	/// clientId defaults to null, so GetTwoStepCompaniesForUser(userId) through this type asks with
	/// no client.
	/// </summary>
	public abstract ZALDETIA.CommonLibrary.UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null);
	/// <summary>
	/// forceDefault is passed with the user and client IDs.
	/// </summary>
	public abstract Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId);
	public abstract bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault);
	/// <summary>
	/// Uniqueness checks take the user's own ID, so the user's current value can be told apart from
	/// another user's.
	/// </summary>
	public abstract bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId);
	public abstract bool UserEmailAddressIsUnique(Guid userId, string userEmail);
	public abstract bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId);
	/// <summary>
	/// Removes every association for one company, whereas the method above removes one user's.
	/// </summary>
	public abstract bool RemoveTwoStepCompanyAssociationsForCompany(Guid twoStepCompanyId);
	#endregion Center:Point 2-step methods

	#region IsChanged Parameter Removal
	public abstract void UpdateHasLinesThatHaveNotBeenOrdered(Guid QuoteID);
	/// <summary>
	/// UseOrderHoldQueue is passed with the quote and user IDs.
	/// </summary>
	public abstract void ClearOrderHoldForOrder(Guid QuoteID, Guid UserID, bool UseOrderHoldQueue);
	public abstract void ClearUpdatePKFlag(Guid QuoteID);
	#endregion IsChanged Parameter Removal

	#region Lock Efficiencies
	/// <summary>
	/// Takes only the quote ID.
	/// </summary>
	public abstract void TransitionUserQuoteLockToServerProcessingLock(Guid QuoteID);
	#endregion

	#region Client Locking

	/// <summary>
	/// Gets a lock for the specified client.  If a user already has a lock on the client, this method will by default steal that client from that user.
	/// </summary>
	/// <param name="clientID">The client to lock.</param>
	/// <param name="userID">The user requesting the lock.</param>
	/// <param name="lockedByUserName">The name of the user that already has the lock, if not the same user.</param>
	/// <param name="lockedTime">The time of the current lock in case the same user already has a lock.</param>
	public abstract bool GetClientLockExclusive(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime);
	/// <summary>
	/// Same outputs as GetClientLockExclusive, whose comment says it steals a lock by default. This
	/// non-exclusive form returns bool and fills both out values, which an override must assign on
	/// every normal return.
	/// </summary>
	public abstract bool GetClientLock(Guid clientID, Guid userID, out string LlockedByUserName, out DateTime lockedTime);
	/// <summary>
	/// Release and check both take the client and the user IDs, like the lock calls.
	/// </summary>
	public abstract bool ReleaseClientLock(Guid ClientID, Guid UserID);
	public abstract bool CheckClientLock(Guid ClientID, Guid UserID);
	#endregion Client Locking
}
#endregion
}
