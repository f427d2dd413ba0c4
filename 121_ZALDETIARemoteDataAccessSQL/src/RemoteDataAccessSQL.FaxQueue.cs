/*
 * Reads and writes fax queue entries, client pay-term links, shipping methods, sales reps, users,
 * groups, product key types and licenses in SQL Server through ADO.NET. Most public methods run
 * their work as a callback passed to m_oRetry.ExecuteWithRetry, which supplies an open connection,
 * and for saves also a transaction; several lookups also hold m_oLockObject while they run. Saves
 * load the target rows into a DataSet, edit or add rows, and let SqlCommandBuilder generate the
 * SQL for da.Update. Private helpers take the caller's connection instead of opening their own.
 * Some saves then push the change to an ERP sync step when the matching AppConfig flag is set.
 */
using ZALDETIA.User;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using FENMERO.ParadigmSqlRetry.SqlServer;

using DorroTo;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Web;

using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.Xml.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia;

using ZALDETIA.IDataAccess;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region "SaveFaxQueue"

        //performs DB call to save an existing FaxQueueSecondary
        private void SaveFaxQueueSecondary(Guid FaxQueueID, FaxQueueSecondaryList alList, SqlConnection conn, SqlTransaction trans)
        {
            DataSet ds;
            bool Update = false;
            DataRow dRow;
            // Each secondary gets its own adapter, builder and DataSet and is written by its own
            // da.Update call, all on the caller's connection and transaction, so whether earlier
            // rows are kept after a later failure depends on how the caller handles trans.
            foreach (FaxQueueSecondary Sec in alList)
            {
                // WHERE 1=0 matches no rows, so Fill with AddWithKey only loads the
                // FaxQueueSecondary columns and primary key, the schema SqlCommandBuilder uses to
                // generate its commands.
                SqlDataAdapter da = new SqlDataAdapter(new SqlCommand("SELECT * FROM FaxQueueSecondary where 1=0", conn, trans) { CommandType = CommandType.Text, CommandTimeout = CommandTimeOut });
                SqlCommandBuilder scb = new SqlCommandBuilder(da);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                ds = new DataSet();
                da.Fill(ds, "FaxQueueSecondary");
                // Because the select returns no rows, this count is 0 and each item takes the
                // NewRow branch, so every item in alList is written as a new row.
                if (ds.Tables[0].Rows.Count == 1)
                {
                    dRow = ds.Tables[0].Rows[0];
                    Update = true;
                }
                else
                {
                    dRow = ds.Tables[0].NewRow();
                }
                // The row key is taken from the item, so the caller chooses it; FaxQueueID ties
                // the row to its parent queue entry.
                dRow["ID"] = Sec.ID;
                dRow["FaxQueueID"] = FaxQueueID;
                dRow["Target"] = Sec.Secondary;
                if (!Update)
                {
                    ds.Tables[0].Rows.Add(dRow);
                }
                // The one added row is sent as an INSERT through the builder's command, inside
                // trans.
                da.Update(ds, "FaxQueueSecondary");
            }
        }

        #endregion

        #region "GetFaxQueueData

        //retrieves all the fax queue data records.
        public override FaxQueueData GetFaxQueueData(Guid ID, bool IncludeFaxData)
        {
            // Returns null when no FaxQueue row matches ID; otherwise returns a FaxQueueData
            // filled from that row, with its secondary targets attached.
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    FaxQueueData oFQD = new FaxQueueData();
                    SqlCommand cmd = new SqlCommand("Select * from faxqueue where ID = @ID", conn);
                    SqlParameter prm = new SqlParameter("@ID", SqlDbType.UniqueIdentifier);
                    prm.Value = ID;
                    cmd.Parameters.Add(prm);
                    cmd.CommandTimeout = CommandTimeOut; //Set this new command timeout to using the wait a lot of time for our stored procedures to return
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            // When ID is Guid.Empty the result gets a fresh GUID instead of the
                            // empty one; for any other ID it keeps the value that was queried.
                            oFQD.ID = (ID == Guid.Empty) ? Guid.NewGuid() : ID;
                            // Each nullable column maps NULL to a neutral default: Guid.Empty,
                            // string.Empty, DateTime.MinValue, enum value 0 or
                            // Unspecified/NotSet/None, and null for OriginalBatchQueueId.
                            oFQD.FaxWebServiceID = dr["FaxWebServiceID"] == DBNull.Value ? Guid.Empty : (Guid)dr["FaxWebServiceID"];
                            oFQD.FaxID = dr["FaxID"] == DBNull.Value ? string.Empty : (string)dr["FaxID"];
                            // Fax_Status is read as Int32 and then cast to FaxStatuses, so a NULL
                            // becomes the enum member with value 0.
                            oFQD.FaxStatus = (FaxStatuses)(dr["Fax_Status"] == DBNull.Value ? 0 : (Int32)dr["Fax_Status"]);
                            oFQD.History = dr["History"] == DBNull.Value ? string.Empty : (string)dr["History"];
                            oFQD.FaxNumber = dr["FaxNumber"] == DBNull.Value ? string.Empty : (string)dr["FaxNumber"];
                            oFQD.FileName = dr["FileName"] == DBNull.Value ? string.Empty : (string)dr["FileName"];
                            oFQD.DateModified = dr["DateModified"] == DBNull.Value ? DateTime.MinValue : (DateTime)dr["DateModified"];
                            oFQD.ExtraData = dr["ExtraData"] == DBNull.Value ? string.Empty : (string)dr["ExtraData"];
                            oFQD.RepName = dr["RepName"] == DBNull.Value ? string.Empty : (string)dr["RepName"];
                            oFQD.MessageType = dr["MessageType"] == DBNull.Value ? ZALDETIA.CommonLibrary.FaxMessageType.Unspecified : (ZALDETIA.CommonLibrary.FaxMessageType)dr["MessageType"];
                            oFQD.ParentID = dr["ParentID"] == DBNull.Value ? Guid.Empty : (Guid)dr["ParentID"];
                            oFQD.ParentType = dr["ParentType"] == DBNull.Value ? ZALDETIA.CommonLibrary.FaxMessageType.NotSet : (ZALDETIA.CommonLibrary.FaxMessageType)dr["ParentType"];
                            oFQD.ContactReason = dr["ContactReason"] == DBNull.Value ? ContactReasonType.None : (ContactReasonType)dr["ContactReason"];
                            oFQD.OriginalBatchQueueId = dr["OriginalBatchQueueId"] == DBNull.Value ? null : (Guid?)dr["OriginalBatchQueueId"];

                            // The fileData blob is copied only when IncludeFaxData is true, so
                            // callers that only inspect an entry do not load the file bytes;
                            // otherwise FileData keeps its default.
                            if (IncludeFaxData && dr["fileData"] != DBNull.Value)
                            {
                                oFQD.FileData = (byte[])dr["fileData"];
                            }
                        }
                        else
                        {
                            // A missing row yields null, which also skips the secondary lookup
                            // below.
                            oFQD = null;
                        }
                    }

                    //get any secondary emails
                    if (oFQD != null)
                    {
                        // This runs after the reader above is disposed, because a connection
                        // normally allows only one open SqlDataReader at a time. The lookup uses
                        // the ID argument, which equals oFQD.ID unless ID was empty.
                        oFQD.FaxQueueSecondaryList = GetFaxQueueSecondary(ID, conn);
                    }
                    return oFQD;
                }
            );
        }

        //Note: expects an open and configured connection to the paradigm db
        private FaxQueueSecondaryList GetFaxQueueSecondary(Guid ID, SqlConnection pplusConn)
        {
            // An entry with no secondary targets gets an empty list rather than null.
            FaxQueueSecondaryList SecList = new FaxQueueSecondaryList();
            using (SqlCommand cmdFaxSec = new SqlCommand("Select * from FaxQueueSecondary where FaxQueueID = @ID", pplusConn))
            {
                cmdFaxSec.CommandTimeout = CommandTimeOut;
                cmdFaxSec.CommandType = CommandType.Text;
                cmdFaxSec.Parameters.AddWithValue("ID", ID);

                using (SqlDataReader drSec = cmdFaxSec.ExecuteReader())
                {
                    while (drSec.Read())
                    {
                        FaxQueueSecondary SecEmail = new FaxQueueSecondary();
                        // ID and Target are cast directly, so these columns are expected to be
                        // non-NULL.
                        SecEmail.ID = (Guid)drSec["ID"];
                        SecEmail.Secondary = (string)drSec["Target"];
                        SecList.Add(SecEmail);
                    }
                }
            }
            return SecList;
        }

        #endregion

        #region GetFaxQueueForDisplay

        //overridden method used to populate the fax queue grid.
        public override FaxQueueDataList GetFaxQueueForDisplay(Guid ParentID, FaxStatuses status)
        {
            // Builds the grid list for one parent. Entries are ordered oldest DateModified first,
            // leave out the file bytes, and each carries its secondary targets.
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    FaxQueueDataList oFAXQueue = new FaxQueueDataList();
                    FaxQueueData oFQD;

                    //OK - I'm hard coding this for now - because the idea of CDS or PPlus3 sending a byte array of the data
                    //back-and-forth for each retry was causing heartburn - we'll bring this back, as soon as we
                    //get the need to have a per-product fax queue, where a sales order can have many and we have to wait
                    if (ParentID == Guid.Empty)
                    {
                        // An empty ParentID is replaced by this fixed GUID, so a caller with no
                        // parent gets the entries stored under that one value.
                        ParentID = new Guid("6BCFC32B-52CE-40a8-8ECE-D4F18C6ED9CF");
                    }
                    SqlCommand cmd;
                    StringBuilder sbSQL = new StringBuilder();
                    // Only named columns are selected and fileData is not among them, so display
                    // rows never carry file contents.
                    sbSQL.Append("Select FaxQueue.ID, FaxQueue.FaxWebServiceID, FaxQueue.FaxID, FaxQueue.FileName, FaxQueue.FaxNumber, FaxQueue.Fax_Status ");
                    sbSQL.Append(", FaxQueue.History, FaxQueue.DateModified, FaxQueue.BatchID, FaxQueue.RepName, FaxQueue.MessageType, FaxQueue.ParentID ");
                    sbSQL.Append(", FaxQueue.ContactReason, FaxQueue.OriginalBatchQueueId ");
                    sbSQL.Append("from FaxQueue where FaxQueue.ParentID = @ParentID ");
                    // FaxStatuses.ALL skips the status filter, and any other status adds an exact
                    // match. Both query texts also exclude rows whose Fax_Status is 30, so asking
                    // for status 30 returns an empty list.
                    if (status == FaxStatuses.ALL)
                    {
                        sbSQL.Append("and FaxQueue.Fax_Status != 30 order by FaxQueue.DateModified asc");
                        cmd = new SqlCommand(sbSQL.ToString(), conn);
                    }
                    else
                    {
                        sbSQL.Append("and FaxQueue.Fax_Status != 30 AND FaxQueue.Fax_Status = @Status order by FaxQueue.DateModified asc");
                        cmd = new SqlCommand(sbSQL.ToString(), conn);
                        SqlParameter prms = new SqlParameter("@Status", System.Data.SqlDbType.Int);
                        // The enum value is sent as an Int parameter so that it compares with the
                        // integer Fax_Status column.
                        prms.Value = status;
                        cmd.Parameters.Add(prms);
                    }

                    // ParentID is bound after the branch, so it applies to either query text.
                    SqlParameter prm = new SqlParameter("@ParentID", System.Data.SqlDbType.UniqueIdentifier);
                    prm.Value = ParentID;
                    cmd.Parameters.Add(prm);
                    cmd.CommandTimeout = CommandTimeOut; //Set this new command timeout to using the wait a lot of time for our stored procedures to return
                    cmd.CommandType = System.Data.CommandType.Text;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            oFQD = new FaxQueueData();
                            // The columns up to DateModified are cast without a NULL check. From
                            // RepName on, NULL falls back to a default.
                            oFQD.ID = (Guid)dr["ID"];
                            oFQD.FaxWebServiceID = (Guid)dr["FaxWebServiceID"];
                            oFQD.FaxID = (string)dr["FaxID"];
                            oFQD.FaxStatus = (FaxStatuses)(Int32)dr["Fax_Status"];
                            oFQD.History = (string)dr["History"];
                            oFQD.FaxNumber = (string)dr["FaxNumber"];
                            oFQD.FileName = (string)dr["FileName"];
                            oFQD.DateModified = (DateTime)dr["DateModified"];
                            oFQD.RepName = dr["RepName"] is DBNull ? string.Empty : (string)dr["RepName"];
                            oFQD.MessageType = dr["MessageType"] is DBNull ? FaxMessageType.Unspecified : (FaxMessageType)dr["MessageType"];
                            oFQD.ParentID = dr["ParentID"] is DBNull ? Guid.Empty : (Guid)dr["ParentID"];
                            oFQD.ContactReason = dr["ContactReason"] is DBNull ? ContactReasonType.None : (ContactReasonType)dr["ContactReason"];

                            // Here a NULL OriginalBatchQueueId becomes Guid.Empty, whereas
                            // GetFaxQueueData leaves it null.
                            oFQD.OriginalBatchQueueId = dr["OriginalBatchQueueId"] is DBNull ? Guid.Empty : (Guid)dr["OriginalBatchQueueId"];
                            oFQD.FaxQueueSecondaryList = GetFaxQueueSecondary((Guid)dr["ID"], conn);

                            // ParentType is not read from the table here. It is inferred from
                            // BatchID: a non-NULL BatchID marks a batch fax, and anything else
                            // counts as a quote fax.
                            if (!(dr["BatchID"] is DBNull))
                            {
                                oFQD.ParentType = FaxMessageType.BatchFax;
                            }
                            else
                            {
                                oFQD.ParentType = FaxMessageType.QuoteFax;
                            }
                            oFAXQueue.Add(oFQD);
                        }
                    }
                    return oFAXQueue;
                }
            );
        }
        #endregion

        #region SaveClientToPayTerms
        /// <summary>
        /// Replaces the client's pay-term links with exactly the IDs in alData inside one retried
        /// transaction. It records which stored links are dropped, deletes every link for the
        /// client, reinserts alData, optionally pushes the change to ERP sync, and then stamps the
        /// users' last server update.
        /// </summary>
        public override void SaveClientToPayTerms(Guid ClientID, NameGUIDList alData)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    List<Guid> oDeletedClientToPayTermsIDs = new List<Guid>();

                    // With an empty alData the client ends up with no pay terms at all: every stored
                    // pay term is listed as removed, the delete below still runs and nothing is
                    // inserted.
                    // This runs before the delete, in the same transaction, so the select sees
                    // the pre-delete state of ClientsToPayTerms.
                    using (SqlCommand cmd = new SqlCommand("SELECT * FROM ClientsToPayTerms where ClientID = @ClientID", conn, trans))
                    {
                        cmd.Parameters.AddWithValue("@ClientID", ClientID);
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut; //Set this new command timeout to using the wait a lot of time for our stored procedures to return
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        SqlCommandBuilder builder = new SqlCommandBuilder(da); //required to update the data set and reflect those changes back to the database
                        da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        DataSet ds = new DataSet();
                        // AddWithKey loads the primary key that the builder needs. The loaded rows
                        // serve both the removed-ID check and as the table that new rows are added
                        // to.
                        da.Fill(ds, "ClientsToPayTerms");
                        DataRow dr;

                        //Check for deleted ClientsToPayTerms records
                        foreach (DataRow drCompare in ds.Tables[0].Select("ClientID = '" + ClientID.ToString() + "'"))
                        {
                            if (!alData.Contains(Guid.Parse(drCompare["PayTermsID"].ToString())))
                            {
                                oDeletedClientToPayTermsIDs.Add(Guid.Parse(drCompare["PayTermsID"].ToString()));
                            }
                        }

                        //Delete all of the ClientToPayTermss associated with the client ID
                        DeleteClientToPayTerms(conn, ClientID, trans);

                        // Each entry in alData becomes one new row, in list order.
                        foreach (NameGUID ng in alData)
                        {
                            dr = ds.Tables[0].NewRow();
                            dr["ClientID"] = ClientID;
                            dr["PayTermsID"] = ng.ID;
                            ds.Tables[0].Rows.Add(dr);
                        }
                        da.Update(ds, "ClientsToPayTerms");
                    }

                    // The ERP push receives both the new list and the removed IDs. It runs only
                    // when SyncClientDataToERP is set, and it runs inside the retry callback after
                    // the database changes.
                    if (AppConfig.DataSyncConfiguration.SyncClientDataToERP)
                    {
                        SendClientsToPayTermsUpdate(ClientID, alData, oDeletedClientToPayTermsIDs);    
                    }

                    // This runs last in the same transaction, so it is reached only when the link
                    // changes above did not throw.
                    UpdateUsersLastServerUpdate(conn, false, trans);
                }
            );
        }

        #endregion

        #region "GetGroupNameForUser"
        /// <summary>
        /// This method would retrieve the group name based on User ID.
        /// </summary>
        /// <returns>Group name of the user</returns>
        public override string GetGroupNameForUser(Guid UserID)
        {
            // m_oLockObject is held across the whole retried call, including retries. The locked
            // lookups in this class therefore run one at a time on an instance.
            lock (m_oLockObject) //thread safety
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                    {
                        string sRetVal = string.Empty;
                        SqlCommand cmd = new SqlCommand("Select Groups.GroupName from Users INNER JOIN Groups ON Users.GroupID = Groups.GroupID where userid = @UserID", conn);
                        SqlParameter prm = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                        prm.Value = UserID;
                        cmd.Parameters.Add(prm);
                        cmd.CommandType = CommandType.Text;
                        // ExecuteScalar gives null when no user/group pair matches the inner join
                        // and DBNull when GroupName is NULL. Both cases leave the empty string.
                        object oRetVal = cmd.ExecuteScalar();
                        if (oRetVal != null && oRetVal != DBNull.Value)
                        {
                            sRetVal = oRetVal.ToString();
                        }
                        return sRetVal;
                    }
                );
            }
        }
        #endregion

        #region "GetPKType + GetPKType_1"
        /// <summary>
        /// This method will get the PKType based on the version and configuratorID. 
        /// </summary>
        /// <param name="PKVersion">Product Key Version to get</param>
        /// <param name="ConfiguratorID">Configurator that the PKVersion belongs to. Each Configurator has their own version numbers so this parameter is required</param>
        /// <returns>PKType as PKTypes Enum</returns>
        public override PKTypes GetPKType(int PKVersion, Guid ConfiguratorID)
        {
            lock (m_oLockObject) //thread safety
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                    {
                        // UnSupported is returned when no versions row matches or when its pktype
                        // is NULL. Otherwise the stored int is cast to PKTypes.
                        PKTypes pkType = PKTypes.UnSupported;
                        using (SqlCommand cmd = new SqlCommand("Select pktype from versions where PKVersion = @PKVersion and ConfiguratorID = @ConfiguratorID", conn))
                        {
                            // Version numbers repeat across configurators, so both values are
                            // needed to pick a row. If several rows match, only the first one read
                            // is used.
                            cmd.Parameters.AddWithValue("@PKVersion", PKVersion);
                            cmd.Parameters.AddWithValue("@ConfiguratorID", ConfiguratorID);
                            cmd.CommandType = CommandType.Text;
                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                if (dr.Read())
                                {
                                    if (!dr.IsDBNull(0))
                                    {
                                        pkType = (PKTypes)dr.GetInt32(0);
                                    }
                                }
                            }
                        }
                        return pkType;
                    }
                );
            }
        }

        /// <summary>
        /// Performs the same pktype lookup, but keyed by the versions row's own versionid rather
        /// than by version number and configurator.
        /// </summary>
        public override ZALDETIA.CommonLibrary.PKTypes GetPKType(Guid VersionID)
        {
            lock (m_oLockObject) //thread safety
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                    {
                        PKTypes pkType = PKTypes.UnSupported;
                        using (SqlCommand cmd = new SqlCommand("Select pktype from versions where versionid = @VersionID", conn))
                        {
                            cmd.Parameters.AddWithValue("@VersionID", VersionID);
                            cmd.CommandType = CommandType.Text;
                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                if (dr.Read())
                                {
                                    if (!dr.IsDBNull(0))
                                    {
                                        pkType = (PKTypes)dr.GetInt32(0);
                                    }
                                }
                            }
                        }
                        return pkType;
                    }
                );
            }
        }
        #endregion

        #region "GetGroupName"

        /// <summary>
        /// This method gets the Group name
        /// </summary>
        public override string GetGroupName(Guid GroupID)
        {
            lock (m_oLockObject) //thread safety
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    // Stays empty when no group has this ID.
                    string sGrpName = "";
                    using (SqlCommand cmd = new SqlCommand("Select groupname from groups where groupid = @GroupID", conn))
                    {
                        SqlParameter prm = new SqlParameter("@GroupID", SqlDbType.UniqueIdentifier);
                        prm.Value = GroupID;
                        cmd.Parameters.Add(prm);
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            if (dr.Read())
                            {
                                sGrpName = dr.GetString(0);
                            }
                        }
                    }
                    return sGrpName;
                }
                );
            }
        }

        #endregion

        #region GetSalesPerson
        /// <summary>
        /// Calls the database to retrieve the given sales rep.
        /// </summary>
        /// <param name="ID">the id of the sales reprented sales rep</param>
        public override SalesRep GetSalesPerson(Guid ID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    DataSet ds;
                    // A new SalesRep is returned even when nothing matches, so callers get default
                    // fields instead of null. Fields are filled only when exactly one row comes
                    // back, and NULL columns leave their property at its default.
                    SalesRep sr = new SalesRep();
                    // The LEFT JOIN keeps reps that have no linked user. For them
                    // WindowStoreDefaultID is NULL and ExtraData is left unset.
                    using (SqlCommand cmd = new SqlCommand("SELECT SalesRep.*, Users.WindowStoreDefaultID FROM SalesRep LEFT JOIN Users ON SalesRep.UserID = Users.UserID WHERE SalesRep.SalesRepID = @SalesRepID", conn))
                    {
                        SqlParameter prms = new SqlParameter("@SalesRepID", SqlDbType.UniqueIdentifier);
                        prms.Value = ID;
                        cmd.Parameters.Add(prms);
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut; //Set this new command timeout to using the wait a lot of time for our stored procedures to return
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        ds = new DataSet();
                        da.Fill(ds, "SalesRep");
                        if (ds.Tables[0].Rows.Count == 1)
                        {
                            DataRow dr = ds.Tables[0].Rows[0];
                            sr.SalesRepID = (Guid)dr["SalesRepID"];
                            if (dr["SalesRepCode"] != DBNull.Value)
                            {
                                sr.SalesRepCode = (string)dr["SalesRepCode"];
                            }
                            if (dr["RepName"] != DBNull.Value)
                            {
                                sr.RepName = (string)dr["RepName"];
                            }
                            if (dr["Notes"] != DBNull.Value)
                            {
                                sr.Notes = (string)dr["Notes"];
                            }
                            if (dr["UserID"] != DBNull.Value)
                            {
                                sr.UserID = (Guid)dr["UserID"];
                            }
                            if (dr["WindowStoreDefaultID"] != DBNull.Value)
                            {
                                // ExtraData is an XML fragment built by string concatenation. For
                                // example, a value of 12 gives
                                // <ExtraData><UserWindowStoreDefaultID>12</UserWindowStoreDefaultID></ExtraData>.
                                sr.ExtraData = "<ExtraData><UserWindowStoreDefaultID>" + dr["WindowStoreDefaultID"].ToString() + "</UserWindowStoreDefaultID></ExtraData>";
                            }
                            if (dr["Active"] != DBNull.Value)
                            {
                                // Active, IntegrationID and SalesTerritoryID go through Convert,
                                // so the column types need not match the property types exactly.
                                sr.Active = Convert.ToString(dr["Active"]);
                            }
                            if (dr["IntegrationID"] != DBNull.Value)
                            {
                                sr.IntegrationID = Convert.ToString(dr["IntegrationID"]);
                            }
                            if (dr["SalesTerritoryID"] != DBNull.Value)
                            {
                                sr.SalesTerritoryID = Convert.ToInt32(dr["SalesTerritoryID"]);
                            }
                        }
                    }
                    return sr;
                }
            );
        }
        #endregion

        #region SaveShippingMethod(ZALDETIA.CommonLibrary.Scheduling.ShippingMethod sm)
        /// <summary>
        /// Inserts or updates the ShippingMethods row keyed by sm.ShippingMethodID inside one
        /// retried transaction. After that call returns, it sends the method to ERP sync when
        /// SyncQuoteHeaderFieldDataToERP is set.
        /// </summary>
        public override void SaveShippingMethod(ZALDETIA.CommonLibrary.Scheduling.ShippingMethod sm)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                DataSet ds;
                DataRow dr;
                bool Update = false;
                using (SqlCommand cmd = new SqlCommand("SELECT ShippingMethods.* FROM ShippingMethods where ShippingMethodID = @ShippingMethodID", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@ShippingMethodID", sm.ShippingMethodID);
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut; //Set this new command timeout to using the wait a lot of time for our stored procedures to return
                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    SqlCommandBuilder builder = new SqlCommandBuilder(da); //required to update the data set and reflect those changes
                    //back to the database
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    ds = new DataSet();
                    da.Fill(ds, "ShippingMethods");
                    // A matching row is edited in place, so the builder's UPDATE applies.
                    // Otherwise a new row is created and added below, which produces an INSERT.
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        dr = ds.Tables[0].Rows[0];
                        Update = true;
                    }
                    else
                    {
                        dr = ds.Tables[0].NewRow();
                        Update = false;
                    }
                    dr["ShippingMethodID"] = sm.ShippingMethodID;
                    // Name is stored trimmed, while Notes, AccountingNote and FreightCode are
                    // stored untrimmed. Each of those three becomes NULL when it is empty or only
                    // whitespace. For example, Notes "  " stores NULL and " x " stores " x ".
                    dr["Name"] = sm.Name.Trim();
                    if (sm.Notes.Trim().Length > 0)
                    {
                        dr["Notes"] = sm.Notes;
                    }
                    else
                    {
                        dr["Notes"] = DBNull.Value;
                    }
                    if (sm.AccountingNote.Trim().Length > 0)
                    {
                        // AccountingNote is kept in the ExtraData1 column and FreightCode in
                        // ExtraData2.
                        dr["ExtraData1"] = sm.AccountingNote;
                    }
                    else
                    {
                        dr["ExtraData1"] = DBNull.Value;
                    }
                    if (sm.FreightCode.Trim().Length > 0)
                    {
                        dr["ExtraData2"] = sm.FreightCode;
                    }
                    else
                    {
                        dr["ExtraData2"] = DBNull.Value;
                    }
                    // Flags and enum values are written to integer columns through
                    // Convert.ToInt32, so a true flag is stored as 1 and an enum as its numeric
                    // value.
                    dr["VisibleToConsumer"] = Convert.ToInt32(sm.VisibleToConsumer);
                    dr["TrackingNumberType"] = Convert.ToInt32(sm.TrackingNumberType);
                    dr["TruckingMethodType"] = Convert.ToInt32(sm.TruckingMethodType);
                    dr["AlwaysVisible"] = Convert.ToInt32(sm.AlwaysVisible);
                    dr["UseCalender"] = Convert.ToInt32(sm.UseCalender);
                    dr["NeedTrailer"] = Convert.ToInt32(sm.NeedTrailer);
                    dr["DefaultFOB"] = Convert.ToInt32(sm.DefaultFOB);
                    if (!Update)
                    {
                        ds.Tables[0].Rows.Add(dr);
                    }
                    da.Update(ds, "ShippingMethods");
                    // This runs inside the same transaction, after the row has been written.
                    UpdateUsersLastServerUpdate(conn, false, trans);
                }
            });
            // The sync call sits outside the retry callback, so it is reached only when
            // ExecuteWithRetry returned without throwing, and it is not repeated by retries.
            if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
            {
                SendShippingMethodUpdate(sm);  
            }
        }
        #endregion

        #region "GetClientFaxNumber"

        public override string GetClientFaxNumber(Guid ClientID)
        {    
            lock (m_oLockObject) //thread safety
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                    {
                        // Stays empty when the client does not exist or its BillFax is NULL.
                        string sRetVal = "";
                        using (SqlCommand cmd = new SqlCommand("select BillFax from clients where clientid = @ClientID", conn))
                        {
                            cmd.Parameters.AddWithValue("@ClientID", ClientID);
                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                if (dr.Read())
                                {
                                    if (!dr.IsDBNull(0))
                                    {
                                        sRetVal = dr.GetString(0);
                                    }
                                }
                            }
                        }
                        return sRetVal;
                    }
                );
            }
        }

        #endregion

        #region "GetClientEmail"
        public override string GetClientEmail(Guid ClientID)
        {
            lock (m_oLockObject) //thread safety
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                    {
                        // Stays empty when the client does not exist or its email is NULL.
                        string sRetVal = "";
                        using (SqlCommand cmd = new SqlCommand("select email from clients where clientid = @ClientID", conn))
                        {
                            cmd.Parameters.AddWithValue("@ClientID", ClientID);
                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                if (dr.Read())
                                {
                                    if (!dr.IsDBNull(0))
                                    {
                                        sRetVal = dr.GetString(0);
                                    }
                                }
                            }
                        }
                        return sRetVal;
                    }
                );
            }
        }
        #endregion

        #region "GetWBCProductTypes"
        public override String GetWBCProductTypes(string paradigmPlusUserConnectionString, int wBCProductType)
        {
            // The retry wrapper is built from the caller's connection string instead of this
            // instance's m_oRetry, so the query runs against that database.
            return CreateSqlServerRetry(paradigmPlusUserConnectionString).ExecuteWithRetry((conn) =>
                {
                    string sRetVal = string.Empty;
                    // Inside the callback, a null or empty connection string returns the empty
                    // string without running the query.
                    if (string.IsNullOrEmpty(paradigmPlusUserConnectionString)) { return sRetVal; }
                    using (SqlCommand cmd = new SqlCommand("Select * from WBCProductTypes where WBCProductTypeID = @wBCProductType", conn))
                    {
                        cmd.Parameters.AddWithValue("@wBCProductType", wBCProductType);
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            // Rows are scanned until one has a non-NULL Name, and that name is
                            // returned. If none has one, the result stays empty.
                            while (dr.Read())
                            {
                                if (dr["Name"] != DBNull.Value)
                                {
                                    sRetVal = dr["Name"].ToString();
                                    break;
                                }
                            }
                        }
                    }
                    return sRetVal;
                }
            );
        }
        #endregion

        #region "GetClientFaxNumbers"

        public override FaxNumberForFaxFormList GetClientFaxNumbers(Guid gClientID, Guid gClientShipAddressID, EmailAddressOptions DefaultFaxNumberOption)
        {
            // Collects every fax number that can be offered for a client, in this order: client
            // contacts, then, when a ship address is given, that address's contacts, and finally
            // the ship address's own fax. Contacts with no fax are skipped.
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    FaxNumberForFaxFormList FaxList = new FaxNumberForFaxFormList();
                    FaxNumberForFaxForm faxForm;
                    // Records whether an earlier entry is already marked as the default, so that
                    // the ship address fax does not become a second default.
                    var defaultFaxTieBreaker = false;

                    // Contacts are read through GetClientContacts on the same retry connection as
                    // the rest of this call, with no transaction.
                    foreach (ClientContact Contact in GetClientContacts(gClientID, true, conn, null))
                    {
                        if (!string.IsNullOrEmpty(Contact.Fax))
                        {
                            faxForm = new FaxNumberForFaxForm();
                            faxForm.FaxNumber = Contact.Fax;
                            faxForm.Name = Contact.Name;
                            faxForm.Role = Contact.Role;
                            faxForm.Type = FaxNumberForFaxFormType.Client;
                            // A client contact is the default when it is flagged to receive order
                            // acknowledgements by fax.
                            faxForm.DefaultFax = Contact.SendOrderAckToThisFax;

                            if (faxForm.DefaultFax)
                            {
                                defaultFaxTieBreaker = true;
                            }

                            FaxList.Add(faxForm);
                        }
                    }

                    // Guid.Empty means no ship address, and then only client contacts are
                    // returned.
                    if (gClientShipAddressID != Guid.Empty)
                    {
                        foreach (ClientContact Contact in GetClientContacts(gClientShipAddressID, false, conn, null))
                        {
                            if (!string.IsNullOrEmpty(Contact.Fax))
                            {
                                faxForm = new FaxNumberForFaxForm();
                                faxForm.FaxNumber = Contact.Fax;
                                faxForm.Name = Contact.Name;
                                faxForm.Role = Contact.Role;
                                faxForm.Type = FaxNumberForFaxFormType.ClientShipToContact;

                                if (faxForm.DefaultFax)
                                {
                                    defaultFaxTieBreaker = true;
                                }

                                FaxList.Add(faxForm);
                            }
                        }

                        using (SqlCommand cmd = new SqlCommand(
                            "SELECT ClientsShipAddresses.Fax FROM ClientsShipAddresses " +
                            "WHERE ClientsShipAddresses.ID = @ShipID", conn))
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.AddWithValue("@ShipID", gClientShipAddressID);
                            using (SqlDataReader dr = cmd.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    // NULL and empty Fax values are both skipped.
                                    if (dr["Fax"] != DBNull.Value && !string.IsNullOrEmpty((string)dr["Fax"]))
                                    {
                                        faxForm = new FaxNumberForFaxForm();
                                        faxForm.FaxNumber = (string)dr["Fax"];
                                        faxForm.Type = FaxNumberForFaxFormType.ClientShipTo;
                                        // The ship address fax is the default only when no client
                                        // contact was flagged and the caller asked for ShipTo. For
                                        // example, ShipTo with no flagged contact gives true,
                                        // while one flagged contact makes it false.
                                        faxForm.DefaultFax = !defaultFaxTieBreaker && DefaultFaxNumberOption == EmailAddressOptions.ShipTo;
                                        FaxList.Add(faxForm);
                                    }
                                }
                            }
                        }
                    }

                    return FaxList;
                }
            );
        }
        #endregion

        #region "GetUserNames"
        /// <summary>
        /// This method would retrieve the names of the users (cash customers + manufacturer) that could use this DB.
        /// </summary>
        ///<returns>DataSet</returns>
        public override DataSet GetUserNamesAndIDs()
        {
            // The DataSet is created outside the retry callback and filled inside it. The caller
            // receives it with a Users table holding UserName and UserID.
            DataSet dsData = new DataSet("Paradigm");

            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    using (SqlCommand cmd = new SqlCommand("Select UserName, UserID From Users ", conn))
                    using (SqlDataAdapter da = new SqlDataAdapter(cmd))
                    {
                        da.Fill(dsData, "Users");
                    }
                    return dsData;
                }
            );
        }
        #endregion

        #region "GetUsers"
        /// <summary>
        /// This method returns a list of users to allow authentication
        /// </summary>
        /// <param name="UserIDs">Users to return - sending disabled users will return the same list
        /// as all users. </param>        
        /// <returns>UserList</returns>
        public override clsUserList GetUsers(bool AllUsers, string UserIDs)
        {
            // A null list is sent as an empty string. A list longer than 8000 characters throws
            // before any database call.
            if (UserIDs == null)
            {
                UserIDs = "";
            }
            else if (UserIDs.Length > 8000)
            {
                throw new ArgumentException("Cannot retrieve user list of more than 8000 characters", nameof(UserIDs));
            }
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    clsUserList oUList = new clsUserList();
                    // dbo.LoadUsers decides which users come back from AllUsers and UserIDs. This
                    // method only maps the rows it returns.
                    SqlCommand cmd = new SqlCommand("dbo.LoadUsers", conn);
                    cmd.CommandType = CommandType.StoredProcedure;
                    SqlParameter prm = new SqlParameter("@AllUsers", AllUsers);
                    cmd.Parameters.Add(prm);
                    prm = new SqlParameter("@UserIDs", UserIDs);
                    cmd.Parameters.Add(prm);
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            clsUser oUser = new clsUser();
                            // UserID, UserName, QuoteHeaderConfig and LastUpdated are cast
                            // directly, so the procedure must return them non-NULL. The remaining
                            // columns are each optional.
                            oUser.UserID = (Guid)dr["UserID"];
                            oUser.UserName = (String)dr["UserName"];
                            if (dr["Manufacturer"] == DBNull.Value)
                            {
                                oUser.Manufacturer = false;
                            }
                            else
                            {
                                oUser.Manufacturer = Convert.ToBoolean(dr["Manufacturer"]);
                            }
                            oUser.QuoteHeaderConfigXML = (String)dr["QuoteHeaderConfig"];
                            // A NULL or whitespace-only userProjects leaves ProjectsXML at its
                            // default.
                            if (dr["userProjects"] != DBNull.Value && dr["userProjects"].ToString().Trim() != "")
                            {
                                oUser.ProjectsXML = (String)dr["userProjects"];
                            }
                            oUser.LastUpdate = (DateTime)dr["LastUpdated"];
                            if (dr["MinMarkupPct"] != DBNull.Value)
                            {
                                oUser.MinMarkupPct = Convert.ToSingle(dr["MinMarkupPct"]);
                            }
                            if (dr["MaxMarkupPct"] != DBNull.Value)
                            {
                                oUser.MaxMarkupPct = Convert.ToSingle(dr["MaxMarkupPct"]);
                            }
                            if (dr["MinMarkupAmt"] != DBNull.Value)
                            {
                                oUser.MinMarkupAmt = Convert.ToSingle(dr["MinMarkupAmt"]);
                            }
                            if (dr["MaxMarkupAmt"] != DBNull.Value)
                            {
                                oUser.MaxMarkupAmt = Convert.ToSingle(dr["MaxMarkupAmt"]);
                            }
                            if (dr["PasswordExpirationDate"] != DBNull.Value)
                            {
                                // The value goes through ToString and DateTime.Parse, so it
                                // round-trips through the current culture's date format.
                                oUser.PasswordExpirationDate = DateTime.Parse(dr["PasswordExpirationDate"].ToString());
                            }
                            else
                            {
                                //Note: the passworExpirationDate will be null for an unlimited
                                //changes version.
                                oUser.PasswordExpirationDate = DateTime.MaxValue;
                            }
                            if (dr["FullName"] != DBNull.Value)
                            {
                                oUser.UserFullName = dr["FullName"].ToString();
                            }
                            if (dr["Engineer"] != DBNull.Value)
                            {
                                // Engineer is cast straight to bool, whereas Manufacturer and
                                // TwoStep go through Convert.ToBoolean and accept other numeric or
                                // text representations.
                                oUser.Engineer = (bool)dr["Engineer"];
                            }
                            if (dr["UserContext"] != DBNull.Value)
                            {
                                // Convert.ToInt32 runs before the enum cast, so any numeric column
                                // type for UserContext maps to the same UserContexts value.
                                oUser.UserContext = (UserContexts)Convert.ToInt32(dr["UserContext"]);
                            }
                            if (dr["userFirstName"] != DBNull.Value)
                            {
                                oUser.UserFirstName = dr["userFirstName"].ToString();
                            }
                            if (dr["userLastName"] != DBNull.Value)
                            {
                                oUser.UserLastName = dr["userLastName"].ToString();
                            }
                            if (dr["TwoStep"] != DBNull.Value)
                            {
                                oUser.TwoStep = Convert.ToBoolean(dr["TwoStep"]);
                            }
                            if (dr["Email"] != DBNull.Value)
                            {
                                oUser.Email = dr["Email"].ToString();
                            }
                            oUList.Add(oUser);
                        }
                    }
                    return oUList;
                }
            );
        }
        #endregion

        #region GetUserLicenseIDs
        public clsNameValueList GetUserLicenseIDs(Guid userID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    clsNameValueList retVal = new clsNameValueList();
                    // Each returned row becomes a name/value pair whose Value holds the integer
                    // LicenseID as text.
                    using (SqlCommand cmd = new SqlCommand("GetAllLicenseIDsForUser", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(new SqlParameter("@userID", userID));
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                clsNameValue nameValue = new clsNameValue();
                                nameValue.Name = (string)reader["Name"];
                                nameValue.Value = ((int)reader["LicenseID"]).ToString();
                                retVal.Add(nameValue);
                            }
                        }
                    }
                    return retVal;

                }
            );
        }
        #endregion

        #region GetLicensedClientsForUser
        /// <summary>
        /// This is called after the user has been validated and has a connection to his specific database.
        /// </summary>
        private NameGUIDList GetLicensedClientsForUser(Guid userID, bool manufacturer, string appName)
        {
            // The list stays empty unless the branch below runs. A manufacturer, a user with no
            // licenses, or a user whose licenses include 0 therefore gets an empty list back.
            NameGUIDList retVal = new NameGUIDList();
            //if exception is thrown, it is percolated to a Paradigm exception handler by other code.

            //get the  user's licenses
            List<int> als = GetLicenseIDsForUser(userID, LicensedModules.C.ToString());

            if (als.Count > 0 && manufacturer == false && !als.Contains(0)) //if - Cash customer and license list does not contain the all entry
            //add the clients
            {
                // All clients for the user are loaded first and then filtered by license.
                retVal = GetAllClientsForUser(userID, manufacturer);

                //for each client, see if there is a license
                foreach (NameGUID ng in new NameGUIDList(retVal))
                {
                    //get the basecamp license for the client
                    int iLicense = GetLicenseIDForClient(ng.ID, LicensedModules.C.ToString());
                    //if the user does not have a license for the client, remove from the list
                    if (!als.Contains(iLicense))
                    {
                        // The loop walks a copy made by new NameGUIDList(retVal), so removing from
                        // retVal does not disturb it. For example, with user licenses {5, 7} and
                        // clients A with license 5 and B with license 9, B is removed and only A
                        // is returned.
                        retVal.Remove(ng);
                    }
                }
            }


            return retVal;
        }
        #endregion

        #region GetLicensedApplications
        public override NameGUIDList GetLicensedApplications()
        {
            // Maps each row from the GetLicensedApplications procedure to a NameGUID of
            // ApplicationID and Name, in the order returned.
            return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    NameGUIDList retVal = new NameGUIDList();
                    using (SqlCommand cmd = new SqlCommand("GetLicensedApplications", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                NameGUID nameGUID = new NameGUID();
                                nameGUID.ID = (Guid)reader["ApplicationID"];
                                nameGUID.Name = (string)reader["Name"];
                                retVal.Add(nameGUID);
                            }
                        }
                    }
                    return retVal;
                }
            );
        }
        #endregion
    }
}
