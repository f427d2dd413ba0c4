using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.StockUnitDataAccess;
#if ENABLE_SQLCE
using System.Data.SqlServerCe;
#endif
using ZALDETIA.IDataAccess;

namespace ZALDETIA.LocalDataAccess
{
	/// <summary>
	/// Implementation of IDataAccess that retrieves data from client files and cache.
	/// </summary>
	public partial class clsDataAccess : IDataAccess.IDataAccess
    { 
        #region Get Methods

        public List<int> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter, Guid UserIDToCheck, Guid? ClientID, Boolean ActiveBrandsOnly)
        {
            bool userSpecified = (UserIDToCheck != Guid.Empty);
            bool clientSpecified = (ClientID.HasValue && ClientID != Guid.Empty);
            Guid theClient = (clientSpecified ? ClientID.Value : Guid.Empty);

            if((clientSpecified == true) || (ClientID == null && userSpecified == true))
            {
                if( BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.Client ||
                    BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient && userSpecified == false)
                {
                    if(ClientID.HasValue)
                        return GetClientsToBrands(theClient, null, ActiveBrandsOnly);
                    else
                        return GetClientsToBrands(null, UserIDToCheck, ActiveBrandsOnly);
                }
            }

            if(userSpecified)
            {
                if(BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.User ||
                    BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient && clientSpecified == false)
                {
                    using(DbConnection conn = this.GetDBConnection())
                    {
                        return GetUsersToBrands(UserIDToCheck, ActiveBrandsOnly, conn);
                    }
                }
            }            
            if(BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient)
            {
                lock(this.m_oLockObject)
                {
                    List<int> oBrands = new List<int>();
                    DbConnection oDBConn = this.GetDBConnection();

                    if(oDBConn != null)
                    {
                        String sQuery;

                        if(ActiveBrandsOnly == true)
                        {
                            sQuery = "SELECT C.BrandID FROM (ClientsToBrands C INNER JOIN UsersToBrands U ON C.BrandID = U.BrandID) INNER JOIN Brands on Brands.BrandID = U.BrandID WHERE C.ClientID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, theClient) + 
                                                                                                                 " AND U.UserID = " +  SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserIDToCheck) +
                                                                                                                 "AND (Brands.BrandStatus is null or Brands.BrandStatus = 1)";
                        }
                        else
                        {
                            sQuery = "SELECT C.BrandID FROM ClientsToBrands C INNER JOIN UsersToBrands U ON C.BrandID = U.BrandID WHERE C.ClientID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, theClient) + " AND U.UserID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserIDToCheck);
                        }

                        DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                        oCmd.CommandType = CommandType.Text;
                        DbDataReader oReader = oCmd.ExecuteReader();

                        while(oReader.Read())
                        {
                            if(oReader.IsDBNull(0) == false)
                            {
                                oBrands.Add(oReader.GetInt32(0));
                            }
                        }

                        oReader.Close();
                        this.CloseDBConnection(oDBConn);
                    }

                    return oBrands;
                }
            }
            return null;
        }

        public List<Guid> GetUserIDsForSalesPeople(List<Guid> SalesRepIDs)
        {
            lock(this.m_oLockObject)
            {
                List<Guid> arReturn = new List<Guid>();

                if(SalesRepIDs.Count > 0)
                {
                    DbConnection oDBConn = this.GetDBConnection();
                    if(oDBConn != null)
                    {
                        String sQuery = "SELECT UserID FROM SalesRep WHERE SalesRepID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, SalesRepIDs[0]);

                        for(int i = 1; i < SalesRepIDs.Count; i++)
                            sQuery += " OR SalesRepID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, SalesRepIDs[i]);

                        DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                        oCmd.CommandType = CommandType.Text;
                        DbDataReader oReader = oCmd.ExecuteReader();

                        while (oReader.Read())
                        {
                            if (oReader.IsDBNull(0) == false)
                                arReturn.Add(oReader.GetGuid(0));
                        }

                        oReader.Close();
                        this.CloseDBConnection(oDBConn);
                    }
                }

                return arReturn;
            }
        }

        //this method returns Guid.Empty if the IntegrationID is not found in the Clients table
        public Guid GetClientIDFromIntegrationID(String integrationID)
        {
            Guid returnValue = Guid.Empty;
            using(DbConnection connection = GetDBConnection())
            {
                String query = "SELECT ClientID from Clients where IntegrationID = @IntegrationID";
                using(DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, query, connection))
                {
                    command.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@IntegrationID", integrationID ?? string.Empty));
                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        if(reader.Read())
                        {
                            if (reader.IsDBNull(0) == false)
                            {
                                returnValue = reader.GetGuid(0); 
                            }       
                        }

                        reader.Close();

                    }
                }
                connection.Close();
            }
            return returnValue;
        }

        public Guid GetClientID(string IntegrationID)
        {
            lock (this.m_oLockObject)
            {
                string sQuery;
                DbCommand oCmd;
                DataSet ds;

                Guid ClientID = Guid.Empty;
                DbConnection oDBConn = this.GetDBConnection();

                sQuery = "select ClientID from ClientsShipAddresses where IntergrationID = @IntegrationID";
                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@IntegrationID", IntegrationID ?? string.Empty));

                using(DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "Clients");
                }
                if(ds.Tables[0].Rows.Count > 0)
                    ClientID = (System.Guid)ds.Tables[0].Rows[0][0];

                this.CloseDBConnection(oDBConn);
                return ClientID;
            } // end locking
        }

        public List<Guid> GetClientIDsByClientName(string SearchText)
        {
            return GetClientIDsByClientName(SearchText,false);
        }
        public List<Guid> GetClientIDsByClientName(string SearchText, Boolean SubClients)
        {
            List<Guid> ClientIDs = new List<Guid>();

            string sQuery;
            if (SubClients)
            {
                sQuery = "SELECT Clients.ClientID FROM Clients LEFT JOIN ClientsShipAddresses ON Clients.ClientID = ClientsShipAddresses.ClientID WHERE ";
                if (SQLHelper.NeedsLikeClause(SearchText))
                {
                    sQuery += "(Clients.ClientName LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText)).ToUpper().Trim() + "' OR name LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText)).ToUpper().Trim() + "')";
                }
                else
                {
                    sQuery += "(Clients.ClientName = '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText)).ToUpper().Trim() + "' OR name = '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText)).ToUpper().Trim() + "')";
                }
            }
            else
            {
                sQuery = "SELECT ClientID FROM Clients WHERE ";
                if(SQLHelper.NeedsLikeClause(SearchText))
                {
                    sQuery += "Clients.ClientName LIKE '" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText)).ToUpper().Trim() + "'";
                }
                else
                {
                    sQuery += "Clients.ClientName = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText).ToUpper().Trim() + "'";
                }
            }

            DbConnection oDBConn = this.GetDBConnection();
            DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);

            DataTable dt;
            using(DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
            {
                dt = new DataTable();
                oDA.Fill(dt);
            }
            foreach(DataRow oRow in dt.Rows)
            {
                if(oRow[0] != DBNull.Value)
                    ClientIDs.Add((Guid)oRow[0]);
            }

            this.CloseDBConnection(oDBConn);
            return ClientIDs;
        }

        public DataSet GetClientShipping(string IntegrationID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                DbCommand oCmd;
                DataSet ds;

                DbConnection oDBConn = this.GetDBConnection();

                sQuery = "select ClientsShipAddresses.* from ClientsShipAddresses where IntergrationID = @IntegrationID";
                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@IntegrationID", IntegrationID ?? string.Empty));

                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "Clients");
                }

                this.CloseDBConnection(oDBConn);

                return ds;
            }
        }

        public DataSet GetClientShipping(Guid ClientID, string IntegrationID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                DbCommand oCmd;
                DataSet ds;

                DbConnection oDBConn = this.GetDBConnection();

                sQuery = "select ClientsShipAddresses.* from ClientsShipAddresses where clientID = '" + ClientID.ToString() + "' AND IntergrationID = @IntegrationID order by DefaultShipAddress desc";
                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@IntegrationID", IntegrationID ?? string.Empty));

                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "ClientsShipAddresses");
                }

                this.CloseDBConnection(oDBConn);

                return ds;
            }
        }

        public Guid GetIDForDefaultShippingAddress(Guid clientID)
        {
            lock (m_oLockObject)
            {
                string query = null;
                Guid returnValue = Guid.Empty;
                DbConnection connection = GetDBConnection();
                switch (m_eCenterpointDBType)
                {
                    case DataProviderType.SqlServer:
                        query = "select top 1 ClientsShipAddresses.ID from ClientsShipAddresses " +
                                "where clientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " " +
                                "order by DefaultShipAddress desc";
                        break;
                    case DataProviderType.SQLCE:
                        query = "select top (1) ClientsShipAddresses.ID from ClientsShipAddresses " +
                                "where clientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " " +
                                "order by DefaultShipAddress desc";
                        break;
                    case DataProviderType.SQLite:
                        query = "select ClientsShipAddresses.ID from ClientsShipAddresses " +
                                "where clientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " " +
                                "order by DefaultShipAddress desc LIMIT 1";
                        break;
                }
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, query, connection);
                command.CommandType = CommandType.Text;
                DbDataReader reader = command.ExecuteReader();
                if(reader.Read())
                    returnValue = reader.GetGuid(0);
                CloseDBConnection(connection);
                return returnValue;
            }
        }

        /// <summary>
        /// Returns All Client Ship for a client
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public DataSet GetClientShipping(Guid ClientID)
        {
            lock(m_oLockObject)
            {
                string sQuery;
                DbCommand oCmd;
                DataSet ds;

                DbConnection oDBConn = this.GetDBConnection();

                sQuery = "select ClientsShipAddresses.* from" +
                " ClientsShipAddresses where clientID = '" + ClientID.ToString() + "'" +
                "  order by DefaultShipAddress desc";
                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;

                using(DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "ClientsShipAddresses");
                }
                this.CloseDBConnection(oDBConn);
                return ds;
            }
        }


        public DataSet GetClientShipping2(Guid ID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                DbCommand oCmd;
                DataSet ds;

                DbConnection oDBConn = this.GetDBConnection();

                sQuery = "select ClientsShipAddresses.* from ClientsShipAddresses where ID = '" + ID.ToString() + "'";

                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;

                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "ClientsShipAddresses");
                }

                this.CloseDBConnection(oDBConn);
                return ds;
            }
        }

        /// <summary>
        /// This function returns a dataset for all available shipping addresses for a given
        /// client
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public DataSet GetClientAddressList(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                string query;
                DbCommand oCmd;
                DataSet ds;

                DbConnection oDBConn = this.GetDBConnection();

                query = "select ID, Name, ExtraData from ClientsShipAddresses where clientid = '" + ClientID.ToString() + "' order by Name";


                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, query, oDBConn);
                oCmd.CommandType = CommandType.Text;

                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "ClientsShipAddresses");
                }

                this.CloseDBConnection(oDBConn);

                return ds;
            }
        }

        public DataSet GetClientBilling2(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                string sQuery;
                DbCommand oCmd;
                DataSet ds;

                DbConnection oDBConn = this.GetDBConnection();

                sQuery = "select clients.* from clients where clientid = '" + ClientID.ToString() + "'";

                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;

                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    ds = new DataSet();
                    oDA.Fill(ds, "Clients");
                }

                this.CloseDBConnection(oDBConn);

                return ds;
            }
        }        

        public Clients GetClientBilling(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                Clients theClient = new Clients();
                StringBuilder queryBuilder = new StringBuilder();

                queryBuilder.Append("SELECT ClientID, ClientName, BillName, BillAddress1, BillAddress2, BillAddress3, BillCity, " +
                                    "BillCounty, BillState, BillZip, BillPhone, BillFax, " +
                                    "IntegrationID, IntegrationID2, IntegrationID3, tax1, tax2, ExtraData, Comment, " +
                                    "ClientTerms, CreditHold, CreditLimit, HasCreditLimit, ProductionPriority, CurrencyCode, TaxExempt, " +
                                    "DefaultSalesRep, QuoteClientMarkupSetupChargePct");

                for (int i = 1; i <= NumberOfExtraFields; i++)
                {
                    queryBuilder.Append(", ExtraField" + i.ToString());
                }

                queryBuilder.Append(" FROM Clients WHERE ClientID = '" + ClientID.ToString() + "'");

                DbConnection oDBConn = this.GetDBConnection();

                DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, queryBuilder.ToString(), oDBConn);
                command.CommandType = CommandType.Text;

                DbDataReader reader = command.ExecuteReader();

                if (reader.Read())
                {
                    theClient.ClientID = (Guid)reader["ClientID"];

                    if (reader["TaxExempt"] != DBNull.Value)
                        theClient.TaxExempt = Convert.ToBoolean(reader["TaxExempt"]);

                    if (reader["DefaultSalesRep"] != DBNull.Value)
                    {
                        theClient.DefaultSalesRep = (System.Guid)reader["DefaultSalesRep"];
                    }

                    if (reader["ClientName"] != DBNull.Value)
                    {
                        theClient.ClientName = (String)reader["ClientName"];
                    }
                    if (reader["BillName"] != DBNull.Value)
                    {
                        theClient.BillName = (String)reader["BillName"];
                    }
                    if (reader["BillAddress1"] != DBNull.Value)
                    {
                        theClient.BillAddress1 = (String)reader["BillAddress1"];
                    }
                    if (reader["BillAddress2"] != DBNull.Value)
                    {
                        theClient.BillAddress2 = (String)reader["BillAddress2"];
                    }
                    if (reader["BillAddress3"] != DBNull.Value)
                    {
                        theClient.BillAddress3 = (String)reader["BillAddress3"];
                    }
                    if (reader["BillCity"] != DBNull.Value)
                    {
                        theClient.BillCity = (String)reader["BillCity"];
                    }
                    if (reader["BillCounty"] != DBNull.Value)
                    {
                        theClient.BillCounty = (String)reader["BillCounty"];
                    }
                    if (reader["BillState"] != DBNull.Value)
                    {
                        theClient.BillState = (String)reader["BillState"];
                    }
                    if (reader["BillZip"] != DBNull.Value)
                    {
                        theClient.BillZip = (String)reader["BillZip"];
                    }
                    if (reader["BillPhone"] != DBNull.Value)
                    {
                        theClient.BillPhone = (String)reader["BillPhone"];
                    }
                    if (reader["BillFax"] != DBNull.Value)
                    {
                        theClient.BillFax = (String)reader["BillFax"];
                    }
                    if (reader["Tax1"] != DBNull.Value)
                    {

                        theClient.Tax1 = Convert.ToString((double)reader["Tax1"]);
                    }
                    if (reader["Tax2"] != DBNull.Value)
                    {
                        theClient.Tax2 = Convert.ToString((double)reader["Tax2"]);
                    }
                    if (reader["IntegrationID"] != DBNull.Value)
                    {
                        theClient.IntegrationID = Convert.ToString(reader["IntegrationID"]);
                    }
                    if (reader["IntegrationID2"] != DBNull.Value)
                    {
                        theClient.IntegrationID2 = Convert.ToString(reader["IntegrationID2"]);
                    }
                    if (reader["IntegrationID3"] != DBNull.Value)
                    {
                        theClient.IntegrationID3 = Convert.ToString(reader["IntegrationID3"]);
                    }
                    if (reader["ExtraData"] != DBNull.Value)
                    {
                        theClient.ExtraData = (String)reader["ExtraData"];
                    }
                    if (reader["Comment"] != DBNull.Value)
                    {
                        theClient.Comment = (String)reader["Comment"];
                    }
                    if (reader["ClientTerms"] != DBNull.Value)
                    {
                        theClient.ClientTerms = (String)reader["ClientTerms"];
                    }
                    if (reader["CreditHold"] != DBNull.Value)
                    {
                        theClient.CreditHold = Convert.ToBoolean(reader["CreditHold"]);
                    }
                    if (reader["CreditLimit"] != DBNull.Value)
                    {
                        theClient.CreditLimit = Convert.ToDouble(reader["CreditLimit"]);
                    }
                    if (reader["HasCreditLimit"] != DBNull.Value)
                    {
                        theClient.HasCreditLimit = Convert.ToBoolean(reader["HasCreditLimit"]);
                    }
                    if (reader["ProductionPriority"] != DBNull.Value)
                    {
                        theClient.ProductionPriority = Convert.ToInt32(reader["ProductionPriority"]);
                    }
                    if (reader["QuoteClientMarkupSetupChargePct"] != DBNull.Value)
                    {
                        theClient.QuoteClientMarkupSetupCharge = Convert.ToDouble(reader["QuoteClientMarkupSetupChargePct"]);
                    }
                    if (reader["CurrencyCode"] != DBNull.Value)
                    {
                        string value = Convert.ToString(reader["CurrencyCode"]);
                        int result;
                        if (Int32.TryParse(value, out result))
                        {
                            theClient.CurrencyCode = (CurrencyCodeTypes)result;
                        }
                        else
                        {
                            switch (value)
                            {
                                case "US":
                                case "USA":
                                case "USD":
                                    theClient.CurrencyCode = CurrencyCodeTypes.US;
                                    break;
                                case "CAN":
                                case "CDN":
                                    theClient.CurrencyCode = CurrencyCodeTypes.CDN;
                                    break;
                            }
                        }
                    }

                    for (int i = 1; i <= NumberOfExtraFields; i++)
                    {
                        string columnName = "ExtraField" + i.ToString();
                        if (reader[columnName] != DBNull.Value)
                        {
                            theClient.ExtraFields[i - 1] = reader[columnName].ToString();
                        }
                    }
                }
                reader.Close();
                this.CloseDBConnection(oDBConn);
                return theClient;
            }
        }

        public ConfiguratorStruct GetVersionInfo(Guid VersionID)
        {
            return this.GetVersionInfo(VersionID, ConfiguratorClasses.Main);
        }

        /// <summary>
        /// The PK type of a version (Versions.PKType); UnSupported when the version is not here or has none, as on the server.
        /// </summary>
        public PKTypes GetPKType(Guid VersionID)
        {
            lock (this.m_oLockObject)
            {
                using (DbConnection oDBConn = this.GetDBConnection())
                {
                    DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, "SELECT PKType FROM Versions WHERE VersionID = @VersionID", oDBConn);
                    oCmd.CommandType = CommandType.Text;
                    oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@VersionID", VersionID));
                    object pkType = oCmd.ExecuteScalar();
                    return (pkType == null || pkType == DBNull.Value) ? PKTypes.UnSupported : (PKTypes)Convert.ToInt32(pkType);
                }
            }
        }

        /// <summary>
        /// The PK type of a configurator's version by its number (Versions.PKType; version numbers are unique per
        /// configurator only); UnSupported when the version is not here or has none, as on the server.
        /// </summary>
        public PKTypes GetPKType(int PKVersion, Guid ConfiguratorID)
        {
            lock (this.m_oLockObject)
            {
                using (DbConnection oDBConn = this.GetDBConnection())
                {
                    DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, "SELECT PKType FROM Versions WHERE PKVersion = @PKVersion AND ConfiguratorID = @ConfiguratorID", oDBConn);
                    oCmd.CommandType = CommandType.Text;
                    oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@PKVersion", PKVersion));
                    oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@ConfiguratorID", ConfiguratorID));
                    object pkType = oCmd.ExecuteScalar();
                    return (pkType == null || pkType == DBNull.Value) ? PKTypes.UnSupported : (PKTypes)Convert.ToInt32(pkType);
                }
            }
        }

        public ConfiguratorStruct GetPKManagementInfo(Guid VersionID)
        {
            lock (this.m_oLockObject)
            {
                ConfiguratorStruct returnStruct = new ConfiguratorStruct();

                using (DbConnection oDBConn = this.GetDBConnection())
                {
                    string sQuery = "SELECT WorkingPath, PKVersion FROM Versions WHERE VersionID = @VersionID";

                    DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                    oCmd.CommandType = CommandType.Text;
                    oCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@VersionID", VersionID));
                    using (DbDataReader oReader = oCmd.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            if (oReader["WorkingPath"] != DBNull.Value)
                            {
                                returnStruct.WorkingPath = (string)oReader["WorkingPath"];
                            }
                            if (oReader["PKVersion"] != DBNull.Value)
                            {
                                returnStruct.PKVersion = (int)oReader["PKVersion"];
                            }
                        }
                    }
                }

                return returnStruct;
            }
        }

        public ConfiguratorStruct GetVersionInfo(Guid VersionID, ConfiguratorClasses ClassToLoad)
        {
            lock (this.m_oLockObject)
            {
                if (this.m_oDataAccessCache.ConfiguratorVersionsLimited.ContainsKey(VersionID))
                {
                    ConfiguratorStruct cfStruct = this.m_oDataAccessCache.ConfiguratorVersionsLimited[VersionID].Clone();
                    cfStruct.ClassToLoad = ClassToLoad;
                    return cfStruct;
                }

                ConfiguratorStruct returnStruct = new ConfiguratorStruct();

                DbConnection oDBConn = GetDBConnection();

                string sQuery = "SELECT Configurators.AssemblyName, Configurators.ClassName, Configurators.ConfiguratorID, Configurators.ConfiguratorName, Configurators.LastUpdateCheck, Configurators.TTL, Configurators.ConfiguratorType, Configurators.SecondaryClassName, Versions.VersionID, Versions.Version, Versions.WorkingPath, Versions.PKVersion, versions.localdataaccesstype, versions.PKType, versions.IncrementalPKType, versions.CompiledPKDLLType FROM Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID WHERE Versions.VersionID = "
                                + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, VersionID);

                DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sQuery, oDBConn);
                oCmd.CommandType = CommandType.Text;

                DbDataReader oReader = oCmd.ExecuteReader();

                bool bVersionFound = false;
                if (oReader.Read())
                {
                    bVersionFound = true;
                    returnStruct.AssemblyName = (string)oReader["AssemblyName"];
                    returnStruct.ClassName = (string)oReader["ClassName"];
                    returnStruct.ConfiguratorID = (System.Guid)oReader["ConfiguratorID"];
                    returnStruct.ConfiguratorName = (string)oReader["ConfiguratorName"];
                    returnStruct.LastUpdateCheck = (System.DateTime)oReader["LastUpdateCheck"];
                    returnStruct.TTL = (int)oReader["TTL"];
                    returnStruct.VersionNumber = (int)oReader["Version"];
                    returnStruct.Version = (System.Guid)oReader["VersionID"];
                    returnStruct.WorkingPath = (string)oReader["WorkingPath"];
                    returnStruct.PKVersion = (int)oReader["PkVersion"];
                    returnStruct.ConfiguratorType = (int)oReader["ConfiguratorType"];
                    if (oReader["PKType"] != DBNull.Value)
                    {
                        returnStruct.PKType = (int)oReader["PKType"];
                    }
                    if (oReader["IncrementalPKType"] != DBNull.Value)
                    {
                        returnStruct.IncrementalPKType = (int)oReader["IncrementalPKType"];
                    }
                    if (oReader["CompiledPKDLLType"] != DBNull.Value)
                    {
                        returnStruct.CompiledPKDLLType = (int)oReader["CompiledPKDLLType"];
                    }
                    try
                    {
                        if (oReader["LocalDataAccessType"] != DBNull.Value)
                        {
                            returnStruct.LocalDataAccessType = (int)oReader["LocalDataAccessType"];
                        }
                    }
                    catch
                    {
                        // ignore this since LocalDataAccessType is optional
                    }
                    if (oReader["SecondaryClassName"] != DBNull.Value)
                    {
                        returnStruct.SecondaryClassName = (string)oReader["SecondaryClassName"];
                    }
                }

                oReader.Close();

                if (bVersionFound)
                {
                    returnStruct.PKVersionXML = this.GetPKVersionXML(returnStruct.ConfiguratorType, returnStruct.PKVersion, oDBConn);
                }

                if (bVersionFound)
                {
                    returnStruct.BrandPKVersionInformation = this.GetBrandPKVersions(returnStruct.ConfiguratorType, returnStruct.PKVersion);
                    returnStruct.BrandIDs = new List<int>(returnStruct.BrandPKVersionInformation.Keys);

                    this.m_oDataAccessCache.ConfiguratorVersionsLimited.Add(VersionID, returnStruct);
                }

                this.CloseDBConnection(oDBConn);
                returnStruct.ClassToLoad = ClassToLoad;
                return returnStruct;
            }
        }

        public string GetPKVersionXML(int ConfiguratorType, int PKVersion)
        {
            string strDLLListXML = string.Empty;

            if (ConfiguratorType == 0)
            {
                DbConnection oDBConn = GetDBConnection();
                strDLLListXML = this.GetPKVersionXML(ConfiguratorType, PKVersion, oDBConn);
                CloseDBConnection(oDBConn);
            }

            return strDLLListXML;
        }

        private string GetPKVersionXML(int ConfiguratorType, int PKVersion, DbConnection pplusConn)
        {
            string strDLLListXML = string.Empty;

            DbCommand oCmd3 = DBFactory.GetCommand(this.m_eCenterpointDBType, "select DLLListXML from PKDLLList where ConfiguratorType = " + ConfiguratorType.ToString() + " and PKVersion = " + PKVersion.ToString(), pplusConn);
            DbDataReader oReader3 = oCmd3.ExecuteReader();
            if (oReader3.Read())
            {
                object oDLLListXML = oReader3[0];
                if (oDLLListXML != null && oDLLListXML != DBNull.Value)
                {
                    strDLLListXML = oDLLListXML.ToString();
                }
            }
            oReader3.Close();

            return strDLLListXML;
        }

        public List<int> GetBrandIDs(int ConfiguratorType, int PKVersion)
        {
            using (DbConnection conn = this.GetDBConnection())
            {
                return this.GetBrandIDs(ConfiguratorType, PKVersion, conn);
            }
        }

        public List<int> GetBrandIDs(int ConfiguratorType, int PKVersion, DbConnection Connection)
        {
            List<int> arReturn = new List<int>();
            if (ConfiguratorType == 0)
            {
                DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, "SELECT BrandID FROM BrandVersions WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " and PKVersion = " + PKVersion.ToString(), Connection);
                DbDataReader oReader3 = command.ExecuteReader();
                while (oReader3.Read())
                {
                    if (oReader3.IsDBNull(0) == false)
                    {
                        arReturn.Add(oReader3.GetInt32(0));
                    }
                }
                oReader3.Close();
            }

            return arReturn;
        }

        public ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetPKDependencies(int ConfiguratorType, int PKVersion, List<int> BrandsToCheck, Boolean RespectUserBrandAccess)
        {
            using(DbConnection conn = this.GetDBConnection())
            {
                return this.GetPKDependencies(ConfiguratorType, PKVersion, BrandsToCheck, RespectUserBrandAccess, conn);
            }
            
        }

        #endregion Get Methods

    }
}
