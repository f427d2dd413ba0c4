/*
 * Reads dealer vendors, promotions, pricing-backend vendor mappings, workflow statuses and groups,
 * environment info and quote attachment files, and builds the current user's security XML for the
 * shared clsDataAccess class. Most methods take m_oLockObject, open a connection with
 * GetDBConnection, run SQL text built from strings, read columns by position and close the
 * connection. Overloads that take a DbConnection use the caller's connection and leave closing it
 * to the caller. m_oDataAccessCache holds active PK vendors, client and ship-address mappings and
 * per-user security strings and documents, and m_oPKVendorClientDAs holds one data access object
 * per PK vendor. C# locks are reentrant, so a locked method can call another method that locks
 * m_oLockObject on the same thread without blocking.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Data;

using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;

using System.Data.Common;
using System.IO;
using Ionic.Zip;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.DealerVendor;

#pragma warning disable CA1416

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        #region Methods

        #region Vendor Methods

        /// <summary>
        /// Gets the DealerVendor list
        /// </summary>
        /// <returns>DealerVendorDefinitionList</returns>
        public DealerVendorDefinitionList GetVendorList()
        {
            // Builds the list of active dealer vendors and fills each one with the current user's
            // stored settings. It runs one extra query per vendor, so N active vendors cost N+1
            // queries on the same connection.
            string sql;

            DbDataReader dr;

            DealerVendorDefinitionList list = new DealerVendorDefinitionList();
            Encryption encrypt = new Encryption();

            // GetAllActiveDealerVendors locks m_oLockObject again; the thread already holds it, so
            // the nested lock enters at once.
            lock (m_oLockObject)
            {
                DbConnection PPlusConn = GetDBConnection();

                //Only get allowed (i.e. NOT blocked) Dealer Vendors
                list = GetAllActiveDealerVendors(PPlusConn);

                //For each Dealer Vendor, read the current user's settings.
                foreach (DealerVendorDefinition item in list)
                {
                    // The five selected columns are read below by index 0 to 4, so their order
                    // here must match those indexes.
                    sql = "Select DealerVendorsToUsers.UserNameEnc, DealerVendorsToUsers.UserPasswordEnc, DealerVendorsToUsers.InstallLocation, DealerVendorsToUsers.EnableCaching, DealerVendorsToUsers.CachePriority ";
                    sql += " FROM DealerVendorsToUsers ";

                    // The vendor ID is an int formatted into the text, and the user is matched on
                    // gUserID; only the first matching row is used.
                    sql += " WHERE DealerVendorsToUsers.DealerVendorID = " + item.ID.ToString()
                     + " and DealerVendorsToUsers.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);

                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, PPlusConn);
                    cmd.CommandType = CommandType.Text;
                    dr = cmd.ExecuteReader();

                    // With no row for this user and vendor, the item keeps its default UserName,
                    // Password, InstallLocation, EnableCaching and CachePriority, and a NULL
                    // column leaves only that property at its default.
                    if (dr.Read())
                    {
                        if (!dr.IsDBNull(0))
                        {
                            // Credentials are stored encrypted and pass through
                            // Encryption.DecryptFromString, so the returned items carry decrypted
                            // values.
                            item.UserName = encrypt.DecryptFromString(dr.GetString(0));
                        }

                        if (!dr.IsDBNull(1))
                        {
                            item.Password = encrypt.DecryptFromString(dr.GetString(1));
                        }

                        if (!dr.IsDBNull(2))
                        {
                            item.InstallLocation = dr.GetString(2);
                        }

                        if (!dr.IsDBNull(3))
                        {
                            // Convert.ToBoolean takes either a boolean or a numeric column value,
                            // e.g. 1 gives true and 0 gives false.
                            item.EnableCaching = Convert.ToBoolean(dr[3]);
                        }

                        if (!dr.IsDBNull(4))
                        {
                            item.CachePriority = dr.GetInt32(4);
                        }
                    }

                    // The reader is closed inside the loop so the next vendor's command can run on
                    // the same connection.
                    dr.Close();
                } //for each Dealer Vendor

                // The connection is closed only after every vendor is read, because
                // GetAllActiveDealerVendors uses it and leaves it open.
                CloseDBConnection(PPlusConn);
            }//lock object

            return list;
        }

        /// <summary>
        /// Gets all the DealerVendor list
        /// </summary>
        /// <returns>DealerVendorDefinitionList</returns>
        public DealerVendorDefinitionList GetAllDealerVendors()
        {
            // Returns every dealer vendor whatever its status, with Status filled, unlike
            // GetAllActiveDealerVendors, which filters by status and leaves Status unset.
            lock (m_oLockObject)
            {
                string selectText;
                DbDataReader dataReader;

                DealerVendorDefinitionList list = new DealerVendorDefinitionList();

                DbConnection pplusConn = GetDBConnection();

                selectText = "SELECT DealerVendors.ID, DealerVendors.Name, DealerVendors.VendorType, DealerVendors.IconComp, DealerVendors.Status ";
                selectText += " FROM DealerVendors ";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, selectText, pplusConn);
                cmd.CommandType = CommandType.Text;
                dataReader = cmd.ExecuteReader();

                while (dataReader.Read())
                {
                    //Create a new DealerVendorDefinition object
                    DealerVendorDefinition item = new DealerVendorDefinition();


                    // ID and Name are read without a NULL check, so each row needs both, or
                    // GetInt32 or GetString throws.
                    item.ID = dataReader.GetInt32(0);
                    item.Name = dataReader.GetString(1);
                    // VendorType, IconComp and Status may be NULL; the matching property then
                    // keeps its default.
                    if (dataReader[2] != DBNull.Value)
                    {
                        item.Type = (DealerVendorType)dataReader.GetInt32(2);
                    }
                    if (dataReader[3] != DBNull.Value)
                    {
                        // IconComp is copied as the raw byte array from the column.
                        item.IconComp = (byte[])dataReader[3];
                    }
                    if (dataReader[4] != DBNull.Value)
                    {
                        item.Status = (DealerVendorStatus)dataReader.GetInt32(4);
                    }

                    list.Add(item);
                }

                dataReader.Close();

                // The reader is already closed, so the connection can be closed before the list is
                // returned.
                CloseDBConnection(pplusConn);
                return list;
            }//lock object
        }

        /// <summary>
        /// Gets all the DealerVendor list
        /// </summary>
        /// <returns>DealerVendorDefinitionList</returns>
        private DealerVendorDefinitionList GetAllActiveDealerVendors(DbConnection pplusConn)
        {
            // Treats a vendor as active when Status is 0 or NULL. It runs on the caller's
            // connection and does not close it, so GetVendorList can reuse that connection for its
            // per-vendor queries.
            lock (m_oLockObject)
            {
                string selectText;
                DbDataReader dataReader;

                DealerVendorDefinitionList list = new DealerVendorDefinitionList();

                selectText = "SELECT DealerVendors.ID, DealerVendors.Name, DealerVendors.VendorType, DealerVendors.IconComp ";
                selectText += " FROM DealerVendors ";
                selectText += " WHERE DealerVendors.Status = 0 OR DealerVendors.Status IS NULL ";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, selectText, pplusConn);
                cmd.CommandType = CommandType.Text;
                dataReader = cmd.ExecuteReader();

                while (dataReader.Read())
                {
                    //Create a new DealerVendorDefinition object
                    DealerVendorDefinition item = new DealerVendorDefinition();


                    item.ID = dataReader.GetInt32(0);
                    item.Name = dataReader.GetString(1);
                    if (dataReader[2] != DBNull.Value)
                    {
                        item.Type = (DealerVendorType)dataReader.GetInt32(2);
                    }
                    if (dataReader[3] != DBNull.Value)
                    {
                        item.IconComp = (byte[])dataReader[3];
                    }

                    list.Add(item);
                }

                dataReader.Close();

                // Status is not selected, so the returned items keep their default Status.
                return list;
            }
        }

        #endregion Vendor Methods

        #region Promotions Methods
        /// <summary>
        /// Loads one promotion by ID. When no row matches, the new Promotion comes back with its
        /// default property values, so callers cannot tell "not found" from the return type alone.
        /// </summary>
        public Promotion GetPromotion(int PromotionID)
        {
            Promotion prom = new Promotion();
            using (DbConnection dbConnection = GetDBConnection())
            {
                // PromotionID is an int, so the formatted text holds only digits and an optional
                // minus sign.
                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT Promotions.* FROM Promotions where Promotions.ID = " + PromotionID.ToString(), dbConnection);
                cmd.CommandType = CommandType.Text;
                using (DbDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        prom.ID = Convert.ToInt32(rdr["ID"]);
                        // DBNull.ToString() returns an empty string, so a NULL Name or Description
                        // becomes "" and never null.
                        prom.Name = rdr["Name"].ToString();
                        // The three dates are cast directly, so a NULL in StartDate, StopDate or
                        // LastUpdated makes the cast throw InvalidCastException.
                        prom.StartDate = (DateTime)rdr["StartDate"];
                        prom.StopDate = (DateTime)rdr["StopDate"];
                        prom.Description = rdr["Description"].ToString();
                        prom.LastUpdated = (DateTime)rdr["LastUpdated"];
                        if (rdr["BackendName"] != DBNull.Value)
                        {
                            prom.BackendName = (string)rdr["BackendName"];
                        }
                        if (rdr["SelectedOnQuoteHeader"] != DBNull.Value)
                        {
                            prom.SelectedOnQuoteHeader = Convert.ToBoolean(rdr["SelectedOnQuoteHeader"]);
                        }
                        if (rdr["Deleted"] != DBNull.Value)
                        {
                            prom.Deleted = Convert.ToBoolean(rdr["Deleted"]);
                        }
                    }
                    // Returning inside the using blocks still disposes the reader and then the
                    // connection.
                    return prom;
                }
            }
        }

        /// <summary>
        /// Returns the promotion name, or an empty string when the ID has no row or the name is
        /// NULL.
        /// </summary>
        public string GetPromotionName(int PromotionID)
        {
            string promotionName = string.Empty;
            using (DbConnection dbConnection = GetDBConnection())
            {
                // The ID is passed as the @ID parameter through DBFactory.GetParameter and is not
                // formatted into the text.
                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "select name from promotions where id = @ID", dbConnection);
                cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ID", PromotionID));
                using (DbDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        if (!rdr.IsDBNull(0))
                            promotionName = rdr.GetString(0);
                    }
                    return promotionName;
                }
            }
        }
        #endregion

        #region PPlus Vendor 

        /// <summary>
        /// Get the List of Active PK Vendor information that uses the Pricing Backend Database.
        /// </summary>
        /// <remarks>TFS Bug 87345</remarks>
        /// <returns></returns>
        public PKVendorList GetActivePKVendors(bool OnlyUsingClientDB)
        {
            // Loads all active PK vendors once into m_oDataAccessCache.ActivePKVendors and, on
            // every call, returns a new list copied from that cache. When OnlyUsingClientDB is
            // true, the copy keeps only the vendors whose UsesClientDatabase is true.
            lock (m_oLockObject)
            {
                // This method never clears the cache, so after the first successful load the
                // database is not queried again here.
                if (m_oDataAccessCache.ActivePKVendors == null)
                {
                    string cmdText;
                    DbDataReader rdr = null;
                    var sResult = new PKVendorList(0);
                    DbConnection conn = null;
                    try
                    {
                        //Create a new connection object to the CenterPoint DB.
                        conn = GetDBConnection();
                        cmdText = "SELECT PKVendors.ID, PKVendors.BackendName, PKVendors.UsesClientDatabase";
                        cmdText += " FROM PKVendors ";
                        // Only VendorStatus = 1 rows are read, which is why every item below is
                        // given PKVendorStatus.Active.
                        cmdText += " WHERE PKVendors.VendorStatus = 1";

                        rdr = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn).ExecuteReader();
                        while (rdr.Read())
                        {
                            PKVendor pKVendor = new PKVendor();
                            pKVendor.ID = rdr.GetInt32(0);
                            pKVendor.BackendName = rdr.GetString(1);
                            pKVendor.VendorStatus = (byte)PKVendorStatus.Active;
                            object oUsesClientDatabase = rdr[2];
                            // RemoteDatabaseName is set to the marker "UsesClientDatabase" when
                            // the column is true, and to null when it is false or NULL; e.g. a
                            // column value of 1 gives the marker, and 0 or NULL gives null.
                            pKVendor.RemoteDatabaseName = (oUsesClientDatabase != DBNull.Value && Convert.ToBoolean(oUsesClientDatabase)
                                ? "UsesClientDatabase" : null);

                            sResult.Add(pKVendor);
                        }
                        // The cache is assigned only after every row is read, so an exception
                        // leaves it null and the next call queries again.
                        m_oDataAccessCache.ActivePKVendors = sResult;
                    }
                    finally
                    {
                        if (rdr != null)
                        {
                            rdr.Dispose();
                        }
                        CloseDBConnection(conn);
                    }
                }

                // make copy of cached list that the caller is free to vary
                PKVendorList results = new PKVendorList();
                // The cached list holds all active vendors unfiltered, so each call can apply a
                // different OnlyUsingClientDB filter to its own copy.
                foreach (var nextPK in m_oDataAccessCache.ActivePKVendors)
                {
                    // add this vendor if we need all or client use
                    if (!OnlyUsingClientDB || nextPK.UsesClientDatabase)
                        results.Add(nextPK);
                }

                return results;
            }
        }

        /// <summary>
        /// Returns the data access object for a PK vendor's local client database, creating and
        /// initializing it on the first request for that vendor ID and reusing it afterwards.
        /// </summary>
        public ZALDETIA.IDataAccess.IDataAccess GetPKVendorDataAccess(PKVendor vendor)
        {
            lock (m_oLockObject)
            {
                // The per-vendor dictionary is created on first use, under the lock.
                if (m_oPKVendorClientDAs == null)
                {
                    m_oPKVendorClientDAs = new Dictionary<int, clsDataAccess>();
                }
                clsDataAccess sResult;
                if (!m_oPKVendorClientDAs.TryGetValue(vendor.ID, out sResult))
                {
                    // Path.Combine returns the second part unchanged when it is a rooted path, so
                    // the file name method may return either a relative name or a full path.
                    string sClientDatabase = Path.Combine(m_sDataBasePath, vendor.GetLocalClientDatabaseFileName(this.m_sDataBasePath));
                    // The new instance gets the alternate-address tax code location, the general
                    // brand filter and this instance's root directory and app config.
                    sResult = new clsDataAccess(ClientTaxCodeLocations.AlternateAddress, m_sRootDirectory, BrandFilterType.General, m_oAppConfig);
                    sResult.Initialize(sClientDatabase, true);
                    // Entries are keyed by vendor ID and never removed here, so each vendor gets
                    // at most one instance for the life of this object.
                    m_oPKVendorClientDAs.Add(vendor.ID, sResult);
                }
                return sResult;
            }
        }

        /// <summary>
        /// Return the list of PKVendor ID/PKVendorClientID pairs for this client
        /// </summary>
        /// <param name="clientID">Paradigm Plus Client ID (CID)</param>
        /// <returns></returns>
        public Dictionary<int, Guid> GetPKVendorClientIDs(Guid clientID)
        {
            // Looks up the PK vendor client GUID for each PK vendor linked to a client, caching
            // the result per client ID in m_oDataAccessCache.ClientToPKVendorClients.
            lock (m_oLockObject)
            {
                Dictionary<int, Guid> sResult;
                // An empty result is cached too, so a client with no mappings is not queried
                // again.
                if (!m_oDataAccessCache.ClientToPKVendorClients.TryGetValue(clientID, out sResult))
                {
                    string cmdText;
                    DbDataReader rdr = null;
                    sResult = new Dictionary<int, Guid>(0);
                    DbConnection conn = null;
                    try
                    {
                        conn = GetDBConnection();

                        cmdText = "SELECT PKVendorID, PKVendorClientID";
                        cmdText += " FROM ClientsToPKVendorClients ";
                        cmdText += " WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);

                        rdr = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn).ExecuteReader();
                        while (rdr.Read())
                        {
                            // Dictionary.Add throws when a PKVendorID repeats for the same client,
                            // and the exception then leaves nothing cached for that client.
                            sResult.Add(rdr.GetInt32(0), rdr.GetGuid(1));
                        }

                        // The cache holds the original dictionary, so only copies are handed to
                        // callers.
                        m_oDataAccessCache.ClientToPKVendorClients.Add(clientID, sResult); // cache complete list
                    }
                    finally
                    {
                        if (rdr != null)
                        {
                            rdr.Dispose();
                        }
                        CloseDBConnection(conn);
                    }
                }
                return new Dictionary<int, Guid>(sResult); // result may have been cached, return copy so caller can modify safely
            }
        }

        /// <summary>
        /// Return the list of PKVendor ID/PKVendorClientID pairs for this Client-Ship-Address (if any)
        /// </summary>
        /// <param name="clientShipID">Paradigm Plus Client Ship ID</param>
        /// <returns></returns>
        public Dictionary<int, Guid> GetPKVendorClientShipIDs(Guid clientShipID)
        {
            // Same pattern as GetPKVendorClientIDs, keyed by client ship address ID and cached in
            // ClientShipToPKVendorClientShips, with empty results cached as well.
            lock (m_oLockObject)
            {
                Dictionary<int, Guid> sResult;
                if (!m_oDataAccessCache.ClientShipToPKVendorClientShips.TryGetValue(clientShipID, out sResult))
                {
                    string cmdText;
                    DbDataReader rdr = null;
                    sResult = new Dictionary<int, Guid>(0);
                    DbConnection conn = null;
                    try
                    {
                        conn = GetDBConnection();

                        cmdText = "SELECT PKVendorID, PKVendorClientShipAddressID";
                        cmdText += " FROM ClientsShipAddressesToPKVendorClientsShipAddresses ";
                        cmdText += " WHERE ClientShipAddressID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientShipID);

                        rdr = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn).ExecuteReader();
                        while (rdr.Read())
                        {
                            // As in the client lookup, a repeated PKVendorID for one ship address
                            // makes Add throw and skips caching.
                            sResult.Add(rdr.GetInt32(0), rdr.GetGuid(1));
                        }

                        m_oDataAccessCache.ClientShipToPKVendorClientShips.Add(clientShipID, sResult); // cache complete list
                    }
                    finally
                    {
                        if (rdr != null)
                        {
                            rdr.Dispose();
                        }
                        CloseDBConnection(conn);
                    }
                }
                return new Dictionary<int, Guid>(sResult); // result may have been cached, return copy so caller can modify safely
            }
        }

        /// <summary>
        /// Returns the ordered list (by IntKey) of PKVendorID/PKCustomerID for the specified userID's company or company ancestor.
        /// GuidKey = pkcustomer (pkvendorclientid)
        /// IntKey = pkvendor (pkvendorid)
        /// </summary>
        /// <param name="userID"></param>
        /// <returns></returns>
        public GuidIntList GetPKVendorClientsForUser(Guid userID)
        {
            // Opens its own connection under the lock and closes it in finally, even though the
            // return happens inside the try.
            lock (m_oLockObject)
            {
                DbConnection conn = null;
                try
                {
                    conn = GetDBConnection();
                    return GetPKVendorClientsForUser(userID, conn);
                }
                finally
                {
                    CloseDBConnection(conn);
                }
            }
        }
        /// <summary>
        /// Runs on the caller's connection without locking or closing it; only the reader is
        /// disposed.
        /// </summary>
        public GuidIntList GetPKVendorClientsForUser(Guid userID, DbConnection pplusConn)
        {
            GuidIntList sResult = new GuidIntList();
            string cmdText;
            DbDataReader rdr = null;
            try
            {
                // The list is not keyed, so one PK vendor can appear more than once with different
                // client IDs. DISTINCT drops identical pairs, e.g. when two clients of the user
                // share the same vendor client ID.
                cmdText = "SELECT DISTINCT ctpvc.PKVendorID, ctpvc.PKVendorClientID";
                cmdText += " FROM ClientsToPKVendorClients ctpvc ";
                cmdText += " WHERE ctpvc.ClientID IN";
                cmdText += " (SELECT utc.ClientID FROM UsersToClients utc WHERE utc.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID) + ")";
                // Rows come back sorted by PK vendor ID, which gives the list its IntKey order.
                cmdText += " ORDER BY ctpvc.PKVendorID";

                rdr = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, pplusConn).ExecuteReader();
                while (rdr.Read())
                {
                    GuidInt gi = new GuidInt();
                    gi.IntKey = rdr.GetInt32(0);
                    gi.GuidKey = rdr.GetGuid(1);
                    sResult.Add(gi);
                }
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Dispose();
                }
            }

            return sResult;
        }

        #endregion
        /// <summary>
        /// Returns workflow statuses of one type, or all of them sorted by name when type is -1;
        /// the filtered query has no ORDER BY, so its row order is whatever the database returns.
        /// </summary>
        public WorkflowStatusList LoadWorkflowStatus(int type)
        {
            lock (m_oLockObject)
            {
                WorkflowStatusList wfs = new WorkflowStatusList();
                string CurrentUserSecXMLStr = string.Empty;
                string cmdText;
                DbDataReader rdr = null;
                DbConnection conn = GetDBConnection();

                if (type == -1)
                    cmdText = "SELECT * FROM workflowstatuses order by name asc";
                else
                    cmdText = "SELECT * FROM workflowstatuses where type = " + type.ToString();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();
                while (rdr.Read())
                {
                    WorkflowStatus ws = new WorkflowStatus();
                    // SELECT * is read by position, so the table's column order must be ID, name,
                    // type, order. Type and order are stored as text and parsed with int.Parse,
                    // which throws on non-numeric text.
                    ws.StatusID = rdr.GetInt32(0);
                    ws.StatusName = rdr.GetString(1);
                    ws.StatusType = int.Parse(rdr.GetString(2));
                    ws.StatusOrder = int.Parse(rdr.GetString(3));
                    wfs.Add(ws);
                }
                rdr.Close();
                CloseDBConnection(conn);

                return wfs;
            }
        }
        /// <summary>
        /// Appends the workflow groups, sorted by name, to the caller's list without clearing it,
        /// so calling it twice with the same list duplicates entries.
        /// </summary>
        public void LoadWorkflowGroup(WorkflowGrpList wgl)
        {
            lock (m_oLockObject)
            {
                string CurrentUserSecXMLStr = string.Empty;
                string cmdText;
                DbDataReader rdr = null;
                DbConnection conn = GetDBConnection();

                cmdText = "SELECT * FROM workflowgroup order by name asc";

#pragma warning restore CA1416

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();
                while (rdr.Read())
                {
                    WorkflowGrp wg = new WorkflowGrp();
                    // Columns are read by position from SELECT *: an int ID, then the name and the
                    // security text, neither of which may be NULL.
                    wg.GroupID = rdr.GetInt32(0);
                    wg.GroupName = rdr.GetString(1);
                    wg.GroupSecurity = rdr.GetString(2);

                    wgl.Add(wg);
                }
                rdr.Close();
                CloseDBConnection(conn);
            }
        }


        /// <summary>
        /// Reads the environment GUID into ParadigmGuid without taking m_oLockObject.
        /// </summary>
        public void LoadEnvironmentInfo(ref Guid ParadigmGuid)
        {
            string CurrentUserSecXMLStr = string.Empty;
            string cmdText;
            DbDataReader rdr = null;

            DbConnection conn = GetDBConnection();

            cmdText = "SELECT ParadigmID FROM EnvironmentInfo";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn);
            cmd.CommandType = CommandType.Text;
            rdr = cmd.ExecuteReader();
            // Only the first row is read; with no row, ParadigmGuid keeps the value the caller
            // passed in.
            if (rdr.Read())
            {
                ParadigmGuid = rdr.GetGuid(0);
            }
            rdr.Close();
            CloseDBConnection(conn);
        }

        /// <summary>
        /// Returns the bytes of a stored quote attachment, or null when the file is found neither
        /// under msSavePath nor under the cache directory.
        /// </summary>
        public byte[] FillQuoteAttachmentData(Guid attachmentId, Guid quoteId, string attachmentHashCode)
        {
            string fileUniqueIdentifier = string.Empty;
            // Paths are built by plain concatenation, so msSavePath and CacheDirectory must end
            // with a separator. E.g. quote Q, attachment A and hash H give base +
            // "Q-D\Attachments\A-H".
            string fileName = attachmentId.ToString() + "-" + attachmentHashCode;
            string fileDir = "Attachments\\";
            string fileSubDir = quoteId.ToString() + "-D\\";

            string filePath = msSavePath;
            if (Directory.Exists(filePath + fileSubDir + fileDir) && File.Exists(filePath + fileSubDir + fileDir + fileName))
            {
                fileUniqueIdentifier = filePath + fileSubDir + fileDir + fileName;
            }

            //Then look in the cache directory
            if (string.IsNullOrEmpty(fileUniqueIdentifier) && !string.IsNullOrEmpty(m_oCacheOptions.CacheDirectory))
            {
                // Reached only when the save path lacks the file and a cache directory is
                // configured; the same relative layout is used under it.
                filePath = m_oCacheOptions.CacheDirectory;
                if (Directory.Exists(filePath + fileSubDir + fileDir) && File.Exists(filePath + fileSubDir + fileDir + fileName))
                {
                    fileUniqueIdentifier = filePath + fileSubDir + fileDir + fileName;
                }
            }

            //read the attachment from the file
            if (!string.IsNullOrEmpty(fileUniqueIdentifier))
            {
                // The whole file is read into memory in one call.
                return File.ReadAllBytes(fileUniqueIdentifier);
            }


            return null;
        }

        /// <summary>
        /// Lists the attachment ID and hash encoded in each file name in the quote's attachment
        /// folder under msSavePath only; the cache directory is not searched. A missing folder
        /// gives an empty list.
        /// </summary>
        public AttachmentHashCodeList GetHashCodesForAttachments(Guid QuoteID)
        {
            AttachmentHashCodeList atl = new AttachmentHashCodeList();
            string fileDir = "Attachments\\";
            string fileSubDir = QuoteID.ToString() + "-D\\";

            string filePath = msSavePath;
            if (Directory.Exists(filePath + fileSubDir + fileDir))
            {
                DirectoryInfo di = new DirectoryInfo(filePath + fileSubDir + fileDir);

                foreach (FileInfo fi in di.GetFiles())
                {
                    //Get the Guid and SHA1 Hash;
                    string fullname = string.Empty;
                    Guid attachmentID = new Guid();
                    string attHash = string.Empty;
                    bool bMethSucceed = true;
                    try
                    {
                        fullname = fi.Name;
                        // The split is at the last hyphen because the GUID text has hyphens of its
                        // own; e.g. "{guid}-abc" gives that GUID and the hash "abc". A name
                        // without a hyphen makes LastIndexOf return -1 and Substring throw.
                        attachmentID = new Guid(fullname.Substring(0, fullname.LastIndexOf("-")));
                        attHash = fullname.Substring(fullname.LastIndexOf("-") + 1, fullname.Length - (fullname.LastIndexOf("-") + 1));
                    }
                    catch
                    {
                        bMethSucceed = false;	// ignore files with unexpected name format (we expect [GUID]-[HashCode])
                    }
                    // A name that ends in a hyphen passes with an empty hash, since only the GUID
                    // part can fail.
                    if (bMethSucceed)
                    {
                        //create a AttachmentHashCode and put it in the apporpriate master summary.
                        AttachmentHashCode ah = new AttachmentHashCode();
                        ah.AttachmentID = attachmentID;
                        ah.HashCode = attHash;

                        atl.Add(ah);
                    }
                }
            }

            return atl;
        }

        /// <summary>
        /// Writes the environment GUID on the caller's connection, updating when the table already
        /// has a row and inserting otherwise.
        /// </summary>
        public bool UpdateEnvironmentInfo(Guid ParadigmGuid, DbConnection Connection)
        {
            string CurrentUserSecXMLStr = string.Empty;
            string cmdText;
            DbDataReader rdr = null;

            cmdText = "SELECT * FROM EnvironmentInfo";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, Connection);
            cmd.CommandType = CommandType.Text;
            rdr = cmd.ExecuteReader();
            bool bFoundRow = false;
            if (rdr.Read())
            {
                //EnvrionmentInfo has a row, update it.
                bFoundRow = true;
            }
            // The reader is closed before the next command runs on the same connection.
            rdr.Close();

            if (bFoundRow)
            {
                // The UPDATE has no WHERE clause, so it sets ParadigmID on every row in the table.
                cmdText = "UPDATE EnvironmentInfo SET ParadigmID = '" + ParadigmGuid.ToString() + "'";
                cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, Connection);
                cmd.CommandType = CommandType.Text;
                cmd.ExecuteNonQuery();
            }
            else
            {
                // insert a new row.
                cmdText = "INSERT INTO EnvironmentInfo (ParadigmID) VALUES ('" + ParadigmGuid.ToString() + "')";
                cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, Connection);
                cmd.CommandType = CommandType.Text;
                cmd.ExecuteNonQuery();
            }

            // Always returns true; a failing command surfaces as an exception, not as false.
            return true;
        }

        /// <summary>
        /// Wraps the connection overload under m_oLockObject with its own connection.
        /// </summary>
        public bool UpdateEnvironmentInfo(Guid ParadigmGuid)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                bool bRetVal = UpdateEnvironmentInfo(ParadigmGuid, conn);

                CloseDBConnection(conn);

                return bRetVal;
            }
        }

        /// <summary>
        /// Returns an empty string for every quote; no lookup is made.
        /// </summary>
        public string GetLockUserName(Guid QuoteID)
        {
            return "";
        }

        public DateTime GetLockTime(Guid QuoteID)
        {
            // Returns DateTime.MinValue for every quote, the same value GetLastUpdateTime uses
            // when it finds nothing.
            return DateTime.MinValue;
        }

        /// <summary>
        /// Returns the quote's LastServerUpdate, or DateTime.MinValue when the quote has no row or
        /// the value is NULL.
        /// </summary>
        public DateTime GetLastUpdateTime(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string cmdText;
                DbDataReader rdr = null;
                DbConnection conn = GetDBConnection();
                DateTime oDT = DateTime.MinValue;

                cmdText = "Select LastServerUpdate from Quotes where QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, conn);
                cmd.CommandType = CommandType.Text;
                rdr = cmd.ExecuteReader();

                // Every row is read and the last non-NULL value wins.
                while (rdr.Read())
                {
                    if (rdr[0] != DBNull.Value)
                    {
                        oDT = rdr.GetDateTime(0);

                    }
                }

                rdr.Close();

                CloseDBConnection(conn);

                return oDT;
            }
        }

        /// <summary>
        /// The using block disposes the connection instead of calling CloseDBConnection.
        /// </summary>
        public string GetUserSecurity()
        {
            using (DbConnection dbConnection = GetDBConnection())
            {
                return GetUserSecurity(dbConnection);
            }
        }

        /// <summary>
        /// Returns the user's effective security XML: the group XML merged with the user XML,
        /// cached per UserID in m_oDataAccessCache.UserSecurity when a cache exists.
        /// </summary>
        public string GetUserSecurity(DbConnection Connection)
        {
            //Check the Cache
            string retVal;
            // The cache is checked before any lock is taken, so a hit costs no lock and no query.
            if (m_oDataAccessCache != null && m_oDataAccessCache.UserSecurity.ContainsKey(UserID))
            {
                retVal = m_oDataAccessCache.UserSecurity[UserID];
            }
            else
            {
                // m_oLockObject is held for the database reads only in VendorMode; otherwise the
                // reads run without it.
                if (VendorMode)
                {
                    System.Threading.Monitor.Enter(m_oLockObject);
                }

                try
                {
                    string userSecurity = GetUserSecurityXML(Connection);
                    string groupSecurity = GetGroupSecurityXML(Connection);
                    // XMLMerger gets the group XML first and the user XML second.
                    XMLMerger sXmlMerger = new XMLMerger(groupSecurity, userSecurity);
                    retVal = sXmlMerger.MergeXML();
                    // m_oCacheLockObject guards the cache write, and the ContainsKey check skips
                    // the Add when a parallel call has already stored a value for this user.
                    lock (m_oCacheLockObject)
                    {
                        if (m_oDataAccessCache != null)
                        {
                            // Cache
                            if (!m_oDataAccessCache.UserSecurity.ContainsKey(UserID))
                            {
                                m_oDataAccessCache.UserSecurity.Add(UserID, retVal);
                            }
                        }
                    }
                }
                finally
                {
                    if (VendorMode)
                    {
                        System.Threading.Monitor.Exit(m_oLockObject);
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// The using block disposes the connection once the document is built.
        /// </summary>
        private XmlDocument GetUserSecurityXmlDocument()
        {
            using (DbConnection dbConnection = GetDBConnection())
            {
                return GetUserSecurityXmlDocument(dbConnection);
            }
        }

        /// <summary>
        /// Builds the merged security XML as an XmlDocument and caches it per UserID in
        /// UserSecurityXmlDocuments.
        /// </summary>
        private XmlDocument GetUserSecurityXmlDocument(DbConnection Connection)
        {
            XmlDocument securityXML = new XmlDocument();

            if (m_oDataAccessCache != null && m_oDataAccessCache.UserSecurityXmlDocuments.ContainsKey(UserID))
            {
                securityXML = m_oDataAccessCache.UserSecurityXmlDocuments[UserID];
            }
            else
            {
                string userSecurity = GetUserSecurity(Connection);
                if (!string.IsNullOrEmpty(userSecurity))
                {
                    // The XML is lowercased before loading, so element names, attribute names and
                    // values in the document are all lower case and lookups must use lower case.
                    securityXML.LoadXml(GetUserSecurity(Connection).ToLower());
                }

                // An empty security string leaves an empty document, and that empty document is
                // cached too.
                if (m_oDataAccessCache != null)
                {
                    if (!m_oDataAccessCache.UserSecurityXmlDocuments.ContainsKey(UserID))
                    {
                        m_oDataAccessCache.UserSecurityXmlDocuments.Add(UserID, securityXML);
                    }
                }
            }

            return securityXML;
        }

        /// <summary>
        /// Builds security for one client by merging group, client and user XML on every call; the
        /// result is not cached.
        /// </summary>
        public string GetUserClientSecurity(Guid ClientID)
        {
            if (VendorMode)
            {
                System.Threading.Monitor.Enter(m_oLockObject);
            }

            string userSecurity;
            string groupSecurity;
            string clientSecurity;
            try
            {
                // All three reads share one connection, which is disposed before merging; the
                // lock, when taken, covers only these reads.
                using (DbConnection dbConnection = GetDBConnection())
                {
                    userSecurity = GetUserSecurityXML(dbConnection);
                    groupSecurity = GetGroupSecurityXML(dbConnection);
                    clientSecurity = GetClientSecurityXML(ClientID, dbConnection);
                }
            }
            finally
            {
                if (VendorMode)
                {
                    System.Threading.Monitor.Exit(m_oLockObject);
                }
            }

            // The group and client XML are merged first, and that result is then merged with the
            // user XML as the second argument.
            XMLMerger clientGroupMerger = new XMLMerger(groupSecurity, clientSecurity);
            XMLMerger clientGroupUserMerger = new XMLMerger(clientGroupMerger.MergeXML(), userSecurity);
            string security = clientGroupUserMerger.MergeXML();
            return security;
        }

        /// <summary>
        /// Returns the security XML of the group that gUserID belongs to. When there is no user, no
        /// group row, a NULL value or an empty string, it returns the empty &lt;ZALDETIASecurity
        /// /&gt; element, so callers always get XML text.
        /// </summary>
        public string GetGroupSecurityXML(DbConnection Connection)
        {
            string cmdText;
            DbDataReader rdr = null;
            string RetVal = "<ZALDETIASecurity />";

            cmdText = "Select Groups.groupSecurityXML from Users inner join Groups on users.groupID = Groups.GroupID where users.userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, Connection);
            cmd.CommandType = CommandType.Text;
            rdr = cmd.ExecuteReader();
            if (rdr.Read())
            {
                if (rdr.IsDBNull(0))
                    RetVal = "<ZALDETIASecurity />";
                else
                {
                    RetVal = rdr.GetString(0);
                    if (RetVal == "")
                        RetVal = "<ZALDETIASecurity />";
                }
            }
            rdr.Close();
            return RetVal;
        }

        /// <summary>
        /// Locks, opens a connection, delegates to the connection overload and closes the
        /// connection.
        /// </summary>
        public string GetGroupSecurityXML()
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                string retVal = GetGroupSecurityXML(conn);
                CloseDBConnection(conn);
                return retVal;
            }
        }

        /// <summary>
        /// Same defaults as the user-based overload, but the group is looked up directly by
        /// GroupID.
        /// </summary>
        public string GetGroupSecurityXML(Guid GroupID, DbConnection Connection)
        {
            string cmdText;
            DbDataReader rdr = null;
            string RetVal = "<ZALDETIASecurity />";

            cmdText = "Select Groups.groupSecurityXML from Groups where GroupID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, GroupID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdText, Connection);
            cmd.CommandType = CommandType.Text;
            rdr = cmd.ExecuteReader();
            if (rdr.Read())
            {
                if (rdr.IsDBNull(0))
                    RetVal = "<ZALDETIASecurity />";
                else
                {
                    RetVal = rdr.GetString(0);
                    if (RetVal == "")
                        RetVal = "<ZALDETIASecurity />";
                }
            }
            rdr.Close();

            return RetVal;
        }

        /// <summary>
        /// Locked wrapper that opens and closes its own connection around the GroupID overload.
        /// </summary>
        public string GetGroupSecurityXML(Guid GroupID)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                string retVal = GetGroupSecurityXML(GroupID, conn);
                CloseDBConnection(conn);
                return retVal;
            }
        }
        #endregion Methods
    }
}
