/*
 * Reads NFRC rating values and the NFRC question-and-answer groups tied to them from the primary
 * database, and serves several smaller lookups: item master extracts, the dimension and wrapping
 * question groups, shipping branches, deferred conversions and entry-door questions. Q&A groups
 * come either straight from the database or from a RaptorDB store on disk. UseNfrcDiskCache makes
 * that choice once and stores it in m_bUseNfrcDiskCache. Disk access is serialized across
 * processes and user accounts by a named system mutex from CreateGlobalMutex. Cache misses are
 * fetched from the database and then written back under the same mutex. The dimension group,
 * wrapping group and deferred conversion list are loaded once, kept in fields, and the two groups
 * are handed out as clones; the entry-door methods forward to DataAccessStatic with a fresh
 * OnDemandConnection around pplusConn.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.SqlClient;
using System.Security.Permissions;
using System.Data.Common;
using System.Data;
using System.Data.SQLite;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using WeltaRia.Data.Cache;
using System.IO;
using FENMERO.ParadigmSqlRetry;
using System.Security;
using System.Threading;
using RaptorDB;
using System.Security.Cryptography;
using System.Security.AccessControl;
using System.Security.Principal;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.TerminalServer;

namespace WeltaRia.Data
{
    public partial class LocalDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        #region Private Members

        /// <summary>
        /// Stays null until UseNfrcDiskCache first runs and then holds its answer for the life of
        /// this object, so configuration or session changes after the first call are not picked up.
        /// </summary>
        private bool? m_bUseNfrcDiskCache;

        #endregion

        /// <summary>
        /// Returns the NFRC values that fit the window's five IDs, keyed by GroupID. In each row a
        /// column either equals the window's ID or is NULL, which acts as a wildcard. Rows are
        /// sorted most specific first and only the first row seen for each GroupID is kept.
        /// Example: group 7 has one row with only SeriesID=3 set and one row with every ID NULL.
        /// For a window in series 3 both rows match, the first scores 1 and the second 0, so the
        /// series-specific values are kept.
        /// </summary>
        private NFRCValueList GetNFRCValuesFromDatabase(NFRCWindow SourceWindow)
        {
            NFRCValueList valueList = new NFRCValueList();

            // Create the SQL string to be run against the database. The SQL string differs based
            // on the number of columns in the database.
            string sql;
            // The two SQL texts differ only in how they score non-NULL columns: CASE WHEN for
            // SQLite and IIf for the other provider. Both carry the placeholders {0}, {1} and {2},
            // which are filled according to the schema version below.
            if (m_ProviderType == ZALDETIA.CommonLibrary.DataProviderType.SQLite)
            {
                sql = "SELECT [GroupID]\r\n" +
                      "                                  ,[UFactor]\r\n" +
                      "                                  ,[CR]\r\n" +
                      "                                  ,[SHGC]\r\n" +
                      "                                  ,[VT]\r\n" +
                      "                                  ,[AL]\r\n" +
                      "                                  {0}\r\n" +
                      "                                  {1} " +
                      "FROM [NFRCValues]\r\n\r\n" +
                      "                            WHERE ([SeriesID]               = @SID   OR [SeriesID]               IS NULL) AND\r\n" +
                      "                                  ([ProductTypeID]          = @PTID  OR [ProductTypeID]          IS NULL) AND\r\n" +
                      "                                  ([ShapeID]                = @SHID  OR [ShapeID]                IS NULL) AND\r\n" +
                      "                                  ([BaseProductTypeID]      = @BPTID OR [BaseProductTypeID]      IS NULL) AND\r\n" +
                      "                                  ([ProductConfigurationID] = @PCID  OR [ProductConfigurationID] IS NULL)\r\n       \r\n" +
                      "                            ORDER BY ((CASE WHEN [SeriesID]               IS NOT NULL THEN 1 ELSE 0 END) +\r\n" +
                      "                                      (CASE WHEN [ProductTypeID]          IS NOT NULL THEN 1 ELSE 0 END) +\r\n" +
                      "                                      (CASE WHEN [ShapeID]\t\t\t\t  IS NOT NULL THEN 1 ELSE 0 END) + \r\n" +
                      "                                      (CASE WHEN [BaseProductTypeID]\t  IS NOT NULL THEN 1 ELSE 0 END) + \r\n" +
                      "                                      (CASE WHEN [ProductConfigurationID] IS NOT NULL THEN 1 ELSE 0 END)) DESC\r\n" +
                      "                                    {2}\r\n" +
                      "                                    ,[SeriesID] DESC\r\n" +
                      "                                    ,[ProductTypeID] DESC\r\n" +
                      "                                    ,[ShapeID] DESC\r\n" +
                      "                                    ,[BaseProductTypeID] DESC\r\n" +
                      "                                    ,[ProductConfigurationID] DESC";
            }
            else
            {
                sql = "SELECT [GroupID]\r\n" +
                      "                                      ,[UFactor]\r\n" +
                      "                                      ,[CR]\r\n" +
                      "                                      ,[SHGC]\r\n" +
                      "                                      ,[VT]\r\n" +
                      "                                      ,[AL]\r\n" +
                      "                                      {0}\r\n" +
                      "                                      {1} " +
                      "FROM [NFRCValues]\r\n\r\n" +
                      "                                WHERE ([SeriesID]               = @SID   OR [SeriesID]               IS NULL) AND\r\n" +
                      "                                      ([ProductTypeID]          = @PTID  OR [ProductTypeID]          IS NULL) AND\r\n" +
                      "                                      ([ShapeID]                = @SHID  OR [ShapeID]                IS NULL) AND\r\n" +
                      "                                      ([BaseProductTypeID]      = @BPTID OR [BaseProductTypeID]      IS NULL) AND\r\n" +
                      "                                      ([ProductConfigurationID] = @PCID  OR [ProductConfigurationID] IS NULL)\r\n           \r\n" +
                      "                                ORDER BY (IIf([SeriesID]               IS NOT NULL, 1, 0) +\r\n" +
                      "                                          IIf([ProductTypeID]          IS NOT NULL, 1, 0) +\r\n" +
                      "                                          IIf([ShapeID]                IS NOT NULL, 1, 0) +\r\n" +
                      "                                          IIf([BaseProductTypeID]      IS NOT NULL, 1, 0) +\r\n" +
                      "                                          IIf([ProductConfigurationID] IS NOT NULL, 1, 0)) DESC\r\n" +
                      "                                        {2}\r\n" +
                      "                                        ,[SeriesID] DESC\r\n" +
                      "                                        ,[ProductTypeID] DESC\r\n" +
                      "                                        ,[ShapeID] DESC\r\n" +
                      "                                        ,[BaseProductTypeID] DESC\r\n" +
                      "                                        ,[ProductConfigurationID] DESC";
            }

            // {0} adds the ExtraFields column, {1} adds CPD and a QACount subquery, and {2} adds
            // an extra sort key. The selected columns are GroupID, UFactor, CR, SHGC, VT, AL,
            // ExtraFields, CPD and QACount, so ",9 DESC" sorts by QACount. Among rows that are
            // equally specific, the one whose group has more Q&A rows comes first.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.CPDInNFRCValues)
            {
                // New database field "CPD" added to the SQL string and
                // new clause added to query for # of Q&As that apply
                // used to determine if this NFRC applies
                string replace2 = ",[CPD],(SELECT count(*) FROM [NFRCGroupsToQandA] WHERE [NFRCValues].GroupID = [NFRCGroupsToQandA].GroupID) AS [QACount]";
                sql = string.Format(sql, ",[ExtraFields]", replace2, ",9 DESC");
            }
            else if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFieldsInNFRCValues)
            {
                // New database field added to the SQL string.
                sql = string.Format(sql, ",[ExtraFields]", string.Empty, string.Empty);
            }
            else
            {
                // Format still has to run on older schemas so that the literal {0}, {1} and {2}
                // markers are removed from the SQL before it is sent.
                sql = string.Format(sql, string.Empty, string.Empty, string.Empty);
            }

            // The window IDs are bound as parameters rather than placed in the SQL text. Each
            // WHERE clause compares against its parameter and also accepts NULL.
            using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
            {
                cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@SID", SourceWindow.SeriesID));
                cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PTID", SourceWindow.ProductTypeID));
                cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@SHID", SourceWindow.ShapeID));
                cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@BPTID", SourceWindow.BaseProductTypeID));
                cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PCID", SourceWindow.ProductConfigurationID));
                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    // The query's ORDER BY puts the most specific row for each group first. The
                    // ContainsKey check below therefore keeps that row and drops every later row
                    // for the same GroupID.
                    while (reader.Read())
                    {
                        //We dont want to trust the database can order the NFRCValues by our criteria
                        //So we manually discard implementations we have product for already
                        int groupID = Convert.ToInt32(reader["GroupID"]);
                        if (!valueList.ContainsKey(groupID))
                        {
                            //Load the values from the database.
                            float uFactor = -1, coeff = -1, shgc = -1, vis = -1, al = -1;

                            // These stay empty when the schema predates the column or when the
                            // column is NULL.
                            string sExtraFields = string.Empty;
                            string cpd = string.Empty;

                            if (!Convert.IsDBNull(reader["UFactor"]))
                                uFactor = Convert.ToSingle(reader["UFactor"]);

                            if (!Convert.IsDBNull(reader["CR"]))
                                coeff = Convert.ToSingle(reader["CR"]);

                            if (!Convert.IsDBNull(reader["SHGC"]))
                                shgc = Convert.ToSingle(reader["SHGC"]);

                            if (!Convert.IsDBNull(reader["VT"]))
                                vis = Convert.ToSingle(reader["VT"]);

                            if (!Convert.IsDBNull(reader["AL"]))
                                al = Convert.ToSingle(reader["AL"]);

                            // The schema check comes first because on older schemas the
                            // ExtraFields column was not selected, and reading a column that is
                            // not in the result would throw.
                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFieldsInNFRCValues && (!Convert.IsDBNull(reader["ExtraFields"])))
                            {
                                sExtraFields = reader["ExtraFields"].ToString();
                            }

                            // CPD is read only when the schema version added it to the SELECT
                            // through placeholder {1}.
                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.CPDInNFRCValues && (!Convert.IsDBNull(reader["CPD"])))
                            {
                                cpd = reader["CPD"].ToString();
                            }

                            //And finally, create the NFRC value item and store it in the list
                            valueList.Add(groupID,
                                NFRCValue2.Create(groupID,
                                uFactor,
                                coeff,
                                shgc,
                                vis,
                                al,
                                sExtraFields,
                                cpd));
                        }
                    }
                }
            }

            return valueList;
        }

        #region File Based Cache

        /// <summary>
        /// <para>Used for checking whether or not this session should be using the file based
        /// caching mechanism for NFRC data.</para>
        /// <para>This method first checks whether or not the global AppConfig specifies that
        /// the NFRC disk cache is to be used at all. This will happen when either in a terminal
        /// server session with shared read access to the databases, or there's no terminal service.</para>
        /// </summary>
        /// <returns>True if global config AND term server state say to use the disk cache.</returns>
        private bool UseNfrcDiskCache()
        {
            // Computed lazily on the first call. Later calls return the stored value without
            // reading configuration or terminal-session state again.
            if (m_bUseNfrcDiskCache == null)
            {
                bool bUseFileCache = false;
                // If the configuration turns file caching off, the result is false whatever the
                // session type.
                if (this.m_oAppConfig.CacheNFRCDataToFileSystem)
                {
                    if (TerminalServer.IsTerminalSession())
                    {
                        // In a terminal session the disk cache (in the PK database folder) is
                        // used only when the PK databases are shared.
                        if ((this.m_oAppConfig.SharedDatabasesForTerminalServices & SharedDatabasesForTerminalServices.PK) == SharedDatabasesForTerminalServices.PK)
                        {
                            bUseFileCache = true;
                        }
                        else
                        {
                            bUseFileCache = false;
                        }
                    }
                    else
                    {
                        // Outside a terminal session, the configuration flag alone decides.
                        bUseFileCache = true;
                    }
                }
                m_bUseNfrcDiskCache = bUseFileCache;
            }
            return (bool)m_bUseNfrcDiskCache;
        }

        /// <summary>
        /// <para>Generates a mutex that will allow for less restricted access for setting up the NFRC mutex across multiple user accounts.</para>
        /// <para>This should bypass the problem where a user account that isn't an administrator has permissions compounded with "the server
        /// is x64" and causes catastrophic failures with the mutex being impossible to set up with file access permissions where access can be 
        /// granted.</para>
        /// </summary>
        /// <param name="name">Name to give the cross environment mutex</param>
        /// <returns>A cross environment mutex or null if there's no name specified or access has been explicitly denied</returns>
        /// <remarks>
        /// <para>
        /// <a href="http://stackoverflow.com/questions/10400472/maintaining-system-mutex-access-across-different-user-accounts-on-windows-server/12510194#12510194">Stack Overflow: Maintaining system Mutex access across different user accounts on windows server</a>
        /// </para>
        /// </remarks>
        private Mutex CreateGlobalMutex(string name)
        {
            Mutex mutex = null;
            if (!string.IsNullOrEmpty(name))
            {
                // First attempt, try to open the existing mutex (ACL will fail if the Mutex already exists)
                bool bMutexCreated;
                bool bOpenExistingFailed = false;
                bool bPermissionDenied = false;
                try
                {
                    // The first attempt opens the mutex with full control. There are three
                    // outcomes: success, mutex missing (create it), or mutex present but access
                    // refused (repair its permissions).
                    mutex = System.Threading.Mutex.OpenExisting(name, System.Security.AccessControl.MutexRights.FullControl);
                }
                catch (WaitHandleCannotBeOpenedException)
                {
                    // The mutex doesn't exist, do a regular create action and set the mutex
                    bOpenExistingFailed = true;
                }
                catch (UnauthorizedAccessException)
                {
                    // The mutex exists, but the current user doesn't have full control permission
                    bPermissionDenied = true;
                }

                if (bOpenExistingFailed)
                {
                    // WorldSid is the Everyone group. Granting it full control lets processes
                    // under other user accounts open and wait on a mutex that this account
                    // created.
                    SecurityIdentifier securityId = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
                    MutexSecurity mutexSecurity = new MutexSecurity();
                    mutexSecurity.AddAccessRule(new MutexAccessRule(securityId, MutexRights.FullControl, AccessControlType.Allow));

                    // bMutexCreated is false if another process created the mutex between the
                    // failed OpenExisting and this call. In that case the method returns null and
                    // the caller skips the cache for this pass.
                    mutex = new Mutex(false, name, out bMutexCreated, mutexSecurity);
                    if (!bMutexCreated)
                    {
                        mutex = null;
                    }
                }
                else if (bPermissionDenied)
                {
                    try
                    {
                        // This section (when first accessed) will block until such a point that the current user 
                        // is given access to the file mutex
                        mutex = System.Threading.Mutex.OpenExisting(name, System.Security.AccessControl.MutexRights.ReadPermissions
                                                                        | System.Security.AccessControl.MutexRights.ChangePermissions);

                        // Remove our specific deny rules on the mutex
                        MutexSecurity mutexSecurity = mutex.GetAccessControl();
                        MutexAccessRule denyCurrentUser = new MutexAccessRule(Environment.UserDomainName + "\\" + Environment.UserName,
                                                                              MutexRights.Modify | MutexRights.Synchronize, AccessControlType.Deny);
                        mutexSecurity.RemoveAccessRule(denyCurrentUser);

                        // And add full control to everybody
                        SecurityIdentifier securityId = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
                        mutexSecurity.AddAccessRule(new MutexAccessRule(securityId, MutexRights.FullControl, AccessControlType.Allow));
                        // The Everyone full-control rule is added alongside and written back, so
                        // later opens by any account get in on the first attempt.
                        mutex.SetAccessControl(mutexSecurity);

                        // Grab the mutex again, this should avoid any other threads also trying to step in and do the same
                        mutex = System.Threading.Mutex.OpenExisting(name);
                    }
                    catch (UnauthorizedAccessException)
                    {
                        // null tells the caller to skip the disk cache and use the database only.
                        mutex = null;
                    }
                }
            }
            // null is returned when the name is empty, when creation lost a race, or when access
            // could not be obtained. A returned mutex is not yet owned, so the caller must still
            // wait on it.
            return mutex;
        }

        /// <summary>
        /// <para>Builds the NFRC group list, using the NoSQL model of a file based database when enabled.
        /// If no caching can be performed for any reason, the previous version of the method:
        /// <see cref="GetNFRCGroupsFromDatabase(IEnumerable&lt;int&gt;)"/> is invoked and query information directly
        /// from the primary database. If data caching is enabled, then the method first attempts to pull
        /// the data from the RapterDB. Any questions that don't exist in the database are then
        /// extracted from the primary database and pushed back out to the cache directory for 
        /// subsequent retrieval.</para>
        /// </summary>
        /// <param name="GroupIDList">List of NFRC group IDs from the NFRCValues database used to filter returned NFRC Q&A groups</param>
        /// <returns>List of NFRC groups generated from either the cache or database</returns>
        private List<NFRCGroup2> BuildNFRCGroupList(int[] GroupIDList)
        {
            List<NFRCGroup2> groups = null;

            // Returns null, not an empty list, when the schema predates NFRC groups or no ID list
            // is given, so callers must check for null.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.NFRC && GroupIDList != null)
            {
                if (UseNfrcDiskCache())
                {
                    groups = GetNFRCGroupsFromNoSql(GroupIDList);
                }
                else
                {
                    groups = GetNFRCGroupsFromDatabase(GroupIDList);
                }
            }

            return groups;
        }

        /// <summary>
        /// Queries the underlying NFRC file based storage system to retrieve the pre-stored Q&A questions.
        /// For any questions that don't exist in the extract, the primary database is queried and those 
        /// questions are stored internally.
        /// </summary>
        /// <param name="GroupIDList">List of IDs to filter the NFRC Q&A extract with</param>
        /// <returns>List of NFRC Q&A groups</returns>
        private List<NFRCGroup2> GetNFRCGroupsFromNoSql(int[] GroupIDList)
        {
            byte[] serialization;
            // The cache store sits in an NFRC\Groups folder under the PK database path, keyed by
            // integer GroupID.
            string path = Path.Combine(PKMDBPath, @"NFRC\Groups");

            List<NFRCGroup2> groups = new List<NFRCGroup2>(GroupIDList.Length);

            // The set starts with every requested ID, and each cache hit removes its ID. Whatever
            // remains is loaded from the database. A duplicate ID in the array collapses to one
            // set entry, but a cache hit for it is added to groups once per occurrence.
            HashSet<int> unqueriedIDs = new HashSet<int>(GroupIDList);

            using (Mutex mutex = CreateGlobalMutex(NFRC_GROUPS_MUTEX))
            {
                // If no mutex could be obtained or the wait times out, the cache read is skipped
                // entirely and every ID falls through to the database query below.
                if (mutex != null && mutex.WaitOne(NFRC_MUTEX_TIMEOUT))
                {
                    try
                    {
                        using (RaptorDB<int> db = RaptorDB<int>.Open(path))
                        {
                            foreach (int key in GroupIDList)
                            {
                                try
                                {
                                    // Get returns false for a key that is not stored, which leaves
                                    // the ID in unqueriedIDs for the database fetch.
                                    if (db.Get(key, out serialization))
                                    {
                                        groups.Add(new NFRCGroup2() { GroupID = key, QandAs = NFRCQAList.LoadSerialization(serialization) });
                                        unqueriedIDs.Remove(key);
                                    }
                                }
                                catch (Exception exInner)
                                {
                                    try
                                    {
                                        using (StreamWriter writer = new StreamWriter(@"NFRC_GROUPS_LOG.txt", true))
                                        {
                                            writer.WriteLine(@"[{0}] Error retrieving key: {1}", DateTime.Now, key);
                                            writer.WriteLine(exInner.ToString());
                                        }
                                    }
                                    catch { }
                                }
                            }
                        }
                    }
                    finally
                    {
                        // Released in finally because WaitOne succeeded above, so the mutex is
                        // owned here even if the store throws.
                        mutex.ReleaseMutex();
                    }
                }
            }

            // The misses are loaded from the database and appended after the cache hits. An ID
            // with no rows in NFRCGroupsToQandA produces no group, so it is never written to the
            // store and is queried again on every call.
            if (unqueriedIDs.Count > 0)
            {
                groups.AddRange(GetNFRCGroupsFromDatabase(unqueriedIDs));

                // The mutex is taken a second time for the write-back. It was released after the
                // read so that the database query runs without holding it.
                using (Mutex mutex = CreateGlobalMutex(NFRC_GROUPS_MUTEX))
                {
                    if (mutex != null && mutex.WaitOne(NFRC_MUTEX_TIMEOUT))
                    {
                        try
                        {
                            using (RaptorDB<int> db = RaptorDB<int>.Open(path, false, false))
                            {
                                // The write-back loops over every group in the result, including
                                // the ones just read from the cache. Cached entries are therefore
                                // rewritten with the same serialization.
                                foreach (NFRCGroup2 group in groups)
                                {
                                    try
                                    {
                                        // The key is the GroupID and the value is the binary
                                        // serialization of its Q&A list. This is the form that
                                        // LoadSerialization reads back above.
                                        db.Set(group.GroupID, group.QandAs.GetBinarySerialization());
                                    }
                                    catch (Exception exInner)
                                    {
                                        try
                                        {
                                            using (StreamWriter writer = new StreamWriter(@"NFRC_GROUPS_LOG.txt", true))
                                            {
                                                writer.WriteLine(@"[{0}] Error inserting key: {1}", DateTime.Now, group.GroupID);
                                                writer.WriteLine(exInner.ToString());
                                            }
                                        }
                                        catch { }
                                    }
                                }
                                db.Shutdown();
                            }
                        }
                        finally
                        {
                            mutex.ReleaseMutex();
                        }
                    }
                }
            }

            return groups;
        }

        /// <summary>
        /// Extracts the underlying NFRC Q&A group list directly from the primary database.
        /// </summary>
        /// <param name="GroupIDList">IDs to filter by</param>
        /// <returns>a list of NFRC Q&A groups</returns>
        private List<NFRCGroup2> GetNFRCGroupsFromDatabase(IEnumerable<int> GroupIDList)
        {
            List<NFRCGroup2> NFRCGroups = new List<NFRCGroup2>();

            // The capacity is only an initial estimate of two characters per ID. Count()
            // enumerates the sequence once more before the loop below.
            StringBuilder sb = new StringBuilder(GroupIDList.Count() * 2);

            // The IDs are ints, so they are inlined into the IN list as plain digits. Example: IDs
            // 4 and 9 build "4,9," and the trailing comma is trimmed to "4,9".
            foreach (int i in GroupIDList)
            {
                sb.Append(i.ToString() + ",");
            }

            if (sb.Length > 0)
                sb.Remove(sb.Length - 1, 1);

            string sqlCommand = "SELECT [GroupID], \r\n" +
                                "                                       [QuestionGroupBackendName], \r\n" +
                                "                                       [QuestionBackendName], \r\n" +
                                "                                       [AnswerBackendName]\r\n" +
                                "                                FROM [NFRCGroupsToQandA]\r\n" +
                                "                                WHERE [GroupID] IN(" + sb.ToString() + ")\r\n" +
                                "                                ORDER BY [GroupID]";

            // ORDER BY GroupID keeps all rows of one group together. The loop can then start a new
            // group whenever the ID changes instead of looking groups up.
            using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, sqlCommand, pplusConn))
            using (DbDataReader reader = cmd.ExecuteReader())
            {
                // -1 is a sentinel that no real group is expected to use, so the first row always
                // starts a new group.
                int lastGroupID = -1;
                NFRCGroup2 group = null;

                while (reader.Read())
                {
                    int groupID = Convert.ToInt32(reader[0]);

                    // Example: rows for group IDs 4, 4 and 9 create group 4 with two Q&As and
                    // group 9 with one.
                    if (groupID != lastGroupID)
                    {
                        lastGroupID = groupID;
                        group = new NFRCGroup2();
                        group.GroupID = lastGroupID;
                        NFRCGroups.Add(group);
                    }

                    group.QandAs.Add(NFRCQandA2.Create(Convert.ToString(reader[1]),
                        Convert.ToString(reader[2]),
                        Convert.ToString(reader[3])));
                }
            }

            return NFRCGroups;
        }

        #endregion

        #region Provider Varation Navigation

        /// <summary>
        /// Determines if specified PGA applies in this session accounting for entitlements.
        /// </summary>
        /// <param name="productGroupID">PG ID to check</param>
        /// <returns>True if <paramref name="productGroupID"/> is unknown or applies based on entitlements, otherwise FALSE</returns>
        public bool ProductGroupApplies(int productGroupID)
        {
            // A linear scan of the by-name dictionary's values looks for the product group with
            // this ID and stops at the first match.
            List<ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup> PGAs = new List<ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup>(1);

            foreach (var entry in this.ProductGroupsByName.Values)
            {
                if (entry.ID == productGroupID)
                {
                    PGAs.Add(entry);
                    break;
                }
            }

            // An ID that matches no known product group is treated as applying.
            if (PGAs.Count == 0)
                return true;

            // Visibility is decided from the single matching group, the helper's compare date, the
            // client ID and the business segment code.
            return ZALDETIA.CommonLibrary.ProductGroups.clsProductGroupsHelper.AmIVisible(true,
                                                                                     PGAs,
                                                                                     m_oProductGroupHelper.CompareDate,
                                                                                     this.m_gClientID,
                                                                                     this.m_sBizSegmentCode);
        }

        /// <summary>
        /// Gets and sets the pricing version stored in m_ePricingVersion. There is no validation.
        /// </summary>
        public ZALDETIA.CommonLibrary.PricingVersions PricingVersion
        {
            get { return this.m_ePricingVersion; }
            set { this.m_ePricingVersion = value; }
        }

        public int CurrentBrandID
        {
            get { return this.m_iCurrentBrandID; }
        }
        #endregion

        #region Obsolete Mapping Overrides
        /// <summary>
        /// Always returns a new empty list and ignores both arguments.
        /// </summary>
        [System.Obsolete]
        public List<KeyValuePair<int, string>> GetCSDetailInfo(int windowID, int shapeID)
        {
            return new List<KeyValuePair<int, string>>();
        }
        #endregion

        public DBSchemaVersions CurrentSchemaVersion
        {
            get
            {
                return m_eCurrentSchemaVersion;
            }
        }

        #region Methods

        /// <summary>
        /// Retrieves an item master extract.
        /// </summary>
        /// <param name="Code">Unique code for an extract.</param>
        /// <returns>An ItemMasterExtract object if defined. Null otherwise.</returns>
        /// <remarks></remarks>
        public ItemMasterExtract GetItemMasterExtract(string Code)
        {
            // Schemas older than ItemMasterExtracts have no extract tables, so the lookup returns
            // null without querying.
            if (m_eCurrentSchemaVersion < DBSchemaVersions.ItemMasterExtracts)
                return null;

            ItemMasterExtract retVal = null;
            StringBuilder SQL = null;
            // Try to retrieve an item master extract.
            SQL = new StringBuilder();
            // Extract rows are joined to ItemGroupExtracts to pick up the group Name, which fills
            // GroupName.
            SQL.AppendLine("SELECT IME.ID, IME.Code, IME.Cost, IME.LaborCost, IME.OverheadCost, IME.Volume,");
            SQL.AppendLine("IME.Weight, IME.WasteFactor, IME.SpecialOrder, IME.GroupID, IGE.Name");

            // Field1 and Field2 are selected only on schemas that have them. The reader below uses
            // the same version check before touching them.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFields)
            {
                SQL.AppendLine(", IME.Field1, IME.Field2");
            }

            SQL.AppendLine("FROM ItemMasterExtracts AS IME");
            SQL.AppendLine("INNER JOIN ItemGroupExtracts AS IGE ON IME.GroupID = IGE.GroupID");
            SQL.Append("WHERE IME.Code = @Code");

            using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, SQL.ToString(), pplusConn))
            {
                // A null code is sent as DBNull. In SQL, "= NULL" matches no row, so the result is
                // null.
                cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Code", (object)Code ?? DBNull.Value));
                try
                {
                    using (DbDataReader da = cmd.ExecuteReader())
                    {
                        // Only the first matching row is used. The break at the end of the body
                        // stops after one pass.
                        while (da.Read())
                        {
                            retVal = new ItemMasterExtract();
                            retVal.Code = da["Code"].ToString();
                            // Each value is parsed from its string form, so a NULL numeric column
                            // becomes an empty string and throws. The catch below then turns the
                            // whole lookup into null.
                            retVal.Cost = float.Parse(da["Cost"].ToString());
                            retVal.GroupID = int.Parse(da["GroupID"].ToString());
                            retVal.GroupName = da["Name"].ToString();
                            retVal.ID = int.Parse(da["ID"].ToString());
                            retVal.LaborCost = float.Parse(da["LaborCost"].ToString());
                            retVal.OverheadCost = float.Parse(da["OverheadCost"].ToString());
                            // bool.Parse accepts only the text "True" or "False" in any letter
                            // case, so the column's string form must be one of those.
                            retVal.SpecialOrder = bool.Parse(da["SpecialOrder"].ToString());
                            retVal.Volume = float.Parse(da["Volume"].ToString());
                            retVal.WasteFactor = float.Parse(da["WasteFactor"].ToString());
                            retVal.Weight = float.Parse(da["Weight"].ToString());

                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFields)
                            {
                                retVal.ExtraField1 = da["Field1"] != DBNull.Value ? da["Field1"].ToString() : string.Empty;
                                retVal.ExtraField2 = da["Field2"] != DBNull.Value ? da["Field2"].ToString() : string.Empty;
                            }
                            else
                            {
                                retVal.ExtraField1 = string.Empty;
                                retVal.ExtraField2 = string.Empty;
                            }

                            break;
                        }
                    }
                }
                catch { retVal = null; }
            }

            return retVal;
        }

        public DimensionGroup GetWindowDimensionGroup()
        {
            // A clone of the cached group is returned so that callers cannot change the cached
            // copy.
            if (m_oCachedWindowDimensionGroup != null)
                return m_oCachedWindowDimensionGroup.Clone();

            // These defaults are returned when the schema predates WindowDimensionGroups, when the
            // table is empty, or when reading fails.
            DimensionGroup o_DimensionGroup = new DimensionGroup();

            o_DimensionGroup.BackendName = "Dimensions";
            o_DimensionGroup.CurrentState = ExpandedState.Collapsed;
            o_DimensionGroup.DisplayName = "Dimensions";
            o_DimensionGroup.GroupID = 1;

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowDimensionGroups)
            {
                StringBuilder SQL = null;
                SQL = new StringBuilder();
                SQL.Append("select ");

                // The row limit is written in each provider's syntax: TOP 1 for SQL Server and
                // LIMIT 1 for SQLite. Other providers get no limit, and only the first row is
                // read.
                if (m_ProviderType == ZALDETIA.CommonLibrary.DataProviderType.SqlServer)
                {
                    SQL.Append("TOP 1 ");
                }

                SQL.Append("* FROM WindowDimensionGroups");

                if (m_ProviderType == ZALDETIA.CommonLibrary.DataProviderType.SQLite)
                {
                    SQL.Append(" LIMIT 1");
                }

                using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, SQL.ToString(), pplusConn))
                {
                    try
                    {
                        using (DbDataReader da = cmd.ExecuteReader())
                        {
                            if (da.Read())
                            {
                                o_DimensionGroup.GroupID = int.Parse(da["GroupID"].ToString());
                                if (da["DisplayName"] != DBNull.Value)
                                {
                                    // The display name goes through the translator, keyed by the
                                    // WindowDimensionGroups table, the group ID as text and the
                                    // DisplayName column. When the value is NULL, the default
                                    // "Dimensions" is kept.
                                    o_DimensionGroup.DisplayName = DataAccessStatic.Translate(
                                        da["DisplayName"].ToString(),
                                        TranslationTables.WindowDimensionGroups,
                                        o_DimensionGroup.GroupID.ToString(),
                                        "DisplayName",
                                        m_bEnableTranslator,
                                        m_oTranslator);
                                }
                                o_DimensionGroup.BackendName = da["BackendName"].ToString();
                                o_DimensionGroup.GroupOrder = int.Parse(da["GroupOrder"].ToString());
                                o_DimensionGroup.CurrentState = (ExpandedState)Enum.ToObject(typeof(ExpandedState), Convert.ToInt32(da["DefaultExpandedState"]));
                            }
                        }
                    }
                    catch
                    {
                    }
                }
            }

            // The result is cached even when it holds only defaults, so a failed or empty read is
            // not retried for this object.
            m_oCachedWindowDimensionGroup = o_DimensionGroup.Clone();
            return o_DimensionGroup;
        }

        public WrappingQAGroup GetWrappingQAGroup()
        {
            if (m_oCachedWrappingQAGroup != null)
                return m_oCachedWrappingQAGroup.Clone();

            WrappingQAGroup g = new WrappingQAGroup();
            g.BackendName = "WrappingQAGroup";
            g.CurrentState = ExpandedState.Collapsed;
            g.GroupID = 1;

            // Both conditions are evaluated because of the non-short-circuit &. The table is read
            // only for database-driven PK data on a schema with GrilleStandardization.
            if (ePKDataMethod == PKDataMethods.DBDriven & m_eCurrentSchemaVersion >= DBSchemaVersions.GrilleStandardization)
            {
                StringBuilder SQL = null;
                SQL = new StringBuilder();
                SQL.Append("SELECT ");

                if (m_ProviderType == ZALDETIA.CommonLibrary.DataProviderType.SqlServer)
                {
                    SQL.Append("TOP 1 ");
                }

                SQL.Append("* FROM WrappingQAGroups");

                if (m_ProviderType == ZALDETIA.CommonLibrary.DataProviderType.SQLite)
                {
                    SQL.Append(" LIMIT 1");
                }

                using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, SQL.ToString(), pplusConn))
                {
                    try
                    {
                        using (DbDataReader da = cmd.ExecuteReader())
                        {
                            // With TOP 1 or LIMIT 1 this loop runs once. For any other provider
                            // every row is read and the last row's values win.
                            while (da.Read())
                            {
                                if (da["GroupID"] != DBNull.Value)
                                {
                                    g.GroupID = int.Parse(da["GroupID"].ToString());
                                }
                                if (da["DisplayName"] != DBNull.Value)
                                {
                                    g.DisplayName = DataAccessStatic.Translate(Convert.ToString(da["DisplayName"]),
                                                                               TranslationTables.WrappingQAGroups,
                                                                               g.GroupID.ToString(),
                                                                               "DisplayName",
                                                                               this.m_bEnableTranslator, m_oTranslator);
                                }
                                g.BackendName = Convert.ToString(da["BackendName"]);
                                g.GroupOrder = int.Parse(Convert.ToString(da["GroupOrder"]));
                                // The integer is cast straight to ExpandedState, so a value
                                // outside the enum is kept as is.
                                g.CurrentState = (ExpandedState)Convert.ToInt32(da["DefaultExpandedState"]);
                            }
                        }
                    }
                    catch
                    {
                    }
                }
            }

            // A clone is cached so that the returned group and the cached one are independent.
            // Defaults are cached too, the same as for the dimension group.
            m_oCachedWrappingQAGroup = g.Clone();
            return g;
        }

        public virtual Guid GetShippingBranchID(string branchName)
        {
            // Returns Guid.Empty when there is no local database or the name is null or empty. No
            // lookup is attempted in those cases.
            if (HasLocalCenterPointDB() && branchName != null && branchName.Length > 0)
            {
                return CenterPointLocalDataAccess.GetShippingBranchID(m_sCenterPointDB, branchName);
            }
            return Guid.Empty;
        }

        public virtual string GetShippingBranchName(Guid id)
        {
            if (HasLocalCenterPointDB() && id != Guid.Empty)
            {
                // A null name from the lookup is turned into an empty string, so callers never get
                // null.
                return CenterPointLocalDataAccess.GetShippingBranchName(m_sCenterPointDB, id) ?? string.Empty;
            }
            return string.Empty;
        }

        public bool HasDeferredConversionCompleted(DeferredConversion deferredConversion)
        {
            bool completed = false;

            // Looks up the conversion by the enum's integer value. A conversion with no entry
            // counts as not completed.
            if (GetDeferredConversionData().FirstOrDefault(deferredConversionData => deferredConversionData.ID == (int)deferredConversion) is ZALDETIA.CommonLibrary.DeferredConversionData deferredConversionCompleted)
            {
                completed = deferredConversionCompleted.Completed;
            }

            return completed;
        }

        protected virtual List<ZALDETIA.CommonLibrary.DeferredConversionData> GetDeferredConversionData()
        {
            // Loaded on first use and kept in m_lDeferredConversionData for the life of this
            // object. Without a local database the list is empty, so every conversion reports as
            // not completed.
            if (m_lDeferredConversionData == null)
            {
                if (HasLocalCenterPointDB())
                {
                    m_lDeferredConversionData = CenterPointLocalDataAccess.GetDeferredConversionData(m_sCenterPointDB);
                }
                else
                {
                    m_lDeferredConversionData = new List<CommonLibrary.DeferredConversionData>();
                }
            }

            return m_lDeferredConversionData;
        }

        #region Entry Door Questions

        /// <summary>
        /// Each entry-door call wraps pplusConn in a new OnDemandConnection and casts window to
        /// AWindow. Passing an object of another type throws InvalidCastException, and null is
        /// passed through as a null window.
        /// </summary>
        public List<Question> GetWindowEntryDoorQuestions(System.Object window)
        {
            return DataAccessStatic.GetWindowEntryDoorQuestions(new OnDemandConnection(pplusConn),
                                                                m_ProviderType,
                                                                m_eCurrentSchemaVersion,
                                                                (AWindow)window,
                                                                m_oCache,
                                                                m_oCacheSettings);
        }

        public Dictionary<EntryDoorQuestion, Question> GetEntryDoorQuestions(System.Object window)
        {
            return DataAccessStatic.GetEntryDoorQuestions(new OnDemandConnection(pplusConn),
                                                          m_ProviderType,
                                                          m_eCurrentSchemaVersion,
                                                          (AWindow)window,
                                                          m_oCache,
                                                          m_oCacheSettings);
        }

        /// <summary>
        /// Marked obsolete with error set to true, so any call fails at compile time. The body
        /// forwards a null window to the window-taking overload.
        /// </summary>
        [System.Obsolete("No longer supported without a Window object parameter.", true)]
        public QuestionList GetEntryDoorQuestions(EntryDoorQuestionCategories level)
        {
            return (GetEntryDoorQuestions(null, level));
        }

        [System.Obsolete("No longer supported without a Window object parameter.", true)]
        public QuestionList GetEntryDoorQuestions(EntryDoorQuestionCategories level, bool loadAnswers)
        {
            return (GetEntryDoorQuestions(null, level, loadAnswers));
        }

        /// <summary>
        /// Forwards with loadAnswers set to false.
        /// </summary>
        public WeltaRia.QuestionList GetEntryDoorQuestions(System.Object window, EntryDoorQuestionCategories level)
        {
            return (GetEntryDoorQuestions(window, level, false));
        }

        public WeltaRia.QuestionList GetEntryDoorQuestions(System.Object window, EntryDoorQuestionCategories level, bool loadAnswers)
        {
            return DataAccessStatic.GetEntryDoorQuestions(new OnDemandConnection(pplusConn),
                                                          m_ProviderType,
                                                          m_eCurrentSchemaVersion,
                                                          (AWindow)window,
                                                          level,
                                                          m_oCache,
                                                          m_oCacheSettings);
        }

        /// <summary>
        /// Obsolete as an error, so calls do not compile. The body would pass a null window.
        /// </summary>
        [System.Obsolete("This will cause an exception if used. A Window object must be passed as a parameter", true)]
        public Question GetEntryDoorMainGlassQuestion()
        {
            return GetEntryDoorMainGlassQuestion(null);
        }

        [System.Obsolete("This will cause an exception if used. A Window object must be passed as a parameter", true)]
        public Question GetEntryDoorMainGlassQuestion(bool loadAnswers)
        {
            return GetEntryDoorMainGlassQuestion(null, loadAnswers);
        }

        /// <summary>
        /// Forwards with loadAnswers set to false.
        /// </summary>
        public Question GetEntryDoorMainGlassQuestion(System.Object window)
        {
            return GetEntryDoorMainGlassQuestion(window, false);
        }

        public Question GetEntryDoorMainGlassQuestion(System.Object window, bool loadAnswers)
        {
            return DataAccessStatic.GetEntryDoorMainGlassQuestion(new OnDemandConnection(pplusConn),
                                                                  m_ProviderType,
                                                                  m_eCurrentSchemaVersion,
                                                                  (AWindow)window,
                                                                  m_oCache,
                                                                  m_oCacheSettings);
        }

        /// <summary>
        /// Looks up assignments by question group ID alone, with no window, using the shared cache
        /// and cache settings.
        /// </summary>
        public List<EntryDoorQuestion> GetEntryDoorQuestionAssignments(int groupId)
        {
            return DataAccessStatic.GetEntryDoorQuestionAssignments(new OnDemandConnection(pplusConn),
                                                                    m_ProviderType,
                                                                    m_eCurrentSchemaVersion,
                                                                    groupId,
                                                                    m_oCache,
                                                                    m_oCacheSettings);
        }
        
        #endregion


        #endregion
    }
}
