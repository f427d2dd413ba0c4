/*
 * Reads and writes installer records, client-to-installer charge links, client lockups, service
 * orders, quote contact data and a few quote totals against SQL Server. Almost every method passes
 * a lambda to m_oRetry.ExecuteWithRetry, which supplies the SqlConnection (and, in the
 * two-argument form used by the save and delete methods, a SqlTransaction that each command is
 * bound to); the lambda builds its result and returns it through the call. Reads either map
 * SqlDataReader rows onto library objects or fill a DataSet with SqlDataAdapter. Writes either
 * delete all rows for a key and insert fresh ones, or select the existing row and let
 * SqlCommandBuilder produce the UPDATE or INSERT. GetAllInstallers goes to
 * m_oResourceSchedulingDataAccess, and the line-item and BOM lookups go to static helpers on
 * RemoteDataAccessSQLStatic.
 */
#region Using Statements

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using ResourceSchedulingDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion
namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>This class is the actual implementation of the RemoteDataAccessSQL class</summary>
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        #region Overriden from ARemoteDataAccessSQL
        /// <summary>
        /// Returns whatever result sets dbo.GetSumOfLineItems produces for the quote, asking for
        /// child-quote kinds to be included only when they appear in TypesList; TypesList must not
        /// be null, since Contains is called on it.
        /// </summary>
        public override DataSet SumOfLineItems(Guid oQuoteID, List<ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes> TypesList)
        {
            // The DataSet is created inside the lambda, so each time the body runs it starts with
            // no tables.
            return this.m_oRetry.ExecuteWithRetry(conn =>
            {
                DataSet ds = new DataSet();
                using (SqlCommand cmd = new SqlCommand(@"dbo.GetSumOfLineItems", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@QuoteID", oQuoteID);
                    // Each include flag is sent only when its type is in the list, so an absent
                    // type omits the parameter and leaves it to the procedure's own default. For
                    // example, {Return, Credit} sends @QuoteID, @IncludeReturns = 1 and
                    // @IncludeCredits = 1, and no @IncludeContractAdjustments.
                    if (TypesList.Contains(ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.Return))
                    {
                        cmd.Parameters.AddWithValue("@IncludeReturns", 1);
                    }
                    if (TypesList.Contains(ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.ContractAdjustment))
                    {
                        cmd.Parameters.AddWithValue("@IncludeContractAdjustments", 1);
                    }
                    if (TypesList.Contains(ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes.Credit))
                    {
                        cmd.Parameters.AddWithValue("@IncludeCredits", 1);
                    }

                    // Fill adds one DataTable per result set the procedure returns, with default
                    // table names.
                    SqlDataAdapter dataAdapter = new SqlDataAdapter(cmd);
                    dataAdapter.Fill(ds);
                }

                return ds;
            });
        }

        /// <summary>
        /// Counts the child quotes of type eType linked to the parent quote oQuoteID.
        /// </summary>
        public override int QuoteChildCountByChildType(Guid oQuoteID, ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes eType)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
            {
                // QuotesToQuotes links each child quote row in Quotes (QuoteID = ChildQuoteID) to
                // its parent; ChildType is compared with the enum's integer value.
                string cmdString = @"SELECT Count(*) FROM Quotes ";
                cmdString += @" INNER JOIN QuotesToQuotes on QuoteID = ChildQuoteID ";
                cmdString += @" WHERE ChildType = @ChildType AND ParentQuoteID = @ParentQuoteID";

                using (SqlCommand cmd = new SqlCommand(cmdString, conn))
                {
                    cmd.Parameters.AddWithValue("@ChildType", (int)eType);
                    cmd.Parameters.AddWithValue("@ParentQuoteID", oQuoteID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // Returns 0 when no row comes back or the value is NULL, so callers always
                        // get a number.
                        if (reader.Read() && !reader.IsDBNull(0))
                        {
                            return reader.GetInt32(0);
                        }
                    }
                }

                return 0;
            });
        }
        #endregion
        
        #region Installer(s) Methods
        /// <summary>
        /// Goes straight to the resource scheduling data access object, without the m_oRetry
        /// wrapper the other methods use.
        /// </summary>
        public override ZALDETIA.CommonLibrary.InstallerList GetAllInstallers()
        {
            return m_oResourceSchedulingDataAccess.GetAllInstallers();
        }

        /// <summary>
        /// Returns every client linked to the installer, with the client's name and integration ID
        /// and the link's charges and installer type, in a table named "ClientsToInstallers".
        /// </summary>
        public override DataSet GetInstallerClientList(Guid InstallerID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    // The inner join drops link rows whose ClientID has no matching Clients row.
                    string cmdString = @"select C.ClientName, C.IntegrationID, CTI.Charge, CTI.CustomerCharge, CTI.ClientID, CTI.ManufacturerCharge, CTI.InstallerType from ClientsToInstallers CTI INNER JOIN Clients C ON CTI.ClientID = C.ClientID where InstallerID = @InstallerID";
                    DataSet dsApp = new DataSet();
                    using (SqlCommand cmCmd = new SqlCommand(cmdString, conn))
                    {
                        cmCmd.Parameters.AddWithValue("@InstallerID", InstallerID);
                        cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        cmCmd.CommandType = System.Data.CommandType.Text;
                        SqlDataAdapter daApp = new SqlDataAdapter(cmCmd);
                        daApp.Fill(dsApp, "ClientsToInstallers");
                    }

                    return dsApp;
                }
            );
        }
        
        /// <summary>
        /// Collects the ClientID values returned by the GetAllClientInstallersClientIDs procedure,
        /// in the order the procedure returns them.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetAllClientInstallersClientIDs()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    List<Guid> clientList = new List<Guid>();

                    using (SqlCommand cmd = new SqlCommand("GetAllClientInstallersClientIDs", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;

                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // NULL ClientIDs are skipped, so the list holds only real Guids; a
                                // duplicate value from the procedure is added once per row.
                                if (reader["ClientID"] != DBNull.Value)
                                {
                                    clientList.Add((Guid)reader["ClientID"]);
                                }
                            }
                        }
                    }

                    return clientList;
                }
            );
        }

        /// <summary>
        /// True when at least one ClientsToInstallers row has this ClientID.
        /// </summary>
        public override System.Boolean GetWhetherClientAssociatedWithInstaller(Guid gClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    Boolean bIsClientAssociatedWithInstaller = false;

                    // An empty Guid returns false without querying the database.
                    if (gClientID != Guid.Empty)
                    {
                        // TOP 1 1 stops at the first match and returns a constant, so no column
                        // data is read.
                        string cmdString = @"SELECT TOP 1 1 FROM ClientsToInstallers WHERE ClientID = @ClientID";

                        using (SqlCommand cmCmd = new SqlCommand(cmdString, conn))
                        {

                            SqlParameter parm = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                            parm.Value = gClientID;
                            cmCmd.Parameters.Add(parm);                
                        
                            cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                            cmCmd.CommandType = System.Data.CommandType.Text;

                            using (SqlDataReader reader = cmCmd.ExecuteReader())
                            {
                                // Read() is true exactly when a row came back, which is the
                                // answer.
                                bIsClientAssociatedWithInstaller = reader.Read();
                            }
                        }
                    }

                    return bIsClientAssociatedWithInstaller;
                }
            );
        }
        
        /// <summary>
        /// Builds one ClientInstallers object per link between this client and an installer, with
        /// the installer's name and the link's charges; an empty Guid gives an empty list without
        /// querying.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientInstallersList GetInstallerClientCharges(Guid gClientID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    ZALDETIA.CommonLibrary.ClientInstallersList oList = new ZALDETIA.CommonLibrary.ClientInstallersList();

                    if (gClientID != Guid.Empty)
                    {
                        // The join to Installers supplies InstallerName; links whose installer row
                        // is missing are not returned.
                        string cmdString = "select I.InstallerID, I.InstallerName";
                        cmdString += ", CTI.Charge, CTI.CustomerCharge, CTI.ClientID, CTI.ManufacturerCharge, CTI.InstallerType";
                        cmdString += " from ClientsToInstallers CTI";
                        cmdString += " INNER JOIN Installers I ON CTI.InstallerID = I.InstallerID";
                        cmdString += " where ClientID = @ClientID";

                        using (SqlCommand cmCmd = new SqlCommand(cmdString, conn))
                        {
                            SqlParameter parm = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                            parm.Value = gClientID;

                            cmCmd.Parameters.Add(parm);
                            cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                            cmCmd.CommandType = System.Data.CommandType.Text;

                            using (SqlDataReader reader = cmCmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    ZALDETIA.CommonLibrary.ClientInstallers oCI = new ZALDETIA.CommonLibrary.ClientInstallers();

                                    // Each column is copied only when not NULL, so a NULL leaves
                                    // that property at whatever value a new ClientInstallers has.
                                    if (reader["InstallerID"] != System.DBNull.Value)
                                        oCI.InstallerID = (Guid)reader["InstallerID"];

                                    if (reader["ClientID"] != System.DBNull.Value)
                                        oCI.ClientID = (Guid)reader["ClientID"];

                                    if (reader["InstallerName"] != System.DBNull.Value)
                                        oCI.InstallerName = (string)reader["InstallerName"];

                                    if (reader["Charge"] != System.DBNull.Value)
                                        oCI.Charge = System.Convert.ToDouble(reader["Charge"]);

                                    // CustomerCharge and ManufacturerCharge are stored as integers
                                    // while Charge keeps its fraction; Convert.ToInt32 rounds a
                                    // fractional value to the nearest integer with ties going to
                                    // the even one, so 2.5 becomes 2 and 3.5 becomes 4.
                                    if (reader["CustomerCharge"] != System.DBNull.Value)
                                        oCI.CustomerCharge = System.Convert.ToInt32(reader["CustomerCharge"]);

                                    if (reader["ManufacturerCharge"] != System.DBNull.Value)
                                        oCI.ManufacturerCharge = System.Convert.ToInt32(reader["ManufacturerCharge"]);

                                    // The stored number is cast to InstallationLineType as is; a
                                    // value with no matching enum member is kept as that number.
                                    if (reader["InstallerType"] != System.DBNull.Value)
                                        oCI.InstallerType = (CommonLibrary.InstallationLineType)System.Convert.ToInt32(reader["InstallerType"]);

                                    oList.Add(oCI);
                                }
                            }
                        }
                    }

                    return oList;
                }
            );
        }

        /// <summary>
        /// Inserts the installer if no row has its ID, otherwise overwrites the name, address and
        /// contact columns of the existing row.
        /// </summary>
        public override void SaveInstaller(ZALDETIA.CommonLibrary.Installer InstallerToSave)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Loading the row through a DataAdapter lets SqlCommandBuilder generate the UPDATE
                // or INSERT that da.Update runs below.
                string cmdString = "select * from Installers where InstallerID = @InstallerID";
                using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@InstallerID", InstallerToSave.ID);
                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    
                    // AddWithKey loads the primary key into the table schema; SqlCommandBuilder
                    // needs key information to build the UPDATE command.
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    // The builder is never read, but creating it attaches it to the adapter, which
                    // is how da.Update gets its INSERT and UPDATE commands.
                    SqlCommandBuilder cBuilder = new SqlCommandBuilder(da);
                    DataSet ds = new DataSet();
                    da.Fill(ds, "Installers");

                    // With the ID in the WHERE clause, at most the first returned row is edited;
                    // InstallerID itself is not changed on update.
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        ds.Tables[0].Rows[0]["InstallerName"] = InstallerToSave.Name;
                        ds.Tables[0].Rows[0]["Address1"] = InstallerToSave.Address1;
                        ds.Tables[0].Rows[0]["Address2"] = InstallerToSave.Address2;
                        ds.Tables[0].Rows[0]["City"] = InstallerToSave.City;
                        ds.Tables[0].Rows[0]["State"] = InstallerToSave.State;
                        ds.Tables[0].Rows[0]["Zip"] = InstallerToSave.Zip;
                        ds.Tables[0].Rows[0]["Phone"] = InstallerToSave.Phone;
                        ds.Tables[0].Rows[0]["Fax"] = InstallerToSave.Fax;
                        ds.Tables[0].Rows[0]["Email"] = InstallerToSave.Email;
                    }
                    else
                    {
                        // New rows get the caller's ID, so a later save with the same ID takes the
                        // update branch.
                        DataRow dr = ds.Tables[0].NewRow();
                        dr["InstallerID"] = InstallerToSave.ID;
                        dr["InstallerName"] = InstallerToSave.Name;
                        dr["Address1"] = InstallerToSave.Address1;
                        dr["Address2"] = InstallerToSave.Address2;
                        dr["City"] = InstallerToSave.City;
                        dr["State"] = InstallerToSave.State;
                        dr["Zip"] = InstallerToSave.Zip;
                        dr["Phone"] = InstallerToSave.Phone;
                        dr["Fax"] = InstallerToSave.Fax;
                        dr["Email"] = InstallerToSave.Email;
                        ds.Tables[0].Rows.Add(dr);
                    }
                    // Update sends only rows whose state changed: one UPDATE for the edited row or
                    // one INSERT for the added one.
                    da.Update(ds, "Installers");
                }
            });
        }

        /// <summary>
        /// Replaces all client links of one installer with the rows in the first table of
        /// dsSaveData, then calls UpdateUsersLastServerUpdate in the same transaction.
        /// </summary>
        public override void SaveClientsToInstallers(Guid InstallerID, DataSet dsSaveData)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Existing links are removed first, so the links left afterwards are exactly the
                // ones in dsSaveData; a client absent from the new data loses its link.
                string cmdString = "delete from ClientsToInstallers where InstallerID = @InstallerID";
                using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@InstallerID", InstallerID);
                    cmd.ExecuteNonQuery();
                }

                // WHERE 1 = 0 returns no rows but gives the adapter the table's columns and key,
                // which the command builder needs to generate the INSERT.
                cmdString = "select * from ClientsToInstallers where 1 = 0";
                using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    SqlDataAdapter da = new SqlDataAdapter(cmd);
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    SqlCommandBuilder cBuilder = new SqlCommandBuilder(da);
                    DataSet ds = new DataSet();
                    da.Fill(ds, "ClientsToInstallers");
                    // When dsSaveData is null, nothing is inserted and the installer ends up with
                    // no client links.
                    if (dsSaveData != null)
                    {
                        for (int i = 0; i < dsSaveData.Tables[0].Rows.Count; i++)
                        {
                            DataRow dr = ds.Tables["ClientsToInstallers"].NewRow();
                            dr["ClientID"] = dsSaveData.Tables[0].Rows[i]["ClientID"];
                            // The InstallerID of every inserted row comes from the parameter, not
                            // from dsSaveData, so rows there cannot attach clients to another
                            // installer. For example, three rows in dsSaveData insert three links,
                            // all for InstallerID.
                            dr["InstallerID"] = InstallerID;
                            dr["Charge"] = dsSaveData.Tables[0].Rows[i]["Charge"];
                            dr["CustomerCharge"] = dsSaveData.Tables[0].Rows[i]["CustomerCharge"];
                            dr["ManufacturerCharge"] = dsSaveData.Tables[0].Rows[i]["ManufacturerCharge"];
                            dr["InstallerType"] = dsSaveData.Tables[0].Rows[i]["InstallerType"];
                            ds.Tables[0].Rows.Add(dr);
                        }
                    }
                            
                    da.Update(ds, "ClientsToInstallers");
                }

                // Runs on the same connection and transaction after the links are written.
                UpdateUsersLastServerUpdate(conn, true, trans);
            });
        }

        /// <summary>
        /// Removes the installer together with all of its client links.
        /// </summary>
        public override void DeleteInstaller(Guid InstallerID)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // The link rows are deleted first, so no ClientsToInstallers row is left pointing
                // at the installer removed in the next step.
                string cmdString = "delete from ClientsToInstallers where InstallerID = @InstallerID";
                using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@InstallerID", InstallerID);
                    cmd.ExecuteNonQuery();
                }

                // Deleting an ID that does not exist affects no rows and raises no error.
                cmdString = "delete from Installers where InstallerID = @InstallerID";
                using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@InstallerID", InstallerID);
                    cmd.ExecuteNonQuery();
                }
            });
        }
        #endregion

        #region Client Installation
        /// <summary>
        /// Returns the Installation value of the client, or 0 when the ID is empty, no client row
        /// matches or the column is NULL.
        /// </summary>
        public override int GetClientInstallation(Guid ClientID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    int iInstallation = 0;

                    // An empty Guid returns 0 without querying.
                    if (ClientID != Guid.Empty)
                    {
                        string cmdString = "Select Installation from Clients where ClientID = @ClientID";
                        using (SqlCommand cmCmd = new SqlCommand(cmdString, conn))
                        {
                            SqlParameter parm;
                            parm = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                            parm.Value = ClientID;
                            cmCmd.Parameters.Add(parm);

                            cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                            cmCmd.CommandType = System.Data.CommandType.Text;

                            using (SqlDataReader reader = cmCmd.ExecuteReader())
                            {
                                // If several rows came back, the last non-NULL value read is the
                                // one returned.
                                while (reader.Read())
                                {
                                    if (reader["Installation"] != System.DBNull.Value)
                                        iInstallation = Convert.ToInt32(reader["Installation"]);
                                }
                            }
                        }
                    }
                    return iInstallation;
                }
            );
        }
        #endregion
        
        #region Client Order Integration

        /// <summary>
        /// Returns the order-integration assembly, class and caption configured for the client by
        /// the GetClientOrderIntegrationData procedure.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientOrderIntegrationData GetClientOrderIntegrationData(Guid clientID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    ZALDETIA.CommonLibrary.ClientOrderIntegrationData oData = new ZALDETIA.CommonLibrary.ClientOrderIntegrationData();
                    // ClientID is set before the query, so the result carries the requested ID
                    // even when the procedure returns no row.
                    oData.ClientID = clientID;

                    SqlCommand cmd = new SqlCommand(@"GetClientOrderIntegrationData", conn);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ClientID", clientID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // Only the first row is read; NULL columns leave those properties at their
                        // defaults.
                        if (reader.Read())
                        {
                            if (reader["OrderIntegrationAssembly"] != System.DBNull.Value)
                                oData.OrderIntegrationAssembly = (string)reader["OrderIntegrationAssembly"];
                            if (reader["OrderIntegrationClass"] != System.DBNull.Value)
                                oData.OrderIntegrationClass = (string)reader["OrderIntegrationClass"];
                            if (reader["OrderIntegrationCaption"] != System.DBNull.Value)
                                oData.OrderIntegrationCaption = (string)reader["OrderIntegrationCaption"];
                        }
                    }

                    return oData;
                }
            );
        }
        #endregion
        
        #region Custom Query, Custom Report (implemented in SQlRemDALVS2005)
        /// <summary>
        /// Same as the two-argument overload with CommandType.Text.
        /// </summary>
        public override System.Data.DataSet GetDataSetFromQuery(string SqlQuery)
        {
            return this.GetDataSetFromQuery(SqlQuery, System.Data.CommandType.Text);
        }
        
        /// <summary>
        /// Executes the caller's command text as is, as text or as a stored procedure name
        /// depending on eType, and returns every result set it produces.
        /// </summary>
        public override System.Data.DataSet GetDataSetFromQuery(string SqlQuery, CommandType eType)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    DataSet ds = new DataSet();
                    using (SqlCommand cmCmd = new SqlCommand(SqlQuery, conn))
                    {
                        cmCmd.CommandType = eType;
                        cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        SqlDataAdapter daApp = new SqlDataAdapter(cmCmd);
                        // The first result set becomes table "CustomQuery"; further sets are named
                        // by Fill with a number appended, such as "CustomQuery1" and
                        // "CustomQuery2".
                        daApp.Fill(ds, "CustomQuery");
                    }

                    return ds;
                }
            );
        }

        public override DataSet GetDataSetFromLicensedProcedure(string procedure, int iLicenseID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    DataSet ds = new DataSet();
                    using (SqlCommand cmCmd = new SqlCommand(procedure, conn))
                    {
                        // No CommandTimeout is set here, so the SqlCommand default timeout of 30
                        // seconds applies instead of CommandTimeOut.
                        cmCmd.CommandType = CommandType.StoredProcedure;
                        cmCmd.Parameters.AddWithValue("@LicenseID", iLicenseID);

                        SqlDataAdapter daApp = new SqlDataAdapter(cmCmd);
                        daApp.Fill(ds, "CustomQuery");
                    }

                    return ds;
                }
            );
        }
        #endregion
        
        #region Utility Methods
        /// <summary>
        /// Returns the client's lockup settings, or null when the client has no ClientsLockup row.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientsLockup GetClientsLockup(Guid gClientID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    // oCL stays null unless a row is read, which is how callers tell "no lockup
                    // row" apart from a row of defaults.
                    ZALDETIA.CommonLibrary.ClientsLockup oCL = null;

                    string cmdString = "select CL.* from ClientsLockup CL "
                                     + " WHERE CL.ClientID = @ClientID";

                    using (SqlCommand cmd = new SqlCommand(cmdString, conn))
                    {
                        cmd.Parameters.AddWithValue("@ClientID", gClientID);
                        cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        cmd.CommandType = CommandType.Text;

                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            // Each row replaces oCL with a new object, so with several rows the
                            // last one wins.
                            while (reader.Read())
                            {
                                oCL = new ZALDETIA.CommonLibrary.ClientsLockup();
                                oCL.ClientID = gClientID;
                                if (reader["Lockup"] != DBNull.Value)
                                {
                                    oCL.Lockup = (ZALDETIA.CommonLibrary.Lockup)Convert.ToInt32(reader["Lockup"]);
                                }
                                else
                                {
                                    // NULL columns get fixed defaults: Lockup.None, a cost of 0
                                    // and DateTime.MinValue as the expiration date.
                                    oCL.Lockup = ZALDETIA.CommonLibrary.Lockup.None;
                                }
                                if (reader["Cost"] != DBNull.Value)
                                {
                                    oCL.Cost = Convert.ToDouble(reader["Cost"]);
                                }
                                else
                                {
                                    oCL.Cost = 0;
                                }
                                if (reader["ExpirationDate"] != DBNull.Value)
                                {
                                    oCL.ExpirationDate = Convert.ToDateTime(reader["ExpirationDate"]);
                                }
                                else
                                {
                                    oCL.ExpirationDate = DateTime.MinValue;
                                }
                            }
                        }
                    }

                    return oCL;
                }
            );
        }

        /// <summary>
        /// Replaces the client's ClientsLockup row with one built from oCL; oCL must not be null.
        /// </summary>
        public override void SaveClientsLockup(ZALDETIA.CommonLibrary.ClientsLockup oCL)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    // Any existing rows for the client are deleted first, so afterwards the client
                    // has exactly one lockup row.
                    string cmdString = "delete from ClientsLockup where ClientID = @ClientID";

                    using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.AddWithValue("@ClientID", oCL.ClientID);
                        cmd.ExecuteNonQuery();
                    }

                    // WHERE 1 = 0 loads only the schema and key, giving the command builder what
                    // it needs to generate the INSERT.
                    cmdString = "select * from ClientsLockup where 1 = 0";
                    using (SqlCommand cmd = new SqlCommand(cmdString, conn, trans))
                    {
                        cmd.CommandType = CommandType.Text;
                        
                        SqlDataAdapter da = new SqlDataAdapter(cmd) { MissingSchemaAction = MissingSchemaAction.AddWithKey };
                        SqlCommandBuilder cBuilder = new SqlCommandBuilder(da);

                        DataSet ds = new DataSet();
                        da.Fill(ds, "ClientsLockup");

                        DataRow dr = ds.Tables["ClientsLockup"].NewRow();
                        // ClientID, Cost and ExpirationDate are assigned as strings; the DataRow
                        // turns each into its column's type when the value is set.
                        dr["ClientID"] = oCL.ClientID.ToString();
                        // Convert.ToByte on the enum takes its numeric value, and throws
                        // OverflowException for a value above 255.
                        dr["Lockup"] = Convert.ToByte(oCL.Lockup);
                        dr["Cost"] = oCL.Cost.ToString();
                        dr["ExpirationDate"] = oCL.ExpirationDate.ToString();
                        ds.Tables[0].Rows.Add(dr);
                        
                        da.Update(ds, "ClientsLockup");
                    }
                }
            );
        }
        /// <summary>
        /// Returns the lockup rows, with client name and integration ID, of clients that have at
        /// least one service order whose Ordered is not 1, in a table named "ClientLockups".
        /// </summary>
        public override DataSet GetAllValidClientsLockup()
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    // Joining ServiceOrders yields one row per qualifying order, so DISTINCT
                    // brings it back to one row per lockup; orders whose Ordered is NULL do not
                    // qualify, since NULL <> 1 is not true.
                    string cmdString = @"select DISTINCT CL.*, C.ClientName, C.IntegrationID from ClientsLockup CL "
                                     + @" INNER JOIN (Clients C INNER JOIN ServiceOrders SO ON (C.ClientID = SO.ClientID AND SO.Ordered <> 1))"
                                     + @" ON CL.ClientID = C.ClientID"
                                     + @" ORDER BY ClientName";

                    DataSet dsApp = new DataSet();
                    using (SqlCommand cmCmd = new SqlCommand(cmdString, conn))
                    {
                        cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        cmCmd.CommandType = CommandType.Text;
                        SqlDataAdapter daApp = new SqlDataAdapter(cmCmd);
                        daApp.Fill(dsApp, "ClientLockups");
                    }

                    return dsApp;
                }
            );
        }
        
        /// <summary>
        /// Returns the client's service orders whose Ordered is not 1, sorted by Lot, each with the
        /// shipping Address1 and QuoteNumber of its quote.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ServiceOrderList GetServiceOrders(Guid gClientID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    ZALDETIA.CommonLibrary.ServiceOrderList arrSO = new ZALDETIA.CommonLibrary.ServiceOrderList();
                    ZALDETIA.CommonLibrary.ServiceOrder oSO = null;

                    StringBuilder sbCustomQuery = new StringBuilder();

                    sbCustomQuery.AppendLine(@"SELECT   SO.* ");
                    sbCustomQuery.AppendLine(@"         , QA.Address1 ");
                    sbCustomQuery.AppendLine(@"         , Q.QuoteNumber ");
                    sbCustomQuery.AppendLine(@"FROM     ServiceOrders SO ");
                    // Both joins are inner, so an order whose quote has no QuoteShippingAddress or
                    // Quotes row is left out, and a quote with several shipping addresses yields
                    // one order per address.
                    sbCustomQuery.AppendLine(@"         INNER JOIN QuoteShippingAddress QA ON SO.QuoteID = QA.QuoteID ");
                    sbCustomQuery.AppendLine(@"         INNER JOIN Quotes Q                ON SO.QuoteID = Q.QuoteID ");
                    sbCustomQuery.AppendLine(@"WHERE    SO.ClientID = @ClientID ");
                    sbCustomQuery.AppendLine(@"         AND SO.Ordered <> 1 ");
                    sbCustomQuery.AppendLine(@"ORDER BY SO.Lot");

                    using (SqlCommand cmCmd = new SqlCommand(sbCustomQuery.ToString(), conn))
                    {
                        cmCmd.Parameters.AddWithValue("@ClientID", gClientID);
                        cmCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        cmCmd.CommandType = CommandType.Text;

                        using (SqlDataReader reader = cmCmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                oSO = new ZALDETIA.CommonLibrary.ServiceOrder();
                                oSO.ClientID = gClientID;
                                // ShipHash is read without a NULL check; a NULL becomes an empty
                                // string, since DBNull.ToString returns an empty string.
                                oSO.ShipHash = reader["ShipHash"].ToString();
           
                                if (reader["Lot"] != System.DBNull.Value)
                                {
                                    oSO.Lot = reader["Lot"].ToString();
                                }
                                else
                                {
                                    oSO.Lot = string.Empty;
                                }

                                if (reader["Ordered"] != System.DBNull.Value)
                                {
                                    oSO.Ordered = System.Convert.ToInt32(reader["Ordered"]);
                                }
                                else
                                {
                                    oSO.Ordered = 1;
                                }

                                if (reader["QuoteID"] != System.DBNull.Value)
                                {
                                    // The QuoteID is parsed from its string form; a NULL gives the
                                    // default Guid.
                                    oSO.QuoteID = new Guid(reader["QuoteID"].ToString());
                                }
                                else
                                {
                                    oSO.QuoteID = new Guid();
                                }

                                if (reader["Address1"] != System.DBNull.Value)
                                {
                                    oSO.Address1 = reader["Address1"].ToString();
                                }

                                if (reader["QuoteNumber"] != System.DBNull.Value)
                                {
                                    oSO.QuoteNumber = reader["QuoteNumber"].ToString();
                                }

                                arrSO.Add(oSO);
                            }
                        }
                    }

                    return arrSO;
                }
            );
        }
        /// <summary>
        /// Loads the client contact stored with a quote, using whichever schema
        /// SwitchToLatestDBSchemaVersion selects.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ClientsStruct GetQuoteClientInfo(Guid gQuoteID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    ZALDETIA.CommonLibrary.ClientsStruct Client = new ZALDETIA.CommonLibrary.ClientsStruct();
                    string cmdString;

                    // The newer schema keeps the contact as compressed bytes in
                    // QuoteContact.ContactComp; the older one keeps it as text in Quotes.Contact.
                    if (this.SwitchToLatestDBSchemaVersion)
                    {
                        cmdString = "select Q.ContactComp from QuoteContact Q WHERE Q.QuoteID = @QuoteID";
                    }
                    else
                    {
                        cmdString = "select Q.Contact from Quotes Q WHERE Q.QuoteID = @QuoteID";
                    }

                    using (SqlCommand cmd = new SqlCommand(cmdString, conn))
                    {
                        cmd.Parameters.AddWithValue("@QuoteID", gQuoteID);
                        cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        cmd.CommandType = CommandType.Text;

                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // In the newer schema a NULL ContactComp keeps the empty
                                // ClientsStruct created above; a non-NULL value is passed through
                                // Zip.UnZipData and the result is loaded into a new ClientsStruct.
                                if (this.SwitchToLatestDBSchemaVersion)
                                {
                                    if (reader["ContactComp"] != DBNull.Value)
                                    {
                                        Client = new ZALDETIA.CommonLibrary.ClientsStruct();
                                        Client.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])reader["ContactComp"]));
                                    }
                                }
                                else
                                {
                                    // In the older schema a NULL Contact makes the method return
                                    // null, while no matching row at all returns the empty
                                    // ClientsStruct created at the start.
                                    if (reader["Contact"] != DBNull.Value)
                                    {
                                        Client.LoadSerialization(reader["Contact"].ToString());
                                    }
                                    else
                                    {
                                        Client = null;
                                    }
                                }
                            }
                        }
                    }
                    
                    return Client;
                }
            );
        }

        /// <summary>
        /// Runs the static lookup inside m_oRetry's connection and transaction.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID)
        {
            return this.m_oRetry.ExecuteWithRetry((conn, trans) => RemoteDataAccessSQLStatic.GetLineItemIDsFromLineItemMasterID(conn, RemoteDataAccessSQL.CommandTimeOut, LineItemMasterID, trans));
        }

        /// <summary>
        /// Uses the caller's connection and transaction directly, without m_oRetry, so the lookup
        /// takes part in work the caller already has open.
        /// </summary>
        public override System.Collections.Generic.List<Guid> GetLineItemIDsFromLineItemMasterID(Guid LineItemMasterID, SqlConnection conn, SqlTransaction trans)
        {
            return RemoteDataAccessSQLStatic.GetLineItemIDsFromLineItemMasterID(conn, RemoteDataAccessSQL.CommandTimeOut, LineItemMasterID, trans);
        }

        /// <summary>
        /// Delegates to the static helper on a connection supplied by m_oRetry.
        /// </summary>
        public override string GetBomXML(Guid lineItemID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn => RemoteDataAccessSQLStatic.GetBomXML(conn, RemoteDataAccessSQL.CommandTimeOut, lineItemID));
        }

        /// <summary>
        /// Returns the static helper's result and appends the line-item IDs it collects to the
        /// caller's LineItemIDList.
        /// </summary>
        public override ZALDETIA.CommonLibrary.Quotation.LineItemIDList GetLineItemIDListForUnitConfigConversion(Guid LIMasterID, ref List<Guid> LineItemIDList)
        {
            List<Guid> LineItemIDListtemp = new List<Guid>();
            // A lambda cannot capture a ref parameter, so the helper fills the local
            // LineItemIDListtemp.
            ZALDETIA.CommonLibrary.Quotation.LineItemIDList liIDList = this.m_oRetry.ExecuteWithRetry((conn) =>
                                                                                                            RemoteDataAccessSQLStatic.GetLineItemIDListForUnitConfigConversion(conn, RemoteDataAccessSQL.CommandTimeOut, LIMasterID, ref LineItemIDListtemp));
            // AddRange appends rather than replaces, so IDs already in the caller's list are kept.
            LineItemIDList.AddRange(LineItemIDListtemp);
            return liIDList;
        }

        /// <summary>
        /// Asks the WillQuoteExceedCreditLimit procedure whether the quote would push the client
        /// over its credit limit, passing the price, deposits and every option flag through as
        /// parameters.
        /// </summary>
        public override bool WillQuoteExceedClientCreditLimit(Guid ClientID, Guid QuoteID, double QuotePrice, decimal CashDeposits, bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos, bool PackingChargeInHandling, bool PackingChargeUseQuantity)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
                {
                    // Starts as true, but is always overwritten by the procedure's output once
                    // ExecuteNonQuery returns without an exception.
                    bool bWillQuoteExceedClientCreditLimit = true;

                    using (SqlCommand cmd = new SqlCommand("WillQuoteExceedCreditLimit", conn))
                    {
                        cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                        cmd.Parameters.AddWithValue("@CalculateQuoteInfoOnServer", CalculateQuoteInfoOnServer);
                        cmd.Parameters.AddWithValue("@QuotePrice", QuotePrice);
                        cmd.Parameters.AddWithValue("@CashDeposits", CashDeposits);
                        cmd.Parameters.AddWithValue("@ClientID", ClientID);
                        cmd.Parameters.AddWithValue("@CheckOutstandingQuotes", CheckOutstandingQuotes);
                        cmd.Parameters.AddWithValue("@DeductCashDeposits", DeductCashDeposits);
                        cmd.Parameters.AddWithValue("@DeductCreditMemos", DeductCreditMemos);
                        cmd.Parameters.AddWithValue("@PackingChargeInHandling", PackingChargeInHandling);
                        cmd.Parameters.AddWithValue("@PackingChargeUseQuantity", PackingChargeUseQuantity);
                        // @ExceedsCreditLimit is an output bit parameter; its value is available
                        // only after the command has run.
                        SqlParameter OUTPUT = new SqlParameter("@ExceedsCreditLimit", SqlDbType.Bit);
                        OUTPUT.Direction = ParameterDirection.Output;
                        cmd.Parameters.Add(OUTPUT);
                        cmd.ExecuteNonQuery();
                        // If the procedure leaves the output NULL, Convert.ToBoolean throws
                        // InvalidCastException on the DBNull rather than returning a value.
                        bWillQuoteExceedClientCreditLimit = Convert.ToBoolean(OUTPUT.Value);
                    }

                    return bWillQuoteExceedClientCreditLimit;
                }
            );
        }
        #endregion
    }
}
