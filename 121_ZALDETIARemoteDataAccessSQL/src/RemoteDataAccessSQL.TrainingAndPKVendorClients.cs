/*
 * Reads and writes several SQL Server stored-procedure-backed areas for RemoteDataAccessSQL: a
 * cached list of deferred conversion records, a quote's scan-complete queue entry, the mapping of
 * a local client and its ship addresses to clients and addresses held by PK vendors, and training
 * areas, groups and links with their user customizations. Most public methods run their work
 * inside m_oRetry.ExecuteWithRetry, which supplies a connection, or a connection plus transaction
 * for writes. The tree-building reads call one another from inside an open reader: each area row
 * fetches its groups and each group row fetches its links, each through its own wrapper call.
 * Vendor client and address names come from a second data access object returned by
 * GetPKVendorDataAccess, and names that can't be found are replaced by a deleted marker. Saving
 * mappings deletes every existing row for the client and re-adds the given ones inside one
 * transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Transactions;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.CommonLibrary.Scheduling;
using Newtonsoft.Json;
using System.Text.RegularExpressions;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// This is the concrete class that provides RemoteAccess through ADO.NET to RemoteDataAccessSQL.
    /// This class implements IDataAccess to allow for instantiation.
    /// </summary>
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {

        /// <summary>
        /// Returns the deferred conversion records and queries the database only on the first call.
        /// Once m_lDeferredConversionData is set, the connection and transaction passed in are not
        /// used. The caller supplies an already open connection, and the command joins whatever
        /// transaction it passes.
        /// </summary>
        internal DeferredConversionDataList GetDeferredConversionData(SqlConnection oConnection, SqlTransaction trans)
        {
            // Null means not yet loaded. An empty result still produces a non-null empty list, so
            // a table with no rows is cached and not queried again.
            if (m_lDeferredConversionData == null)
            {
                DeferredConversionDataList conversionDataList = new DeferredConversionDataList();
                using (SqlCommand oCmd = new SqlCommand("GetDeferredConversionData", oConnection, trans))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            // ID and Completed go through Convert, so the exact numeric or bit
                            // column type doesn't matter. Name uses ToString.
                            DeferredConversionData conversionData =
                                new DeferredConversionData
                                {
                                    ID = Convert.ToInt32(oReader["ID"]),
                                    Name = oReader["Name"].ToString(),
                                    Completed = Convert.ToBoolean(oReader["Completed"])
                                };
                            conversionDataList.Add(conversionData);
                        }
                    }
                }
                // The cache is assigned only after the reader finishes. An exception while reading
                // therefore leaves it null, and the next call runs the query again.
                m_lDeferredConversionData = conversionDataList;
            }
            return m_lDeferredConversionData;
        }

        /// <summary>
        /// Builds a fresh list from the parameterless GetDeferredConversionData overload. Callers
        /// that add or remove entries don't change the cached list object, but the entries are
        /// added as returned, not recreated.
        /// </summary>
        public DeferredConversionDataList GetDeferredConversionDataList()
        {
            DeferredConversionDataList conversionDataList = new DeferredConversionDataList();
            foreach (var conversionData in GetDeferredConversionData())
            {
                conversionDataList.Add(conversionData);
            }
            return conversionDataList;
        }

        #region DailyPaint/ScanCompleteLog


        public override void ScanQuoteAsComplete(Guid quoteID, Guid machineID, Guid userID,
            ScheduledStatus manufacturingStatus)
        {
            // Queues a scan-complete entry for a whole quote, using the connection and transaction
            // handed in by the retry wrapper.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (var oCmd = new SqlCommand("AddScanCompleteToQueue", conn, trans))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.AddWithValue("@UserID", userID);
                    oCmd.Parameters.AddWithValue("@MachineID", machineID);
                    // The status enum is sent as a byte. Convert.ToByte throws OverflowException
                    // for an underlying value outside 0 to 255.
                    oCmd.Parameters.AddWithValue("@ManufacturingStatus", Convert.ToByte(manufacturingStatus));
                    oCmd.Parameters.AddWithValue("@QuoteID", quoteID);
                    // This call identifies the work only by quote: work order and shipment are
                    // sent as DBNull, and @UpdateChildAssemblies is always 1.
                    oCmd.Parameters.AddWithValue("@WorkOrderNumber", System.DBNull.Value);
                    oCmd.Parameters.AddWithValue("@UpdateChildAssemblies", 1);
                    oCmd.Parameters.AddWithValue("@ShipmentID", System.DBNull.Value);

                    oCmd.ExecuteNonQuery();
                }
            });
        }

        #endregion //DailyPaint/ScanCompleteLog

        #region PKVendors

        /// <summary>
        /// Determine if any active PKVendors in the DataAccess table
        /// </summary>
        public override bool ActivePKVendorsExist(bool OnlyUsingClientDB)
        {
            // Determine if 1 + Active PKVendors Exist
            PKVendorList pkVendorList = GetActivePKVendors(OnlyUsingClientDB);
            // A null list and an empty list both count as no active vendors. The flag is passed to
            // GetActivePKVendors unchanged.
            if ((pkVendorList == null) || (pkVendorList.Count == 0))
                return false;
            return true;
        }

        #endregion //PKVendors

        #region ClientToPKVendorClient

        /// <summary>
        /// Get a list of ClientToPKVendorClientData for a particular ClientID
        /// </summary>
        public override ClientToPKVendorClientDataList GetClientToPKVendorClientData(Guid ClientID)
        {
            // Builds the client's vendor mappings from GetClientToPKVendorClients, then fills in
            // each row's vendor-side client name and its ship address mappings. The list is
            // created inside the lambda, so if the wrapper runs the body again it starts from an
            // empty list.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                RemoteDataAccessSQL RemoteDataAcessSQLTemp = null;
                ClientToPKVendorClientData oRecord = null;
                var oClientToPKVendorClientDataList 
                    = new ClientToPKVendorClientDataList(ClientID);

                using (SqlCommand oCmd = new SqlCommand("GetClientToPKVendorClients", conn))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.AddWithValue("@ClientID", ClientID);


                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {

                        while (oReader.Read())
                        {
                            // The direct (int) cast requires PKVendorID to arrive as an int
                            // column. PKVendorClientID is parsed from its string form, so that
                            // column can be a uniqueidentifier or text holding a GUID.
                            oRecord = new ClientToPKVendorClientData
                            {
                                PKVendorID = (int) oReader["PKVendorID"],
                                PKVendorClientID = new Guid(oReader["PKVendorClientID"].ToString())
                            };
                            // The vendor's data access object is cast to RemoteDataAccessSQL so
                            // GetClientName can be called on it. A non-null object of another type
                            // throws InvalidCastException here.
                            RemoteDataAcessSQLTemp =
                                (RemoteDataAccessSQL)
                                    GetPKVendorDataAccess(oRecord.PKVendorID);
                            if (RemoteDataAcessSQLTemp != null)
                            {
                                oRecord.PKVendorClientName =
                                    RemoteDataAcessSQLTemp.GetClientName(
                                        oRecord.PKVendorClientID);
                            }
                            
                            // Covers both a vendor with no data access object and a vendor-side
                            // client whose name comes back empty. For example, PKVendorID 7 with
                            // no data access object leaves the name null, so the row shows "***
                            // Deleted ***".
                            if (string.IsNullOrEmpty(oRecord.PKVendorClientName))
                                oRecord.PKVendorClientName = "*** Deleted ***";

                            // The address lookup goes through its own wrapper call and receives
                            // conn2, rather than reusing conn, whose reader is still open on the
                            // outer query. It runs once per mapping row, so five vendor mappings
                            // mean five extra address queries.
                            m_oRetry.ExecuteWithRetry((conn2) =>
                            {
                                oRecord.ClientAddressToPKVendorClientAddresses =
                                    GetClientAddressToPKVendorClientAddress(conn2, ClientID, oRecord.PKVendorID,
                                        oRecord.PKVendorClientID);
                            });

                            oClientToPKVendorClientDataList.Add(oRecord);
                        }
                    }
                }
                return oClientToPKVendorClientDataList;
            });
        }

        /// <summary>
        /// Get a list of ClientAddressToPKVendorClientAddress for a particular ClientID
        /// </summary>
        private ClientAddressToPKVendorClientAddressList GetClientAddressToPKVendorClientAddress
            (SqlConnection oConn, Guid ClientID, int PKVendorID, Guid PKVendorClientID)
        {
            // Combines the local mapping rows from the database with address names from the
            // vendor's own data. The vendor addresses are loaded first into a dictionary keyed by
            // address ID, so each mapping row below needs a lookup rather than another query.
            RemoteDataAccessSQL RemoteDataAcessSQLTemp = null;
            ClientAddressToPKVendorClientAddress oRecord = null;
            var oClientAddressToPKVendorClientAddressList =
                new ClientAddressToPKVendorClientAddressList();
            DataSet dsClientAddressList = null;
            var dictClientAddressIDToName = new Dictionary<Guid, string>();


            RemoteDataAcessSQLTemp =
                (RemoteDataAccessSQL) GetPKVendorDataAccess(PKVendorID);
            if (RemoteDataAcessSQLTemp != null)
            {
                // If the vendor has no data access object, the dictionary stays empty and every
                // mapping row below gets the deleted marker.
                dsClientAddressList = RemoteDataAcessSQLTemp.GetClientAddressList(PKVendorClientID);
                if (dsClientAddressList.Tables != null && dsClientAddressList.Tables.Count > 0)
                {
                    foreach (DataRow row in dsClientAddressList.Tables[0].Rows)
                    {
                        // Dictionary.Add throws ArgumentException if the vendor's address table
                        // holds the same ID twice. A null Name is stored as an empty string, so
                        // that address counts as found and shows an empty name rather than the
                        // marker.
                        dictClientAddressIDToName
                            .Add((Guid)row["ID"],
                                row.IsNull("Name") ? string.Empty : row["Name"].ToString());
                    }
                }
            }


            // This command runs on oConn with no transaction attached.
            using (SqlCommand oCmd
                = new SqlCommand("GetClientsShipAddressesToPKVendorClientsShipAddresses", oConn))
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.Parameters.AddWithValue("@ClientID", ClientID);
                oCmd.Parameters.AddWithValue("@PKVendorID", PKVendorID);


                using (SqlDataReader oReader = oCmd.ExecuteReader())
                {

                    while (oReader.Read())
                    {
                        oRecord = new ClientAddressToPKVendorClientAddress
                        {
                            ShipAddressID = (Guid) oReader["ClientShipAddressID"],
                            ShipAddressName = oReader["Name"].ToString(),
                            PKVendorShipAddressID
                                = (Guid) oReader["PKVendorClientShipAddressID"]
                        };
                        // Example: a mapping row pointing at vendor address X finds X in the
                        // dictionary and copies its name. A row pointing at an address the vendor
                        // no longer returns gets "*** DELETED ***".
                        if (dictClientAddressIDToName.ContainsKey(oRecord.PKVendorShipAddressID))
                        {
                            oRecord.PKVendorShipAddressName 
                                = dictClientAddressIDToName[oRecord.PKVendorShipAddressID];
                        }
                        else
                        {
                            oRecord.PKVendorShipAddressName = "*** DELETED ***";
                        }

                        oClientAddressToPKVendorClientAddressList.Add(oRecord);
                    }
                }
            }
            return oClientAddressToPKVendorClientAddressList;
        }

        /// <summary>
        /// Save a ClientToPKVendorClientDataList
        /// </summary>
        public override void SaveClientToPKVendorClientDataList(ClientToPKVendorClientDataList list)
        {
            // A null list returns before any delete, so existing mappings are kept. An empty list,
            // by contrast, runs the deletes below and clears every mapping for that client.
            if (list == null)
                return;

            // This is a replace-all save: both mapping tables are cleared for the client and
            // rebuilt from the list. Everything shares one connection and transaction, so the
            // deletes and inserts stand or fall together.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // The deletes must come first. Run after the inserts, they would remove the rows
                // just added for this client.
                DeleteClientsToPKVendorClients(conn, list.ClientID, trans);
                DeleteClientsShipAddressesToPKVendorClientsShipAddresses
                    (conn, list.ClientID, trans);
                foreach (ClientToPKVendorClientData ctpvcRecord in list)
                {
                    // Ship address mappings are saved only when their parent vendor mapping was
                    // added, so a mapping rejected for empty IDs drops its addresses too. The
                    // return values of the Delete methods above are not checked.
                    if (AddClientsToPKVendorClients(conn, ctpvcRecord, list.ClientID, trans))
                    {
                        foreach (ClientAddressToPKVendorClientAddress ctpvcaRecord in
                            ctpvcRecord.ClientAddressToPKVendorClientAddresses)
                        {
                            // The vendor ID for each address row comes from the parent mapping,
                            // not from the address record.
                            AddClientsShipAddressesToPKVendorClientsShipAddresses
                                (conn, ctpvcaRecord, ctpvcRecord.PKVendorID, trans);
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Saves the ClientToPKVendorClient to the DataBase
        /// </summary>
        private bool AddClientsToPKVendorClients(SqlConnection oConn, 
            ClientToPKVendorClientData oRecord, Guid ClientID, SqlTransaction trans)
        {
            // A null record, or one whose HasEmptyIDs reports true, is skipped and reported as
            // false. That result tells the caller to skip the record's addresses as well.
            if (oRecord == null || oRecord.HasEmptyIDs())
                return false;

            const string procName = "AddClientsToPKVendorClients";
            using (SqlCommand oCmd = new SqlCommand(procName, oConn, trans))
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.Parameters.AddWithValue("@ClientID", ClientID);
                oCmd.Parameters.AddWithValue("@PKVendorID", oRecord.PKVendorID);
                oCmd.Parameters.AddWithValue("@PKVendorClientID", oRecord.PKVendorClientID);
                oCmd.ExecuteNonQuery();

                // True means only that the procedure ran without throwing; the number of affected
                // rows is not inspected.
                return true;
            }
        }

        /// <summary>
        /// Deletes all records in the ClientsToPKVendorClients with the matching ClientID
        /// </summary>
        private bool DeleteClientsToPKVendorClients(SqlConnection oConn, Guid ClientID, SqlTransaction trans)
        {
            // Removes every vendor mapping for the client. It returns true whenever the command
            // doesn't throw.
            const string procName = "DeleteClientsToPKVendorClients";
            using (SqlCommand oCmd = new SqlCommand(procName, oConn, trans))
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.Parameters.AddWithValue("@ClientID", ClientID);

                oCmd.ExecuteNonQuery();
                return true;
            }
        }

        /// <summary>
        /// Saves the ClientAddressToPKVendorClientAddress to the DataBase
        /// </summary>
        private bool AddClientsShipAddressesToPKVendorClientsShipAddresses
            (SqlConnection oConn, ClientAddressToPKVendorClientAddress oRecord, int PKVendorID, SqlTransaction trans)
        {
            // A null address record is skipped. Unlike the parent mapping, no empty-ID check is
            // made here.
            if (oRecord == null)
                return false;

            const string procName = "AddClientsShipAddressesToPKVendorClientsShipAddresses";
            using (SqlCommand oCmd = new SqlCommand(procName, oConn, trans))
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.Parameters.AddWithValue("@ClientShipAddressID", oRecord.ShipAddressID);
                oCmd.Parameters.AddWithValue("@PKVendorID", PKVendorID);
                oCmd.Parameters.AddWithValue
                    ("@PKVendorClientShipAddressID", oRecord.PKVendorShipAddressID);
                oCmd.ExecuteNonQuery();
            }

            return true;
        }

        /// <summary>
        /// Deletes all records in the ClientAddressToPKVendorClientAddress 
        /// related to the matching ClientID
        /// </summary>
        private bool DeleteClientsShipAddressesToPKVendorClientsShipAddresses
            (SqlConnection oConn, Guid ClientID, SqlTransaction trans)
        {
            // Clears the client's ship address mappings by client ID alone, across all vendors,
            // matching the replace-all save above.
            const string procName = "DeleteClientsShipAddressesToPKVendorClientsShipAddresses";
            using (SqlCommand oCmd = new SqlCommand(procName, oConn, trans))
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.Parameters.AddWithValue("@ClientID", ClientID);

                oCmd.ExecuteNonQuery();
                return true;
            }
        }

        #endregion //ClientToPKVendorClient

        #region RetrieveRecords

        /// <summary>
        /// Get all combined TrainingAreas with their TrainingGroups and TrainingLinks
        /// </summary>
        public override TrainingAreaList GetTrainingDataCombined()
        {
            // Returns the full tree, in which each area carries its groups and each group carries
            // its links.
            return GetTrainingAreasCombined();
        }

        /// <summary>
        /// Get all combined available TrainingAreas
        /// </summary>
        private TrainingAreaList GetTrainingAreasCombined()
        {
            // Issues one query for areas, one per area for groups and one per group for links: 3
            // areas with 4 groups each make 1 + 3 + 12 = 16 procedure calls. The nested calls run
            // inside this reader loop, each through its own wrapper call.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var trainingAreaList = new TrainingAreaList();
                using (SqlCommand oCmd = new SqlCommand("GetTrainingAreasCombined", conn))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            var area = new TrainingArea();

                            // IDs are copied as-is when present, so a row can carry an AreaID, a
                            // CustomAreaID, or both. A null column leaves the property at its
                            // default.
                            if (oReader["AreaID"] != DBNull.Value)
                                area.AreaID = Convert.ToInt32(oReader["AreaID"]);

                            if (oReader["CustomAreaID"] != DBNull.Value)
                                area.CustomAreaID = Convert.ToInt32(oReader["CustomAreaID"]);

                            // Name, sort order and status prefer the custom column and fall back
                            // to the standard one.
                            if (oReader["CustomName"] != DBNull.Value)
                                area.Name = Convert.ToString(oReader["CustomName"]);
                            else if (oReader["Name"] != DBNull.Value)
                                area.Name = Convert.ToString(oReader["Name"]);

                            // Code is the exception to that order. The standard Code wins, and
                            // CustomCode is used only when Code is null.
                            if (oReader["Code"] != DBNull.Value)
                                area.Code = Convert.ToString(oReader["Code"]);
                            else if (oReader["CustomCode"] != DBNull.Value)
                                area.Code = Convert.ToString(oReader["CustomCode"]);

                            if (oReader["CustomSortOrder"] != DBNull.Value)
                                area.SortOrder = Convert.ToInt32(oReader["CustomSortOrder"]);
                            else if (oReader["SortOrder"] != DBNull.Value)
                                area.SortOrder = Convert.ToInt32(oReader["SortOrder"]);

                            // Status columns are read as integers and cast to TrainingStatus. The
                            // cast doesn't check that the number is a defined member.
                            if (oReader["CustomStatus"] != DBNull.Value)
                                area.Status = 
                                    (TrainingStatus) Convert.ToInt32(oReader["CustomStatus"]);
                            else if (oReader["Status"] != DBNull.Value)
                                area.Status = (TrainingStatus)Convert.ToInt32(oReader["Status"]);

                            // Add the Training Groups to the Training Area
                            area.Groups = GetTrainingGroupsCombined(area);

                            trainingAreaList.Add(area);
                        }
                    }
                }
                return trainingAreaList;
            });            
        }

        /// <summary>
        /// Get a TrainingGroupList for a specific AreaID or CustomAreaID
        /// </summary>
        private TrainingGroupList GetTrainingGroupsCombined(TrainingArea Area)
        {
            // Groups are filtered by AreaID when it is positive, otherwise by CustomAreaID. A null
            // area, or one with neither ID above zero, calls the procedure with no filter
            // parameter.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var oGroupList = new TrainingGroupList();
                using (SqlCommand oCmd = new SqlCommand("GetTrainingGroupsCombined", conn))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    // Add the Area Param
                    if (Area != null && Area.AreaID > 0)
                        oCmd.Parameters.AddWithValue("@AreaID", Area.AreaID);
                    else if (Area != null && Area.CustomAreaID > 0)
                        oCmd.Parameters.AddWithValue("@CustomAreaID", Area.CustomAreaID);

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            TrainingGroup group = new TrainingGroup();

                            if (oReader["GroupID"] != DBNull.Value)
                                group.GroupID = Convert.ToInt32(oReader["GroupID"]);

                            if (oReader["CustomGroupID"] != DBNull.Value)
                                group.CustomGroupID = Convert.ToInt32(oReader["CustomGroupID"]);

                            // Groups merge the same way as areas: a custom name, sort order or
                            // status wins over the standard column.
                            if (oReader["CustomName"] != DBNull.Value)
                                group.Name = Convert.ToString(oReader["CustomName"]);
                            else if (oReader["Name"] != DBNull.Value)
                                group.Name = Convert.ToString(oReader["Name"]);

                            if (oReader["CustomSortOrder"] != DBNull.Value)
                                group.SortOrder = Convert.ToInt32(oReader["CustomSortOrder"]);
                            else if (oReader["SortOrder"] != DBNull.Value)
                                group.SortOrder = Convert.ToInt32(oReader["SortOrder"]);

                            if (oReader["CustomStatus"] != DBNull.Value)
                                group.Status = (TrainingStatus) 
                                    Convert.ToInt32(oReader["CustomStatus"]);
                            else if (oReader["Status"] != DBNull.Value)
                                group.Status = (TrainingStatus)Convert.ToInt32(oReader["Status"]);

                            // Add the Training Links to the Training Group
                            group.Links = GetTrainingLinksCombined(group);

                            oGroupList.Add(group);
                        }
                    }
                }

                return oGroupList;
            });
        }

        /// <summary>
        /// Get a TrainingLinkList for a specific GroupID or CustomGroupID
        /// </summary>
        private TrainingLinkList GetTrainingLinksCombined(TrainingGroup Group)
        {
            // Filtering matches the group query: GroupID first, then CustomGroupID, otherwise no
            // parameter. Links are leaves, so no further queries follow.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var oLinkList = new TrainingLinkList();
                using (SqlCommand oCmd = new SqlCommand("GetTrainingLinksCombined", conn))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    if (Group != null && Group.GroupID > 0)
                        oCmd.Parameters.AddWithValue("@GroupID", Group.GroupID);
                    else if (Group != null && Group.CustomGroupID > 0)
                        oCmd.Parameters.AddWithValue("@CustomGroupID", Group.CustomGroupID);

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            TrainingLink link = new TrainingLink();

                            if (oReader["LinkID"] != DBNull.Value)
                                link.LinkID = Convert.ToInt32(oReader["LinkID"]);

                            if (oReader["CustomLinkID"] != DBNull.Value)
                                link.CustomLinkID = Convert.ToInt32(oReader["CustomLinkID"]);

                            if (oReader["CustomName"] != DBNull.Value)
                                link.Name = Convert.ToString(oReader["CustomName"]);
                            else if (oReader["Name"] != DBNull.Value)
                                link.Name = Convert.ToString(oReader["Name"]);

                            // The URL follows the same rule: CustomLink when present, otherwise
                            // Link.
                            if (oReader["CustomLink"] != DBNull.Value)
                                link.Link = Convert.ToString(oReader["CustomLink"]);
                            else if (oReader["Link"] != DBNull.Value)
                                link.Link = Convert.ToString(oReader["Link"]);

                            if (oReader["CustomSortOrder"] != DBNull.Value)
                                link.SortOrder = Convert.ToInt32(oReader["CustomSortOrder"]);
                            else if (oReader["SortOrder"] != DBNull.Value)
                                link.SortOrder = Convert.ToInt32(oReader["SortOrder"]);

                            if (oReader["CustomStatus"] != DBNull.Value)
                                link.Status = (TrainingStatus) 
                                    Convert.ToInt32(oReader["CustomStatus"]);
                            else if (oReader["Status"] != DBNull.Value)
                                link.Status = (TrainingStatus)Convert.ToInt32(oReader["Status"]);

                            oLinkList.Add(link);
                        }
                    }
                }
                return oLinkList;
            });
        }

        /// <summary>
        /// Get all available TrainingAreas
        /// </summary>
        public override TrainingAreaList GetTrainingAreas()
        {
            // Runs the same procedure as GetTrainingAreasCombined but doesn't fetch groups, so it
            // costs a single query. Row mapping is left to SetStandardData, and to SetCustomData
            // only when CustomAreaID is not null.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var trainingAreaList = new TrainingAreaList();
                using (SqlCommand oCmd = new SqlCommand("GetTrainingAreasCombined", conn))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            var oTA = new TrainingArea();
                            oTA.SetStandardData(oReader);

                            if (oReader["CustomAreaID"] != DBNull.Value)
                            {
                                oTA.CustomAreaID = Convert.ToInt32(oReader["CustomAreaID"]);
                                // Custom values are applied after the standard ones, so whatever
                                // SetCustomData sets replaces the standard values.
                                oTA.SetCustomData(oReader);
                            }

                            trainingAreaList.Add(oTA);
                        }
                    }
                }
                return trainingAreaList;
            });
        }

        /// <summary>
        /// Get a TrainingGroupList for a specific AreaID or CustomAreaID
        /// </summary>
        public override TrainingGroupList GetTrainingGroups(int AreaID, int CustomAreaID)
        {
            // The filter is chosen as in GetTrainingGroupsCombined: an AreaID above zero wins. If
            // both IDs are zero or negative, no filter is sent.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var groupList = new TrainingGroupList();
                using (SqlCommand oCmd = new SqlCommand("GetTrainingGroupsCombined", conn))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    // Add the Area Param
                    if (AreaID > 0)
                        oCmd.Parameters.AddWithValue("@AreaID", AreaID);
                    else if (CustomAreaID > 0)
                        oCmd.Parameters.AddWithValue("@CustomAreaID", CustomAreaID);

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            var oTG = new TrainingGroup();
                            oTG.SetStandardData(oReader);

                            // Add custom data if available
                            if (oReader["CustomGroupID"] != DBNull.Value)
                            {
                                oTG.CustomGroupID = Convert.ToInt32(oReader["CustomGroupID"]);
                                oTG.SetCustomData(oReader);
                            }
                            
                            groupList.Add(oTG);
                        }
                    }
                }
                return groupList;
            });
        }

        /// <summary>
        /// Get a TrainingLinkList for a specific GroupID or CustomGroupID
        /// </summary>
        public override TrainingLinkList GetTrainingLinks(int GroupID, int CustomGroupID)
        {
            // A GroupID above zero wins over CustomGroupID. Each link gets standard data first,
            // then custom data on top when CustomLinkID is present.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var linkList = new TrainingLinkList();
                using (SqlCommand oCmd = new SqlCommand("GetTrainingLinksCombined", conn))
                {
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    if (GroupID > 0)
                        oCmd.Parameters.AddWithValue("@GroupID", GroupID);
                    else if (CustomGroupID > 0)
                        oCmd.Parameters.AddWithValue("@CustomGroupID", CustomGroupID);

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            var oTL = new TrainingLink();
                            oTL.SetStandardData(oReader);

                            // Add the custom data if available
                            if (oReader["CustomLinkID"] != DBNull.Value)
                            {
                                oTL.CustomLinkID = Convert.ToInt32(oReader["CustomLinkID"]);
                                oTL.SetCustomData(oReader);
                            }
                            
                            linkList.Add(oTL);
                        }
                    }
                }
                return linkList;
            });
        }

        #endregion //RetrieveRecords

        #region UpdateRecords

        /// <summary>
        /// Update a Custom TrainingArea
        /// </summary>
        public override int UpdateCustomTrainingArea(TrainingArea Area)
        {
            // Decides between deleting and inserting or updating an area's custom row. It returns
            // the procedure's scalar result, or 0 for null input and on every delete path.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                var rtnVal = 0;
                if (Area == null)
                    return rtnVal;

                // Determine if record can be insert, updated, or deleted
                if (Area.HasData())
                {
                    // Default data, Delete any previous user custom data
                    if (Area.AreaID == 0 && Area.Status == TrainingStatus.System)
                    {
                        // A record with no standard AreaID but System status is treated as default
                        // data, so its custom row is removed and 0 returned. Example: AreaID 0,
                        // CustomAreaID 12 and Status System delete custom area 12.
                        DeleteCustomTrainingArea(Area.CustomAreaID, conn, trans);
                        return rtnVal;
                    }

                    // Insert/Update user customized data
                    using (SqlCommand oCmd = new SqlCommand("UpdateCustomTrainingArea", conn, trans))
                    {
                        oCmd.CommandTimeout = CommandTimeOut;
                        oCmd.CommandType = CommandType.StoredProcedure;

                        // Only values that are set are sent: IDs above zero, a non-empty name and
                        // code, a status other than NotSet, and a non-null sort order. Anything
                        // omitted is left to the procedure.
                        if (Area.CustomAreaID > 0)
                            oCmd.Parameters.AddWithValue("@CustomAreaID", Area.CustomAreaID);
                        if (Area.AreaID > 0)
                            oCmd.Parameters.AddWithValue("@AreaID", Area.AreaID);
                        if (!string.IsNullOrEmpty(Area.Name))
                            oCmd.Parameters.AddWithValue("@Name", Area.Name);
                        if (!string.IsNullOrEmpty(Area.Code))
                            oCmd.Parameters.AddWithValue("@Code", Area.Code);
                        if (Area.Status != TrainingStatus.NotSet)
                            oCmd.Parameters.AddWithValue("@Status", Area.Status);
                        if (Area.SortOrder != null)
                            oCmd.Parameters.AddWithValue("@SortOrder", Area.SortOrder.Value);

                        // The first column of the first row becomes the return value.
                        // Convert.ToInt32 turns a null result, such as no rows, into 0.
                        rtnVal = Convert.ToInt32(oCmd.ExecuteScalar());
                        // The user's last server update is recorded in the same transaction after
                        // the write, so a rollback undoes both.
                        UpdateUsersLastServerUpdate(conn, false, trans);
                    }
                    return rtnVal;
                }

                // Empty record, Delete only
                DeleteCustomTrainingArea(Area.CustomAreaID, conn, trans);

                // Reaching here means HasData was false, so the custom row was deleted and 0 is
                // returned.
                return rtnVal;
            });
        }

        /// <summary>
        /// Update a Custom TrainingGroup record
        /// </summary>
        public override int UpdateCustomTrainingGroup(
            int AreaID, int CustomAreaID, TrainingGroup Group)
        {
            // Follows the same flow as UpdateCustomTrainingArea, with the parent area's IDs passed
            // separately from the group.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int rtnVal = 0;
                if (Group == null)
                    return rtnVal;

                // Determine if record can be insert, updated, or deleted
                if (Group.HasData())
                {
                    // Default data, Delete any previous user custom data
                    if (Group.GroupID == 0 && Group.Status == TrainingStatus.System)
                    {
                        // A group with no standard GroupID but System status counts as default
                        // data: its custom row is deleted and 0 returned.
                        DeleteCustomTrainingGroup(Group.CustomGroupID, conn, trans);
                        return rtnVal;
                    }

                    // Insert/Update user customized data
                    using (SqlCommand oCmd = new SqlCommand("UpdateCustomTrainingGroup", conn, trans))
                    {
                        oCmd.CommandTimeout = CommandTimeOut;
                        oCmd.CommandType = CommandType.StoredProcedure;

                        if (Group.CustomGroupID > 0)
                            oCmd.Parameters.AddWithValue("@CustomGroupID", Group.CustomGroupID);
                        if (Group.GroupID > 0)
                            oCmd.Parameters.AddWithValue("@GroupID", Group.GroupID);
                        // The parent is sent as AreaID when positive, otherwise as CustomAreaID.
                        // Unlike areas, groups send no code parameter.
                        if (AreaID > 0)
                            oCmd.Parameters.AddWithValue("@AreaID", AreaID);
                        else if (CustomAreaID > 0)
                            oCmd.Parameters.AddWithValue("@CustomAreaID", CustomAreaID);
                        if (!string.IsNullOrEmpty(Group.Name))
                            oCmd.Parameters.AddWithValue("@Name", Group.Name);
                        if (Group.Status != TrainingStatus.NotSet)
                            oCmd.Parameters.AddWithValue("@Status", Group.Status);
                        if (Group.SortOrder != null)
                            oCmd.Parameters.AddWithValue("@SortOrder", Group.SortOrder.Value);

                        // The procedure's scalar result is returned, and a null result becomes 0.
                        // The server update stamp that follows shares the transaction.
                        rtnVal = Convert.ToInt32(oCmd.ExecuteScalar());
                        UpdateUsersLastServerUpdate(conn, false, trans);
                    }
                    return rtnVal;
                }

                // Empty record, Delete only
                DeleteCustomTrainingGroup(Group.CustomGroupID, conn, trans);

                // HasData was false, so only the delete ran and 0 is returned.
                return rtnVal;
            });
        }

        #endregion //UpdateRecords
    }
}
