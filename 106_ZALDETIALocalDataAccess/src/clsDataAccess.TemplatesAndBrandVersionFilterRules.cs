/*
 * Reads and writes quote templates and brand/version filtering rules in the database, plus a few
 * helpers for the quote cache folder, orphan cleanup and version lookups on the same partial data
 * access class. Most methods get a connection from GetDBConnection, run text SQL built by
 * concatenation or through DBFactory helpers, and return it through CloseDBConnection. Saves use a
 * DataSet/DataAdapter fill, modify and update cycle, so one path handles both insert and update.
 * Public write entry points take m_oLockObject and hand off to overloads that accept an open
 * connection, so callers can run several writes on one connection. Filtering rules are computed
 * once per rule type and client and then kept in m_oDataAccessCache under m_oCacheLockObject.
 */
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        /// <summary>
        /// Loads one template by its integer key. When no row matches, the result is the freshly
        /// constructed clsTemplate with whatever defaults that class sets, not null, so callers
        /// must inspect its fields to tell a miss from a hit.
        /// </summary>
        public ZALDETIA.CommonLibrary.clsTemplate GetTemplateByID(int ID)
        {
            clsTemplate oTemplate = new clsTemplate();

            DbConnection Connection = GetDBConnection();
            string sSQL = "SELECT * FROM Templates WHERE TemplateID = " + ID.ToString();
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.CommandType = System.Data.CommandType.Text;
            DbDataReader rsOne = cmd.ExecuteReader();

            if (rsOne.Read())
            {
                // TemplateID is cast directly, so the column must be non-null and hold an int.
                // Every other column is checked for DBNull and, when null, leaves the template's
                // default value in place.
                oTemplate.ID = (int)rsOne["TemplateID"];
                if (rsOne["TemplateName"] != System.DBNull.Value)
                    oTemplate.Name = rsOne["TemplateName"].ToString();
                if (rsOne["TemplateDescription"] != System.DBNull.Value)
                    oTemplate.Description = rsOne["TemplateDescription"].ToString();
                if (rsOne["Active"] != System.DBNull.Value)
                    oTemplate.Active = System.Convert.ToBoolean(rsOne["Active"]);
                if (rsOne["QuoteID"] != System.DBNull.Value)
                    oTemplate.QuoteID = (System.Guid)rsOne["QuoteID"];
                if (rsOne["ClientID"] != System.DBNull.Value)
                    oTemplate.ClientID = (System.Guid)rsOne["ClientID"];
            }
            // The reader is closed before the connection is released, so the connection has no
            // open result set when CloseDBConnection receives it.
            rsOne.Close();
            CloseDBConnection(Connection);

            return oTemplate;
        }

        /// <summary>
        /// Public upsert of one template. It takes m_oLockObject, opens its own connection and uses
        /// the private overload. It returns true whenever no exception escapes; unlike
        /// AddTemplates, any database error propagates to the caller. The connection is released by
        /// the using block's Dispose, not by CloseDBConnection.
        /// </summary>
        public bool SaveTemplate(clsTemplate template)
        {
            lock (m_oLockObject)
            {
                using (DbConnection Connection = GetDBConnection())
                {
                    SaveTemplate(template, Connection);
                }
            }
            return true;
        }

        /// <summary>
        /// Returns only the active templates for one client, as a new list that is empty when
        /// nothing matches. Each row is mapped the same way as in GetTemplateByID.
        /// </summary>
        public clsTemplateList GetAllTemplatesForClientID(System.Guid ClientID)
        {
            clsTemplateList oTemplates = new clsTemplateList();

            DbConnection Connection = GetDBConnection();
            // GetGuidSyntax renders the GUID as a literal in the dialect of the configured
            // database type. Active = 1 expects a bit or numeric column.
            string sSQL = "SELECT * FROM Templates WHERE ClientID = " +
                SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + " AND Active = 1";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.CommandType = System.Data.CommandType.Text;
            DbDataReader rsOne = cmd.ExecuteReader();


            while (rsOne.Read())
            {
                clsTemplate oTemplate = new clsTemplate();
                oTemplate.ID = (int)rsOne["TemplateID"];
                if (rsOne["TemplateName"] != System.DBNull.Value)
                    oTemplate.Name = rsOne["TemplateName"].ToString();
                if (rsOne["TemplateDescription"] != System.DBNull.Value)
                    oTemplate.Description = rsOne["TemplateDescription"].ToString();
                if (rsOne["Active"] != System.DBNull.Value)
                    oTemplate.Active = System.Convert.ToBoolean(rsOne["Active"]);
                if (rsOne["QuoteID"] != System.DBNull.Value)
                    oTemplate.QuoteID = (System.Guid)rsOne["QuoteID"];
                if (rsOne["ClientID"] != System.DBNull.Value)
                    oTemplate.ClientID = (System.Guid)rsOne["ClientID"];

                oTemplates.Add(oTemplate);
            }
            rsOne.Close();
            CloseDBConnection(Connection);

            return oTemplates;
        }

        /// <summary>
        /// Returns only the name. The result is an empty string when no row matches, and also when
        /// the column is DBNull, because DBNull.ToString() returns an empty string.
        /// </summary>
        public string GetTemplateNameByID(int ID)
        {
            string sTName = "";

            DbConnection Connection = GetDBConnection();
            string sSQL = "SELECT TemplateName FROM Templates WHERE TemplateID = " + ID.ToString();
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.CommandType = System.Data.CommandType.Text;
            DbDataReader rsOne = cmd.ExecuteReader();

            if (rsOne.Read())
            {
                sTName = rsOne["TemplateName"].ToString();
            }
            rsOne.Close();
            CloseDBConnection(Connection);

            return sTName;
        }

        /// <summary>
        /// Same mapping as GetTemplateByID but keyed by QuoteID. If several templates share a
        /// QuoteID, only the first row the database returns is used.
        /// </summary>
        public ZALDETIA.CommonLibrary.clsTemplate GetTemplateByQuoteID(System.Guid quoteID)
        {
            clsTemplate oTemplate = new clsTemplate();

            DbConnection Connection = GetDBConnection();
            string sSQL = "SELECT * FROM Templates WHERE QuoteID = " +
                SQLHelper.GetGuidSyntax(m_eCenterpointDBType, quoteID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.CommandType = System.Data.CommandType.Text;
            DbDataReader rsOne = cmd.ExecuteReader();

            if (rsOne.Read())
            {
                oTemplate.ID = (int)rsOne["TemplateID"];
                if (rsOne["TemplateName"] != System.DBNull.Value)
                    oTemplate.Name = rsOne["TemplateName"].ToString();
                if (rsOne["TemplateDescription"] != System.DBNull.Value)
                    oTemplate.Description = rsOne["TemplateDescription"].ToString();
                if (rsOne["Active"] != System.DBNull.Value)
                    oTemplate.Active = System.Convert.ToBoolean(rsOne["Active"]);
                if (rsOne["QuoteID"] != System.DBNull.Value)
                    oTemplate.QuoteID = (System.Guid)rsOne["QuoteID"];
                if (rsOne["ClientID"] != System.DBNull.Value)
                    oTemplate.ClientID = (System.Guid)rsOne["ClientID"];
            }
            rsOne.Close();
            CloseDBConnection(Connection);

            return oTemplate;
        }

        /// <summary>
        /// Saves each template in list order on the caller's connection, with no lock of its own.
        /// The first failing save throws, and templates saved before it stay written. The method
        /// returns true only when every save completed.
        /// </summary>
        public bool AddTemplates(clsTemplateList oList, DbConnection Connection)
        {
            foreach (clsTemplate oTemplate in oList)
            {
                SaveTemplate(oTemplate, Connection);
            }
            return true;
        }
        /// <summary>
        /// Upsert through a DataAdapter. It selects the row for template.ID, edits it or creates
        /// one, and lets Update write the change. Example: for ID 42 with no stored row, Rows.Count
        /// is 0, so a new row gets TemplateID 42 and is added, and Update inserts it. If the row
        /// exists, only the five data columns change, and Update writes them as a modification of
        /// that row.
        /// </summary>
        private void SaveTemplate(clsTemplate template, DbConnection Connection)
        {
            string sTable = "SELECT * FROM Templates WHERE TemplateID = " + template.ID.ToString();
            using (DbCommand m_dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sTable, Connection))
            {
                m_dbCommand.CommandType = System.Data.CommandType.Text;
                using (DbDataAdapter m_dataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, m_dbCommand))
                {
                    DBFactory.BuildCommand(this.m_eCenterpointDBType, m_dataAdapter);
                    System.Data.DataSet oDataSet = new System.Data.DataSet();
                    // Fill creates the "Templates" table in the DataSet even when the select
                    // returns no rows, so Tables[0] exists in both branches below.
                    m_dataAdapter.Fill(oDataSet, "Templates");
                    bool bIsNew = false;
                    System.Data.DataRow newRow = null;
                    if (oDataSet.Tables[0].Rows.Count == 0)
                    {
                        newRow = oDataSet.Tables[0].NewRow();
                        bIsNew = true;
                    }
                    else
                    {
                        newRow = oDataSet.Tables[0].Rows[0];
                    }
                    // These columns are assigned on both new and existing rows, so a save always
                    // overwrites the stored name, description, flag and IDs with the object's
                    // current values.
                    newRow["TemplateName"] = template.Name;
                    newRow["TemplateDescription"] = template.Description;
                    newRow["Active"] = template.Active;
                    newRow["QuoteID"] = template.QuoteID;
                    newRow["ClientID"] = template.ClientID;

                    if (bIsNew)
                    {
                        // The key is assigned only to new rows. An existing row already carries
                        // the same TemplateID, because the select matched on it.
                        newRow["TemplateID"] = template.ID;
                        oDataSet.Tables[0].Rows.Add(newRow);
                    }
                    m_dataAdapter.Update(oDataSet, "Templates");
                }
            }
        }
        /// <summary>
        /// Locked batch save on a single connection. Any exception is swallowed and reported as
        /// false, and the connection is closed in finally. Templates saved before the failure
        /// remain in the database.
        /// </summary>
        public bool AddTemplates(clsTemplateList oList)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                bool bSuccess = false;
                try
                {
                    bSuccess = AddTemplates(oList, conn);
                }
                catch
                {
                    bSuccess = false;
                }
                finally
                {
                    CloseDBConnection(conn);
                }
                return bSuccess;
            }
        }

        #region Properties
        /// <summary>
        /// Locks on the options object itself while returning it. Callers receive the shared
        /// instance, so any change they make through it is seen by every user of this data access
        /// object.
        /// </summary>
        public QuoteCacheOptions QuoteCacheOptions
        {
            get
            {
                lock (m_oCacheOptions)
                {
                    return m_oCacheOptions;
                }
            }
        }

        /// <summary>
        /// Options are applied first, and then two values are overwritten from m_oAppConfig when it
        /// is present. As a result, app configuration wins over the Options argument for those two
        /// settings; doing these steps in the opposite order would let Options override the
        /// configuration.
        /// </summary>
        public void UpdateQuoteCacheOptions(DataCacheOptions Options)
        {
            lock (m_oLockObject)
            {
                m_oCacheOptions.Update(Options);
                if (m_oAppConfig != null)
                {
                    m_oCacheOptions.SaveAndOpenQuoteFromCache = m_oAppConfig.SaveAndOpenQuoteFromTheCache;
                    m_oCacheOptions.DeleteOldCacheLockTimeInHours = m_oAppConfig.DeleteOldCacheLockTimeInHours;
                }
            }
        }
        #endregion
        #region Init()
        /// <summary>
        /// Deletes one quote's folder from the disk cache. A minimal clsQuotation carrying only the
        /// user, machine and quote IDs is built to satisfy the lock API. The result is true only
        /// when the write lock was obtained and no exception occurred; a refused lock or any error
        /// gives false. UnLockQuoteDirectory runs in finally even when the lock was never granted.
        /// </summary>
        private bool DeleteQuoteFromCache(Guid QuoteID)
        {
            bool bSuccess = false;
            PersonalInfoTag tagPersonalInfo;
            tagPersonalInfo.gUserID = gUserID;
            tagPersonalInfo.gMachineID = gMachineID;

            clsQuotation oQuotation = new clsQuotation(tagPersonalInfo);
            oQuotation.QuotationID = QuoteID;
            try
            {
                if (this.m_oCacheOptions.LockQuoteDirectoryForWriting(oQuotation))
                {
                    // The folder is CacheDirectory followed by the quote GUID and "-D\".
                    // CacheDirectory must therefore end with a separator. For example, "C:\Cache\"
                    // with GUID g gives "C:\Cache\g-D\".
                    string sQuoteCacheDirectory = this.m_oCacheOptions.CacheDirectory + QuoteID.ToString() + "-D\\";

                    if (Directory.Exists(sQuoteCacheDirectory))
                    {
                        // The boolean from DeleteDirectory is not consulted. bSuccess depends only
                        // on the lock and on no exception being thrown.
                        DeleteDirectory(sQuoteCacheDirectory);
                    }
                    // This message is also logged when the folder did not exist and nothing was
                    // removed.
                    this.m_oCacheOptions.Log.PostMessage("The cache data for quote " + QuoteID.ToString() + " has been deleted.");
                    bSuccess = true;
                }
            }
            catch (Exception oExp)
            {
                this.m_oCacheOptions.Log.PostMessage("There was an error deleting data from the cache for quote " + QuoteID.ToString() + ".");
                this.m_oCacheOptions.Log.PostMessage(oExp);
                bSuccess = false;
            }
            finally
            {
                this.m_oCacheOptions.UnLockQuoteDirectory(oQuotation, CacheLockFileType.FileLock);
            }

            return bSuccess;
        }

        /// <summary>
        /// DeleteDirectory and DeleteFile forward to the cache options object, so the cache's own
        /// deletion rules apply to all file removal here.
        /// </summary>
        private bool DeleteDirectory(string FullFilePath)
        {
            return this.m_oCacheOptions.DeleteDirectory(FullFilePath);
        }
        private bool DeleteFile(FileInfo file)
        {
            return this.m_oCacheOptions.DeleteFile(file);
        }
        #endregion
        #region "Brand & Version Filtering Functions"
        /// <summary>
        /// Reduces the client list to an array of ClientIDs and delegates. When the client list is
        /// null or empty, nothing is written at all, not even the rules in oList, and the method
        /// returns true.
        /// </summary>
        public bool AddBrandVersionFilteringRules(BrandVersionFilteringRuleList oList, ClientsList oClientList, DbConnection Connection)
        {
            Guid[] arClientIDs = null;
            if (oClientList != null && oClientList.Count > 0)
            {
                arClientIDs = new Guid[oClientList.Count];
                for (int iIndex = 0; iIndex < oClientList.Count; iIndex++)
                {
                    arClientIDs[iIndex] = oClientList[iIndex].ClientID;
                }

                return AddBrandVersionFilteringRules(oList, arClientIDs, Connection);
            }
            else
            {
                return true;
            }
        }
        /// <summary>
        /// Locked entry point that uses one connection. Any exception becomes false, and the
        /// connection is closed in finally.
        /// </summary>
        public bool AddBrandVersionFilteringRules(BrandVersionFilteringRuleList oList, ClientsList oClientList)
        {
            lock (m_oLockObject)
            {
                System.Data.Common.DbConnection conn = GetDBConnection();
                bool bSuccess = false;
                try
                {
                    bSuccess = AddBrandVersionFilteringRules(oList, oClientList, conn);
                }
                catch
                {
                    bSuccess = false;
                }
                finally
                {
                    CloseDBConnection(conn);
                }
                return bSuccess;
            }
        }
        /// <summary>
        /// Synchronises the rule tables in three steps. First, when client IDs are given, it clears
        /// every AllClients rule and every client or grouping link that touches those clients.
        /// Second, it upserts each rule in oList and re-inserts that rule's client links. Third, it
        /// deletes non-AllClients rules that are left with no link. Grouping links removed in step
        /// one are not recreated here, so a rule whose only links were groupings is removed by step
        /// three. When Connection is null, a connection is obtained here.
        /// </summary>
        private bool AddBrandVersionFilteringRules(BrandVersionFilteringRuleList oList, Guid[] arClientIDs, DbConnection Connection)
        {
            DbConnection conn = Connection;
            if (conn == null)
                conn = GetDBConnection();
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType);
            cmd.Connection = conn;

            DataSet oDataSet;
            DataTable m_TableProperties;
            DataRow drow;

            if (arClientIDs != null && arClientIDs.Length > 0)
            {
                using (DbCommand cmDelete = DBFactory.GetCommand(m_eCenterpointDBType))
                {
                    cmDelete.Connection = conn;

                    StringBuilder sb = new StringBuilder();
                    foreach (Guid id in arClientIDs)
                        sb.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, id) + ",");
                    string sClients = sb.ToString();
                    // Strips the trailing comma. For example, two IDs give "a,b," and then "a,b".
                    // The Length > 0 guard ensures there is always at least one comma to remove.
                    sClients = sClients.Remove(sClients.LastIndexOf(","));

                    cmDelete.CommandType = System.Data.CommandType.Text;
                    // AllClients rules are deleted whatever clients are listed. Only those present
                    // in oList come back through the upsert loop below.
                    cmDelete.CommandText = "DELETE FROM BrandVersionFilteringRules WHERE AllClients = 1";
                    cmDelete.ExecuteNonQuery();

                    cmDelete.CommandText = "DELETE FROM BrandVersionFilteringRulesToClients WHERE ClientID IN (" + sClients + ")";
                    cmDelete.ExecuteNonQuery();

                    // Grouping links are removed for every grouping that contains any listed
                    // client, even if that grouping also contains clients that are not listed.
                    cmDelete.CommandText = @" DELETE FROM BrandVersionFilteringRulesToClientGroupings WHERE ClientGroupingID IN 
                                           (SELECT DISTINCT(ClientGroupingID) FROM ClientsToClientGroupings WHERE ClientID IN (" + sClients + "))";

                    cmDelete.ExecuteNonQuery();
                }
            }

            // The same cmd object is reused for each rule; only its text changes before a new
            // adapter is built on it.
            foreach (BrandVersionFilteringRule oRule in oList)
            {
                cmd.CommandText = "SELECT * FROM BrandVersionFilteringRules WHERE RuleID = " + oRule.RuleID;
                cmd.CommandType = System.Data.CommandType.Text;
                using (DbDataAdapter m_dataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    DBFactory.BuildCommand(this.m_eCenterpointDBType, m_dataAdapter);
                    oDataSet = new System.Data.DataSet();
                    m_dataAdapter.Fill(oDataSet, "BrandVersionFilteringRules");
                    m_TableProperties = oDataSet.Tables[0];
                    DataRow drSave;
                    bool bIsNew = false;
                    if (m_TableProperties.Rows.Count == 0)
                    {
                        drSave = m_TableProperties.NewRow();
                        bIsNew = true;
                    }
                    else
                    {
                        drSave = oDataSet.Tables[0].Rows[0];
                    }

                    drSave["BrandId"] = oRule.BrandID;
                    drSave["BrandVersion"] = oRule.BrandVersion;
                    drSave["RuleType"] = (int)oRule.RuleType;
                    // Dates are stored without their time part. DateTime.MaxValue means "no end"
                    // and is saved as NULL, which the read query treats as open-ended.
                    drSave["StartDate"] = oRule.StartDate.Date;
                    if (oRule.EndDate != DateTime.MaxValue)
                        drSave["EndDate"] = oRule.EndDate.Date;
                    else
                        drSave["EndDate"] = System.DBNull.Value;
                    drSave["AllClients"] = oRule.AllClients;
                    if (bIsNew)
                    {
                        // RuleID is set only on new rows. Existing rows were matched by that same
                        // RuleID in the select.
                        drSave["RuleID"] = oRule.RuleID;
                        m_TableProperties.Rows.Add(drSave);
                    }

                    m_dataAdapter.Update(oDataSet, "BrandVersionFilteringRules");
                }
                //re-create all new rules for clients
                if (oRule.ClientIDs != null && oRule.ClientIDs.Count > 0)
                {
                    // WHERE 1=0 fills an empty table that still carries the schema. New link rows
                    // can then be added and inserted by Update without loading the existing links.
                    cmd.CommandText = "SELECT * FROM BrandVersionFilteringRulesToClients WHERE 1=0";
                    using (DbDataAdapter m_dataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                    {
                        DBFactory.BuildCommand(this.m_eCenterpointDBType, m_dataAdapter);
                        oDataSet = new System.Data.DataSet();
                        m_dataAdapter.Fill(oDataSet, "BrandVersionFilteringRulesToClients");
                        m_TableProperties = oDataSet.Tables[0];
                        // Each ClientID in the rule becomes one link row, so the link count equals
                        // ClientIDs.Count.
                        foreach (Guid id in oRule.ClientIDs)
                        {
                            drow = m_TableProperties.NewRow();
                            drow["ClientID"] = id;
                            drow["RuleID"] = oRule.RuleID;
                            m_TableProperties.Rows.Add(drow);
                        }

                        m_dataAdapter.Update(oDataSet, "BrandVersionFilteringRulesToClients");
                    }
                }
            }

            using (DbCommand cmDelete = DBFactory.GetCommand(m_eCenterpointDBType))
            {
                cmDelete.Connection = conn;

                // Final cleanup runs after all upserts. It removes a rule only if it is not
                // AllClients and has no client link and no grouping link. Running it earlier would
                // delete rules whose links had not yet been re-inserted.
                string sDelete = @"DELETE FROM BrandVersionFilteringRules
                              WHERE (AllClients <> 1) AND (NOT EXISTS
                             (SELECT * FROM BrandVersionFilteringRulesToClientGroupings AS BVG
                              WHERE        (BrandVersionFilteringRules.RuleID = RuleID))) 
                              AND (NOT EXISTS (SELECT * FROM BrandVersionFilteringRulesToClients AS BVC
                              WHERE (BrandVersionFilteringRules.RuleID = RuleID)))";

                cmDelete.CommandType = System.Data.CommandType.Text;
                cmDelete.CommandText = sDelete;
                cmDelete.ExecuteNonQuery();
            }
            return true;
        }
        /// <summary>
        /// Returns at most one filtering rule per brand for a client and rule type, evaluated
        /// against today's date. A cached list is returned when present; otherwise the list is
        /// built from the database and then cached. The result is a new, possibly empty list when
        /// no rule applies.
        /// </summary>
        public VersionFilterRuleList GetBrandVersionFilteringRules(Guid ClientID, VersionType RuleType)
        {
            VersionFilterRuleList oListRules = new VersionFilterRuleList();

            if (m_oDataAccessCache != null && m_oDataAccessCache.BrandVersionFilterRules.ContainsKey(RuleType) &&
                m_oDataAccessCache.BrandVersionFilterRules[RuleType].ContainsKey(ClientID))
            {
                oListRules = m_oDataAccessCache.BrandVersionFilterRules[RuleType][ClientID];
            }
            else
            {
                DbConnection conn = GetDBConnection();

                // In VendorMode, the database work holds m_oLockObject. The flag is read again in
                // finally, so Enter and Exit stay paired only while VendorMode keeps the same
                // value for the whole call.
                if (VendorMode)
                    System.Threading.Monitor.Enter(m_oLockObject);

                try
                {
                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType))
                    {
                        cmd.Connection = conn;
                        cmd.CommandType = System.Data.CommandType.Text;
                        Guid ConfiguratorID = Guid.Empty;
                        // A configurator ID is needed only for PK rules. For other types it stays
                        // Guid.Empty and is never sent as a parameter.
                        if (RuleType == VersionType.PK)
                            ConfiguratorID = GetConfiguratorID(ConfiguratorTypes.Catalog, conn);
                        //Order of results is important otherwise we will not be able to optimize the querying of DLL, account for this on the query and code below
                        string sQuery;
                        if (RuleType == VersionType.PK)
                        {
                            // PK query. It joins Versions on PKVersion, keeps rule types NULL or
                            // 0, and limits the results to the catalog configurator. A rule
                            // applies if it is AllClients or is linked to the client directly or
                            // through a grouping. It must also be active today, meaning StartDate
                            // is NULL or not after today and EndDate is NULL or not before today.
                            // Grouping keeps one row per brand, version and VersionID, with the
                            // latest StartDate.
                            sQuery = @"SELECT BV.BrandID, BV.BrandVersion, V.VersionID, MAX(BV.StartDate) as StartDate";
                            sQuery += " FROM BrandVersionFilteringRules BV";
                            sQuery += " INNER JOIN Versions V ON BV.BrandVersion = V.PKVersion";
                            sQuery += " WHERE (BV.StartDate is null OR BV.StartDate <= @EffDate) AND (BV.EndDate is null OR BV.EndDate >= @EffDate) AND (" +
                            // First Check - Rules that apply to all clients OR "ClientID" is assigned to a rule OR  "ClientID" is assigned to a "group" in the rule
                            " (AllClients = 1) " +
                            " OR BV.RuleID IN (SELECT BVC.RuleID FROM BrandVersionFilteringRulesToClients BVC WHERE BVC.ClientID = @ClientID) " +

                            " OR BV.RuleID IN (SELECT BVCP.RuleID FROM BrandVersionFilteringRulesToClientGroupings BVCP JOIN ClientsToClientGroupings CCG ON BVCP.ClientGroupingID = CCG.ClientGroupingID WHERE CCG.ClientID = @ClientID)" +

                            " )" + // Last Check - Check RuleType is for DLL or NULL is interpreted as DLL as well, and also check for configurator type as only DLL should apply on a dll query
                            " AND (BV.RuleType IS NULL OR BV.RuleType = 0) AND V.ConfiguratorID = @ConfiguratorID";
                            sQuery += " GROUP BY BV.BrandID, BV.BrandVersion, V.VersionID";
                            // Ordering by BrandVersion descending puts each brand's highest
                            // version first. The selection loop below relies on this to pick the
                            // highest usable version.
                            sQuery += " ORDER BY BrandID, BrandVersion desc";
                            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfiguratorID", ConfiguratorID));
                        }
                        else
                        {
                            // Non-PK query. It keeps only RuleType 1, has no Versions join, and
                            // returns VersionID as NULL, which is never read for this type.
                            sQuery = @"SELECT BV.BrandID, BV.BrandVersion, NULL as VersionID, MAX(BV.StartDate) as StartDate";
                            sQuery += " FROM BrandVersionFilteringRules BV";
                            sQuery += " WHERE (BV.StartDate is null OR BV.StartDate <= @EffDate) AND (BV.EndDate is null OR BV.EndDate >= @EffDate) AND (" +
                            // First Check - Rules that apply to all clients OR "ClientID" is assigned to a rule OR  "ClientID" is assigned to a "group" in the rule
                            " (AllClients = 1) " +
                            " OR BV.RuleID IN (SELECT BVC.RuleID FROM BrandVersionFilteringRulesToClients BVC WHERE BVC.ClientID = @ClientID) " +

                            " OR BV.RuleID IN (SELECT BVCP.RuleID FROM BrandVersionFilteringRulesToClientGroupings BVCP JOIN ClientsToClientGroupings CCG ON BVCP.ClientGroupingID = CCG.ClientGroupingID WHERE CCG.ClientID = @ClientID)" +
                            " ) AND BV.RuleType = 1";

                            sQuery += " GROUP BY BV.BrandID, BV.BrandVersion";
                            sQuery += " ORDER BY BrandID, BrandVersion desc";
                        }

                        cmd.CommandText = sQuery;
                        // DateTime.Today fixes the evaluation date at the moment of the call. The
                        // cached list keeps that day's result for as long as the cache lives.
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@EffDate", DateTime.Today));
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", ClientID));
                        // Rows are grouped by brand. Each brand's list keeps the reader order, so
                        // within a brand the versions run from highest to lowest.
                        Dictionary<int, List<VersionFilterRule>> dictVersionFilterRuleByBrandID = new Dictionary<int, List<VersionFilterRule>>();
                        using (DbDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                VersionFilterRule oFilterRule = new VersionFilterRule();
                                // BrandID and BrandVersion are cast directly, so both columns must
                                // be non-null integers.
                                oFilterRule.BrandID = (int)reader["BrandID"];
                                oFilterRule.BrandVersion = (int)reader["BrandVersion"];
                                if (RuleType == VersionType.PK)
                                    oFilterRule.VersionID = (Guid)reader["VersionID"];
                                if (reader["StartDate"] != System.DBNull.Value)
                                    oFilterRule.StartDate = (DateTime)reader["StartDate"];
                                oFilterRule.RuleType = RuleType;

                                List<VersionFilterRule> listFilterRules;
                                if (!dictVersionFilterRuleByBrandID.TryGetValue(oFilterRule.BrandID, out listFilterRules))
                                {
                                    listFilterRules = new List<VersionFilterRule>();
                                    dictVersionFilterRuleByBrandID.Add(oFilterRule.BrandID, listFilterRules);
                                }

                                listFilterRules.Add(oFilterRule);
                            }
                        }

                        foreach (KeyValuePair<int, List<VersionFilterRule>> oPair in dictVersionFilterRuleByBrandID)
                        {
                            int iBrandID = oPair.Key;
                            // Brands the client cannot access are skipped. For each remaining
                            // brand, the first rule that passes is added and the loop breaks, so
                            // one rule is kept per brand. Example: brand 7 has versions 12, 11 and
                            // 10, and a PK folder exists only for 11. Version 12 fails, 11 is
                            // added, and 10 is never checked. For non-PK types, the first row,
                            // which has the highest version, is always taken.
                            if (HasAccessToBrand(iBrandID, conn))
                            {
                                //Check DLL
                                //At this point we have verified that at least we have one rule valid for each brand.
                                //Let's look now if we have at least one DLL version fo our list to add that brand information for the configurator.
                                List<int> arPKBrands = new List<int>(1) { iBrandID };
                                foreach (VersionFilterRule oFilterRule in oPair.Value)
                                {
                                    ZALDETIA.CommonLibrary.Brands.CPBrandList oBrands;
                                    if (RuleType != VersionType.PK || PKFolderExists(ConfiguratorID, oFilterRule.BrandVersion, arPKBrands, false, out oBrands, false, true, conn))
                                    {
                                        oListRules.Add(oFilterRule);
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    // Presence is checked again under the cache lock, because another thread may
                    // have filled the entry since the first check. When the rule type already
                    // exists, its dictionary is replaced by a new one holding only this client.
                    // Entries cached for other clients under that type are dropped and are rebuilt
                    // on their next call.
                    lock (m_oCacheLockObject)
                    {
                        if (m_oDataAccessCache != null)
                        {
                            if (!(m_oDataAccessCache.BrandVersionFilterRules.ContainsKey(RuleType)
                                    && m_oDataAccessCache.BrandVersionFilterRules[RuleType].ContainsKey(ClientID)))
                            {
                                Dictionary<Guid, VersionFilterRuleList> dicFilterRuleList = new Dictionary<Guid, VersionFilterRuleList>();
                                dicFilterRuleList.Add(ClientID, oListRules);

                                if (m_oDataAccessCache.BrandVersionFilterRules.ContainsKey(RuleType))
                                    m_oDataAccessCache.BrandVersionFilterRules[RuleType] = dicFilterRuleList;
                                else
                                    m_oDataAccessCache.BrandVersionFilterRules.Add(RuleType, dicFilterRuleList);
                            }
                        }
                    }
                }
                finally
                {
                    CloseDBConnection(conn);
                    if (VendorMode)
                        System.Threading.Monitor.Exit(m_oLockObject);
                }
            }
            return oListRules;
        }
        #endregion
        /// <summary>
        /// Returns the IDs of the clients linked to a user, or an empty list when there are none.
        /// GetGuid(0) requires the ClientID column to be a GUID type.
        /// </summary>
        public List<Guid> GetUserClients(Guid userID)
        {
            List<Guid> result = new List<Guid>();
            DbConnection Connection = GetDBConnection();
            string sSQL = "SELECT ClientID FROM userstoClients WHERE userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            DbDataReader rsOne = cmd.ExecuteReader();
            while (rsOne.Read())
            {
                result.Add(rsOne.GetGuid(0));
            }
            rsOne.Close();
            CloseDBConnection(Connection);
            return result;
        }

        /// <summary>
        /// Removes every row from AccessoryManagement on the caller's connection, without taking
        /// any lock itself.
        /// </summary>
        private void DeleteAccessoryManagementList(DbConnection pplusConn)
        {
            string sSql = "DELETE FROM AccessoryManagement";
            DBFactory.GetCommand(m_eCenterpointDBType, sSql, pplusConn).ExecuteNonQuery();
        }

        #region IDataAccess Members
        /// <summary>
        /// Finds the VersionID of a PK version under configurators of the given type. It returns
        /// Guid.Empty when nothing matches and the first row returned when several match. The whole
        /// lookup runs under m_oLockObject.
        /// </summary>
        public Guid GetConfiguratorVersionID(int PKVersion, int ConfiguatorType)
        {
            lock (m_oLockObject)
            {
                Guid guidRtn = Guid.Empty;
                string sSql;
                DbDataReader rsOne;

                DbConnection Connection2 = GetDBConnection();
                sSql = @"SELECT A.VersionID
                              FROM Versions AS A
                              INNER JOIN Configurators AS B ON B.ConfiguratorID = A.ConfiguratorID
                              WHERE A.PKVersion = " + PKVersion.ToString() + " AND B.ConfiguratorType = " + ConfiguatorType.ToString();
                using (DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSql, Connection2))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    rsOne = cmd.ExecuteReader();
                    if (rsOne.Read())
                    {
                        guidRtn = rsOne.GetGuid(0);
                    }
                    rsOne.Close();

                    CloseDBConnection(Connection2);
                }

                return guidRtn;
            }
        }

        /// <summary>
        /// Reports whether the DLL list file exists for a brand. It builds a folder path from the
        /// configurator type, checks that the folder exists, and then checks for the file inside
        /// the brand's subfolder. Types that set no path, such as tagged text, IF material and
        /// option group, return true without touching the disk.
        /// </summary>
        public bool PKBrandHasDLLListFile(Guid ConfiguratorID, int PKVersion, int BrandID)
        {
            bool bExists = false;
            string sPath = string.Empty;

            DbConnection Connection = GetDBConnection();
            string sWorkingPath = GetPKWorkingPath(ConfiguratorID, PKVersion, Connection);

            ConfiguratorTypes conftype = GetConfiguratorType(ConfiguratorID, true, Connection);

            // The connection is released before any filesystem work. GetBrandName later is called
            // without a connection argument.
            CloseDBConnection(Connection);

            switch (conftype)
            {
                case ConfiguratorTypes.Catalog:
                    // Catalog, catalog edition and POP folders add a "pk" plus version suffix.
                    // Example: root R, working path W and version 5 give R\W\pk5. If W is rooted,
                    // Path.Combine returns W and ignores the root.
                    sPath = Path.Combine(this.m_sRootDirectory, sWorkingPath) + "\\pk" + PKVersion.ToString();
                    break;

                case ConfiguratorTypes.CatalogEdition:
                case ConfiguratorTypes.POP:
                    sPath = Path.Combine(this.m_sRootDirectory, sWorkingPath) + "\\pk" + PKVersion.ToString();
                    break;

                case ConfiguratorTypes.PriceFileEdition:
                case ConfiguratorTypes.GroupingEdition:
                case ConfiguratorTypes.AlphaNum:
                case ConfiguratorTypes.RuleEdition:
                    // Price file, grouping, alphanumeric and rule editions use the working folder
                    // itself, with no version suffix.
                    sPath = Path.Combine(this.m_sRootDirectory, sWorkingPath.ToString());
                    break;

                case ConfiguratorTypes.TaggedTextEdition:
                    break;

                case ConfiguratorTypes.IFMaterialEdition:
                    break;

                case ConfiguratorTypes.OptionGroupEdition:
                    break;
            }

            // An empty path counts as existing, which is how the types without a folder end up
            // returning true.
            bExists = (sPath == string.Empty) || new DirectoryInfo(sPath).Exists;

            if (bExists && sPath != string.Empty)
            {
                string BrandName = GetBrandName((int)conftype, PKVersion, BrandID);

                // Example: Catalog, version 5, brand 3 whose name is N gives
                // R\W\pk5\N\PK_DLLList_3.dat.
                FileInfo s = new FileInfo(Path.Combine(sPath, BrandName) + "\\PK_DLLList_" + BrandID.ToString() + ".dat");
                bExists &= s.Exists;
            }
            return bExists;
        }

        /// <summary>
        /// Deletes records no longer linked to anything, on the caller's connection and with no
        /// lock. Discounts go first, then buckets whose discount no longer exists. This order lets
        /// buckets of just-deleted discounts go in the same pass; reversing it would leave them
        /// behind until the next run.
        /// </summary>
        public void ClearOrphanedRecords(DbConnection Connection)
        {
            // This may not be the best place for this function, but I'm not sure how to run deletes 
            // over the web service.
            string sSQL = "delete from discounts where not exists (select discountid from Discounts2Clients where Discounts2Clients.discountid = Discounts.DiscountID) AND NOT EXISTS (SELECT DiscountID FROM PromotionsToDiscounts WHERE PromotionsToDiscounts.DiscountID = Discounts.DiscountID)";
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.ExecuteNonQuery();

            sSQL = "delete from DiscountBuckets where not exists (select discountid from Discounts where Discounts.discountid = DiscountBuckets.DiscountID)";
            cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.ExecuteNonQuery();



            // A NULL alwaysvisible counts as not always visible, so such pay terms are deleted
            // once no client links remain.
            sSQL = "delete from payterms where (alwaysvisible IS NULL OR alwaysvisible <> 1) AND not exists (select PayTermsID from ClientsToPayTerms where ClientsToPayTerms.PayTermsID = PayTerms.PayTermsID)";
            cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.ExecuteNonQuery();



            sSQL = "delete from SalesRep where not exists (select SalesRepID from ClientsToSalesRep where ClientsToSalesRep.SalesRepID = SalesRep.SalesRepID)";
            cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Locked wrapper on a single connection. Unlike the Add methods, exceptions propagate to
        /// the caller, while the connection is still closed in finally.
        /// </summary>
        public void ClearOrphanedRecords()
        {
            lock (m_oLockObject)
            {
                System.Data.Common.DbConnection Connection = GetDBConnection();
                try
                {
                    ClearOrphanedRecords(Connection);

                }
                finally
                {
                    CloseDBConnection(Connection);
                }
            }
        }
        #endregion
        /// <summary>
        /// Finds the folder of this assembly and asks DBFactory for the "centerpoint" provider type
        /// and connect path. It then opens a connection and disposes it immediately, without
        /// running any SQL. Nothing happens when the connect path is blank, and any exception along
        /// the way is swallowed.
        /// </summary>
        public static void OpenAndCloseDB()
        {
            try
            {
                string sFullPath = typeof(clsDataAccess).Assembly.Location;
                string sConnectPath;
                ZALDETIA.CommonLibrary.DataProviderType providerType = DBFactory.GetDataProviderTypeFromDirectory(Path.GetDirectoryName(sFullPath), "centerpoint", out sConnectPath);
                if (!String.IsNullOrWhiteSpace(sConnectPath))
                {
                    using (DbConnection oConnection = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, sConnectPath, DBFactory.GetPassword(providerType, sConnectPath))))
                        oConnection.Open();
                }
            }
            catch
            {
                // Eat the error - we don't really care why we couldn't log into the db for the lock / unlock code. 
            }

        }
    }
}
