using System;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Xml;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;
using static ZALDETIA.AutoloaderLib.XmlUtilities;


namespace ZALDETIA.LocalDataAccess
{
	/// <summary>
	/// Implements the <see cref="ZALDETIA.IDataAccess.IDataAccess"/> interface for local databases.
	/// </summary>
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        #region PayTerms Methods

        //Description: This function handles the bulk import of the PAY TERMS table
        //Input Value: clsPayTermsList alPayTerms - list of pay terms to add
        //Output Value:	bool, always true
        // psuedo-code
        // if we were supposed delete everything, call function to delete all rows from table
        // now loop through the incoming list of pay terms
        //		get the existing data row or a new one for each incoming pay term
        //      fill in the data values with the values from the incoming pay term
        //      add the data row to the data set if it is new
        //      update the table
        // return true
        public bool AddPayTerms(PayTermsList alPayTerms, bool DeleteAllPayTerms, DbConnection Connection)
        {
            // The delete runs before the loop, so with DeleteAllPayTerms set the table ends up
            // holding only the incoming list. Otherwise terms missing from the list are left as
            // they are.
            if (DeleteAllPayTerms)
            {
                DeletePayTerms(Connection);
            }

            for (int i = 0; i < alPayTerms.Count; i++)
            {
                PayTerms oPayTerms = (PayTerms)alPayTerms[i];

                // Looks up the row for this PayTermsID so an existing term is overwritten in place
                // and a new one is inserted, letting the same list be imported again without
                // duplicate keys.
                string strSQL = "SELECT * FROM PayTerms WHERE PayTermsID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oPayTerms.PayTermsID);
                DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Connection);
                oCommand.CommandType = CommandType.Text;
                using (DbDataAdapter oDataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
                {
                    DataSet dsPayTerms = new DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, oDataAdapter);
                    // AddWithKey loads the primary key into the DataTable, which the command
                    // builder needs to generate the UPDATE for an existing row.
                    oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    oDataAdapter.Fill(dsPayTerms, "PayTerms");

                    DataRow dr;
                    if (dsPayTerms.Tables[0].Rows.Count == 0)
                    {
                        dr = dsPayTerms.Tables[0].NewRow();
                    }
                    else
                    {
                        dr = dsPayTerms.Tables[0].Rows[0];
                    }

                    dr["PayTermsID"] = oPayTerms.PayTermsID;
                    dr["PayTermsCode"] = oPayTerms.PayTermsCode;
                    dr["Terms"] = oPayTerms.Terms;
                    dr["Abbrev"] = oPayTerms.Abbrev;
                    dr["DiscountPct"] = oPayTerms.DiscountPct;
                    dr["DiscountDay"] = oPayTerms.DiscountDay;
                    dr["InvoiceDay"] = oPayTerms.InvoiceDay;
                    dr["AlwaysVisible"] = Convert.ToInt32(oPayTerms.AlwaysVisible);
                    if ((oPayTerms.Notes == null) || (oPayTerms.Notes.Length == 0))
                    {
                        dr["Notes"] = System.DBNull.Value;
                    }
                    else
                    {
                        dr["Notes"] = oPayTerms.Notes;
                    }
                    // The row count is read again here. It is still zero only when NewRow was used
                    // above, because NewRow does not attach the row to the table until Rows.Add.
                    if (dsPayTerms.Tables[0].Rows.Count == 0)
                    {
                        dsPayTerms.Tables[0].Rows.Add(dr);
                    }
                    // Each pay term is written through its own adapter and data set, one round
                    // trip per term, so the terms already processed stay saved if a later one
                    // throws.
                    oDataAdapter.Update(dsPayTerms, "PayTerms");
                }
            }
            return true;
        }
        /// <summary>
        /// Holds the shared lock for the whole import, opens its own connection and closes it
        /// afterwards. If the import throws, CloseDBConnection is skipped.
        /// </summary>
        public bool AddPayTerms(PayTermsList alPayTerms, bool DeleteAllPayTerms)
        {
            lock (m_oLockObject)
            {
                DbConnection oDBConn = GetDBConnection();
                bool retval = AddPayTerms(alPayTerms, DeleteAllPayTerms, oDBConn);
                CloseDBConnection(oDBConn);
                return retval;
            }
        }

        //Description: This function handles the delete of all rows in the PAY TERMS Table
        //Input Value: DbConnection pplusConn - connection to the local database
        //Output Value:	None
        private void DeletePayTerms(DbConnection pplusConn)
        {
            string strSQL;
            strSQL = "DELETE FROM PayTerms";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
            oCommand.ExecuteNonQuery();
        }
        #endregion // PayTerms Methods

        #region Client To PayTerms Methods

        //Description: This function handles the bulk import of the CLIENT TO PAY TERMS table
        //Input Value: string sXML - XML holding the ClientsToPayTerms rows as children of the root element
        //Output Value:	bool, always true
        // psuedo-code
        // delete the existing rows for the client (or all rows if no client is given)
        // build the SQL string to get the schema of the CLIENTS TO PAY TERMS table
        // get a command for this dialect
        // get a data adapter
        // fill the data adapter with a data set meaning create a dataset
        //   that has all of the column information based on the results of the sql string
        // set the missing schema action to error so that we do not allow additions
        // get a new Xml document object
        // load the incoming XML into the Xml document
        // Loop through all the child nodes
        //	get a new row for the data table
        //  get each Xml node - paytermsid, clientid and extrafield1
        //  set the attributes of this node into the new row
        //  add this data row to the data table
        // use the data adapter to do the update
        // return true
        public bool AddClientsPayTerms(string sXML, Guid ClientID, DbConnection Connection)
        {
            // The delete always runs, even when sXML is null or empty. A call with empty XML
            // therefore only clears the client's rows, or the whole table when ClientID is
            // Guid.Empty.
            DeleteClientsToPayTerms(ClientID, Connection);

            if (!string.IsNullOrEmpty(sXML))
            {
                // WHERE 1=0 returns no rows but gives the data set the table's columns, so NewRow
                // has the right schema and the adapter only inserts.
                string strSQL = "SELECT * FROM ClientsToPayTerms WHERE 1=0";
                DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Connection);
                oCommand.CommandType = CommandType.Text;
                using (DbDataAdapter oDataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
                {
                    DataSet dsClientsToPayTerms = new DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, oDataAdapter);
                    oDataAdapter.Fill(dsClientsToPayTerms, "ClientsToPayTerms");
                    // This is set after Fill, so it only affects later fills. The schema already
                    // loaded is the one the rows are built against.
                    oDataAdapter.MissingSchemaAction = MissingSchemaAction.Error;

                    XmlDocument oDoc = new XmlDocument();
                    oDoc.LoadXml(sXML);

                    // Each child of the root element becomes one inserted row. Nodes are expected
                    // to carry paytermsid and clientid children whose first attribute holds a
                    // GUID. If either is absent, or a value is not a GUID, an exception stops the
                    // import after the delete has already run.
                    foreach (XmlNode ChildNode in oDoc.DocumentElement.ChildNodes)
                    {
                        DataRow dr = dsClientsToPayTerms.Tables[0].NewRow();

                        //get each value
                        XmlNode node = ChildNode.SelectSingleNode("paytermsid");
                        Guid PayTermsID = new Guid(GetAttrValue(node,0));
                        dr["PayTermsID"] = PayTermsID;

                        node = ChildNode.SelectSingleNode("clientid");
                        Guid ClientsID = new Guid(GetAttrValue(node,0));
                        dr["ClientID"] = ClientsID;

                        node = ChildNode.SelectSingleNode("extrafield1");
                        // extrafield1 is optional. When the node is missing, has no attributes, or
                        // has an empty value, the column is left at its default.
                        if ((node != null) && (node.Attributes.Count > 0))
                        {
                            string strExtraField1 = GetAttrValue(node, 0);
                            if ((strExtraField1 != null) && (strExtraField1.Length > 0))
                            {
                                dr["ExtraField1"] = strExtraField1;
                            }
                        }

                        dsClientsToPayTerms.Tables[0].Rows.Add(dr);
                    }
                    oDataAdapter.Update(dsClientsToPayTerms, "ClientsToPayTerms");
                }
            }
			return true;
        }
        public bool AddClientsPayTerms(string sXML, Guid ClientID)
        {
            lock (m_oLockObject)
            {
                DbConnection oDBConn = GetDBConnection();
                bool retval = AddClientsPayTerms(sXML, ClientID, oDBConn);
                CloseDBConnection(oDBConn);
                return retval;
            }
        }

        //Description: This function handles the delete of the rows of a client in the CLIENTS TO PAY TERMS Table,
        //             or of all rows when no client is given
        //Input Value: Guid ClientID - client whose rows are deleted; DbConnection pplusConn - connection to the local database
        //Output Value:	None
        private void DeleteClientsToPayTerms(Guid ClientID, DbConnection pplusConn)
        {
            string strSQL;
            // Guid.Empty is the signal to clear the whole table rather than one client's rows.
            if (ClientID != Guid.Empty)
            {
                strSQL = "delete from ClientsToPayTerms where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            }
            else
            {
                strSQL = "DELETE FROM ClientsToPayTerms";
            }
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
            oCommand.ExecuteNonQuery();
        }
        #endregion // Client To PayTerms Methods

        #region SalesRep Methods

        /// <summary>
        /// Upserts sales reps through one reused parameterised command. Rows are updated when the
        /// ID already exists and inserted otherwise. The parameters are added in the same order as
        /// the ? placeholders in both statements below, which are positional.
        /// </summary>
        public bool AddSalesRep(SalesRepList alSalesRep, bool DeleteAllSalesReps, DbConnection Connection)
        {
            using (DbCommand simpleCommand = DBFactory.GetCommand(m_eCenterpointDBType))
            {
                simpleCommand.CommandType = CommandType.Text;
                simpleCommand.Connection = Connection;

                Dictionary<Guid, object> existingSalesReps = null;

                // When everything is deleted first, no existing IDs are read, so existingSalesReps
                // stays null. The check in the loop tests DeleteAllSalesReps first so that null is
                // never dereferenced.
                if (DeleteAllSalesReps)
                {
                    DeleteSalesRep(Connection);
                }
                else
                {
                    existingSalesReps = new Dictionary<Guid, object>();
                    simpleCommand.CommandText = "SELECT SalesRepID FROM SalesRep";
                    using (DbDataReader reader = simpleCommand.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // A dictionary is used as a set for fast ContainsKey lookups.
                            // Duplicate IDs are harmless because the indexer overwrites.
                            existingSalesReps[(Guid)reader[0]] = null;
                        }
                    }
                }

                DbParameter codeParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                codeParameter.DbType = DbType.String;
                simpleCommand.Parameters.Add(codeParameter);

                DbParameter nameParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                nameParameter.DbType = DbType.String;
                simpleCommand.Parameters.Add(nameParameter);

                //use NText for SqlServerCe NText and String for SQLite
                DbParameter noteParameter;
                DbParameter extraParameter;
                if (m_eCenterpointDBType == DataProviderType.SQLCE)
                {
                    noteParameter = DBFactory.GetParameter(m_eCenterpointDBType, SqlDbType.NText);
                    simpleCommand.Parameters.Add(noteParameter);
                    extraParameter = DBFactory.GetParameter(m_eCenterpointDBType, SqlDbType.NText);
                    simpleCommand.Parameters.Add(extraParameter);
                }
                else
                {
                    noteParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                    noteParameter.DbType = DbType.String;
                    simpleCommand.Parameters.Add(noteParameter);
                    extraParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                    extraParameter.DbType = DbType.String;
                    simpleCommand.Parameters.Add(extraParameter);
                }


                DbParameter userIDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                userIDParameter.DbType = DbType.Guid;
                simpleCommand.Parameters.Add(userIDParameter);

                DbParameter activeParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                activeParameter.DbType = DbType.Int32;
                simpleCommand.Parameters.Add(activeParameter);

                // sub-where clause
                DbParameter subWhereParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                subWhereParameter.DbType = DbType.Guid;
                simpleCommand.Parameters.Add(subWhereParameter);

                // SalesRepID comes last in both statements so that subWhereParameter, added last,
                // binds to it in either command.
                string updateText = "UPDATE SalesRep SET SalesRepCode = ?, RepName = ?, Notes = ?, ExtraData = ?, UserID = ?, Active = ? WHERE SalesRepID = ?";
                string insertText = "INSERT INTO SalesRep (SalesRepCode, RepName, Notes, ExtraData, UserID, Active, SalesRepID) VALUES (?, ?, ?, ?, ?, ?, ?)";

                for (int counter = 0; counter < alSalesRep.Count; counter ++)
                {
                    SalesRep salesRep = alSalesRep[counter];
                    Guid salesRepID = salesRep.SalesRepID;

                    subWhereParameter.Value = salesRepID;
                    codeParameter.Value = salesRep.SalesRepCode;
                    nameParameter.Value = salesRep.RepName;
                    noteParameter.Value = !string.IsNullOrEmpty(salesRep.Notes) ? salesRep.Notes : (object)DBNull.Value;
                    // Guid.Empty is stored as NULL, meaning no linked user.
                    userIDParameter.Value = salesRep.UserID != Guid.Empty ? salesRep.UserID : (object)DBNull.Value;
                    extraParameter.Value = !string.IsNullOrEmpty(salesRep.ExtraData) ? salesRep.ExtraData : (object)DBNull.Value;
                    // Active is a string bound to an Int32 parameter, so it has to convert to an
                    // integer or ExecuteNonQuery fails. An empty value is stored as NULL.
                    activeParameter.Value = !string.IsNullOrEmpty(salesRep.Active) ? salesRep.Active : (object)DBNull.Value;

                    // The known-ID set is not updated after an insert. If the same ID appears
                    // twice in one list, it is inserted twice.
                    if (!DeleteAllSalesReps && existingSalesReps.ContainsKey(salesRepID))
                    {
                        simpleCommand.CommandText = updateText;
                    }
                    else
                    {
                        simpleCommand.CommandText = insertText;
                    }
                    simpleCommand.ExecuteNonQuery();                    
                }

                // Clears the cached sales people so later reads see the imported data.
                if (m_oDataAccessCache != null)
                {
                    m_oDataAccessCache.SalesPeople.Clear();
                }

            }            
            return true;
        }
        public bool AddSalesRep(SalesRepList alSalesRep, bool DeleteAllSalesReps)
        {
            lock (m_oLockObject)
            {
                DbConnection oDBConn = GetDBConnection();
                bool retval = AddSalesRep(alSalesRep, DeleteAllSalesReps, oDBConn);
                CloseDBConnection(oDBConn);
                return retval;
            }
        }

        private void DeleteSalesRep(DbConnection pplusConn)
        {
            string strSQL;

            // The delete is committed before the upsert loop, so if an insert then fails, the
            // table is left empty or only partly filled.
            DbTransaction trans = pplusConn.BeginTransaction();
            strSQL = "DELETE FROM SalesRep";

            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
            oCommand.Transaction = trans;
            oCommand.ExecuteNonQuery();
            trans.Commit();

            if (m_oDataAccessCache != null)
            {
                m_oDataAccessCache.SalesPeople.Clear();
            }
        }
        #endregion //SalesRep Methods

        #region Clients To Sales Rep Methods

        public bool AddClientsSalesRep(string sXML, ClientsList AffectedClients, DbConnection Connection)
        {
            // Only the listed clients' links are removed. Links for other clients stay, and a null
            // or empty list deletes nothing before the inserts.
            if (AffectedClients != null && AffectedClients.Count > 0)
            {
                DeleteClientsSalesRep(AffectedClients, Connection);
            }

            if (!string.IsNullOrEmpty(sXML))
            {
                XmlDocument oDoc = new XmlDocument();
                oDoc.LoadXml(sXML);
                XmlNode rootNode = oDoc.DocumentElement;                
                if (rootNode.ChildNodes.Count > 0)
                {
                    // Insert-only. A link that already exists for a client not in AffectedClients
                    // is added again.
                    DbCommand simpleCommand = DBFactory.GetCommand(m_eCenterpointDBType,
                        "INSERT INTO ClientsToSalesRep (ClientID, SalesRepID, ExtraField1) VALUES (?, ?, ?)",
                        Connection);
                    simpleCommand.CommandType = CommandType.Text;

                    DbParameter clientIDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                    clientIDParameter.DbType = DbType.Guid;
                    simpleCommand.Parameters.Add(clientIDParameter);

                    DbParameter salesRepIDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                    salesRepIDParameter.DbType = DbType.Guid;
                    simpleCommand.Parameters.Add(salesRepIDParameter);

                    DbParameter extraFieldParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                    extraFieldParameter.DbType = DbType.String;
                    simpleCommand.Parameters.Add(extraFieldParameter);

                    foreach (XmlNode ChildNode in rootNode.ChildNodes)
                    {
                        // The clientid and salesrepid nodes must exist and hold a GUID in their
                        // first attribute. Otherwise the loop throws partway, leaving the earlier
                        // inserts in place.
                        clientIDParameter.Value = new Guid(GetAttrValue(ChildNode.SelectSingleNode("clientid"), 0));
                        salesRepIDParameter.Value = new Guid(GetAttrValue(ChildNode.SelectSingleNode("salesrepid"), 0)); ;
                        string extraField = string.Empty;
                        XmlNode extraNode = ChildNode.SelectSingleNode("extrafield1");
                        if (extraNode != null)
                        {
                            extraField = GetAttrValue(extraNode, 0);
                        }
                        // An empty or missing extrafield1 is stored as NULL, not as an empty
                        // string.
                        extraFieldParameter.Value = !string.IsNullOrEmpty(extraField) ? extraField : (object)DBNull.Value;
                        simpleCommand.ExecuteNonQuery();
                    }
                }
            }            
            return true;
        }
        public bool AddClientsSalesRep(string sXML, ClientsList AffectedClients)
        {
            lock (m_oLockObject)
            {
                DbConnection oDBConn = GetDBConnection();

                bool retval = AddClientsSalesRep(sXML, AffectedClients, oDBConn);
                CloseDBConnection(oDBConn);
                return retval;
            }
        }

        //Description: This function handles the delete of the rows of the given clients in the CLIENTS TO SALES REP Table
        //Input Value: ClientsList ClientsToDelete - clients whose rows are deleted
        //             DbConnection connectionToUse - Local connection to the database.
        //Output Value:	None
        private void DeleteClientsSalesRep(ClientsList ClientsToDelete, DbConnection connectionToUse)
        {
            string sSQLDelete;
            //build a delete based on the incoming list of clients
            sSQLDelete = "DELETE FROM ClientsToSalesRep WHERE ClientID IN" + GetClientListSQL(ClientsToDelete);

            using (DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQLDelete, connectionToUse))
            {
                oCommand.ExecuteNonQuery();
            }
        }
        #endregion //Clients To Sales Rep Methods
        
        #region SalesTerritories Methods
        public bool AddSalesTerritories(ZALDETIA.CommonLibrary.SalesTerritoryList oSalesTerritories)
        {
            lock (m_oLockObject)
            {
                try
                {
                    using (DbConnection oDBConn = GetDBConnection())
                    {
                        // The IDs are read up front so each territory can choose between UPDATE
                        // and INSERT. This is a linear List.Contains lookup per territory.
                        List<int> existingTerritories = new List<int>();
                        using (DbCommand simpleCommand = DBFactory.GetCommand(m_eCenterpointDBType))
                        {
                            simpleCommand.CommandType = CommandType.Text;
                            simpleCommand.Connection = oDBConn;

                            string selectSql = "SELECT ID FROM SalesTerritories";
                            simpleCommand.CommandText = selectSql;

                            using (DbDataReader reader = simpleCommand.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    // The cast needs the ID column to come back as a 32-bit
                                    // integer from the provider.
                                    existingTerritories.Add((int)reader[0]);
                                }
                            }

                            DbParameter codeParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                            codeParameter.DbType = DbType.String;
                            simpleCommand.Parameters.Add(codeParameter);

                            DbParameter idParameter = DBFactory.GetParameter(m_eCenterpointDBType);
                            idParameter.DbType = DbType.Int32;
                            simpleCommand.Parameters.Add(idParameter);

                            // Name comes first in both statements to match codeParameter, which
                            // was added before idParameter.
                            string updateText = "UPDATE SalesTerritories SET Name = ? WHERE ID = ?";
                            string insertText = "INSERT INTO SalesTerritories (Name, ID) VALUES (?, ?)";

                            foreach (SalesTerritory salesTerritory in oSalesTerritories)
                            {

                                idParameter.Value = salesTerritory.ID;
                                codeParameter.Value = salesTerritory.Name;

                                if (existingTerritories.Contains(salesTerritory.ID))
                                {
                                    simpleCommand.CommandText = updateText;
                                }
                                else
                                {
                                    simpleCommand.CommandText = insertText;
                                }
                                simpleCommand.ExecuteNonQuery();
                            }
                        }
                    }
                    return true; 
                }
                catch
                {
                    return false;
                }
            }
        }
        public ZALDETIA.CommonLibrary.SalesTerritoryList GetSalesTerritories()
        {
            lock (m_oLockObject)
            {
                // Create the list to return.
                ZALDETIA.CommonLibrary.SalesTerritoryList oSalesTerritories = new ZALDETIA.CommonLibrary.SalesTerritoryList();
                using (DbConnection oDBConn = GetDBConnection())
                {
                    using (DbCommand oCmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT ID, Name FROM SalesTerritories", oDBConn))
                    {
                        using (DbDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                ZALDETIA.CommonLibrary.SalesTerritory salesTerritory = new ZALDETIA.CommonLibrary.SalesTerritory();
                                salesTerritory.ID = Convert.ToInt32(oReader["ID"]);
                                salesTerritory.Name = Convert.ToString(oReader["Name"]);
                                oSalesTerritories.Add(salesTerritory);
                            }
                        }
                    }
                }
                return oSalesTerritories;
            }
        }
        #endregion //SalesTerritories
        
        #region MessageOfTheDay Methods

        /// <summary>
        /// This method returns the list of Messages Of The Day.
        /// </summary>
        /// <returns>Returns the list of Message of the Days.</returns>
        public clsMessageOfTheDayList GetAllMessageOfTheDay()
        {
            lock (m_oLockObject)
            {
                clsMessageOfTheDayList motdList = new clsMessageOfTheDayList();

                // Newest first by LastUpdated. The order of the returned list follows this.
                string strSQL = "SELECT * FROM MessageOfTheDay ORDER BY LastUpdated DESC";
                using (DbConnection cn = GetDBConnection())
                {
                    using (DbCommand nonQueryCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, cn))
                    {
                        nonQueryCommand.CommandType = CommandType.Text;
                        using (DbDataReader odr = nonQueryCommand.ExecuteReader())
                        {
                            while (odr.Read())
                            {
                                clsMessageOfTheDay motd = new clsMessageOfTheDay();

                                // Each column is read only when it is not NULL, so a NULL column
                                // leaves the property at its default.
                                if (odr["ID"] != System.DBNull.Value)
                                    motd.ID = new Guid(odr["ID"].ToString());

                                if (odr["Title"] != System.DBNull.Value)
                                    motd.Title = odr["Title"].ToString();

                                if (odr["Contents"] != System.DBNull.Value)
                                    motd.Contents = odr["Contents"].ToString();

                                if (odr["Priority"] != System.DBNull.Value)
                                    motd.Priority = Convert.ToInt32(odr["Priority"]);
                                
                                if (odr["DateCreated"] != System.DBNull.Value)
                                    motd.DateCreated = Convert.ToDateTime(odr["DateCreated"]);

                                if (odr["LastUpdated"] != System.DBNull.Value)
                                    motd.LastUpdated = Convert.ToDateTime(odr["LastUpdated"]);

                                // check for database null values"
                                if (odr["Format"] != System.DBNull.Value)
                                    motd.Format = (MessageFormat)Convert.ToInt32(odr["Format"]);

                                if (odr["Acknowledgeable"] != System.DBNull.Value)
                                    motd.Acknowledgeable = Convert.ToBoolean(odr["Acknowledgeable"]);

                                motdList.Add(motd);
                            }
                        }
                    }
                }

                // The brand and application lookups take the same lock again. This works because
                // C# lock is reentrant on the same thread.
                if (motdList.Count > 0)
                {
                    // get the MessageOfTheDay to Brand mapping for all the messages
                    GetMessageOfTheDayToBrands(motdList);
                    GetMessageOfTheDayToApplications(motdList);
                }

                return motdList;
            }
        }

        /// <summary>
        /// This method fills in the message/application mapping for each messageoftheday in the given list.
        /// </summary>
        /// <param name="MOTDList">List of messages for which to get the application mappings</param>
        public void GetMessageOfTheDayToApplications(clsMessageOfTheDayList MOTDList)
        {
            lock (m_oLockObject)
            {
                // list of messages to applications
                Dictionary<Guid, Dictionary<Guid, string>> listMOTDToApplications = new Dictionary<Guid, Dictionary<Guid, string>>();

                string strSQL = "SELECT * FROM MessageOfTheDayToApplications";
                using (DbConnection cn = GetDBConnection())
                {
                    using (DbCommand nonQueryCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, cn))
                    {
                        nonQueryCommand.CommandType = CommandType.Text;
                        using (DbDataReader odr = nonQueryCommand.ExecuteReader())
                        {
                            while (odr.Read())
                            {
                                Guid messageID = Guid.Empty;
                                Guid applicationID = Guid.Empty;
                                string applicationName = string.Empty;

                                if (odr["MessageID"] != System.DBNull.Value)
                                    messageID = new Guid(odr["MessageID"].ToString());

                                if (odr["ApplicationID"] != System.DBNull.Value)
                                    applicationID = new Guid(odr["ApplicationID"].ToString());

                                if (odr["Name"] != System.DBNull.Value)
                                    applicationName = odr["Name"].ToString();

                                // Rows with a NULL MessageID or ApplicationID are grouped under
                                // Guid.Empty. They only attach to a message whose ID is also
                                // Guid.Empty.
                                if (!listMOTDToApplications.ContainsKey(messageID))
                                    listMOTDToApplications.Add(messageID, new Dictionary<Guid, string>());

                                if (!listMOTDToApplications[messageID].ContainsKey(applicationID))
                                    listMOTDToApplications[messageID].Add(applicationID, applicationName);
                            }
                        }
                    }
                }

                if (MOTDList.Count > 0 && listMOTDToApplications.Count > 0)
                {
                    Guid messageID = Guid.Empty;
                    foreach (clsMessageOfTheDay motd in MOTDList)
                    {
                        messageID = motd.ID;

                        if (listMOTDToApplications.ContainsKey(messageID))
                        {
                            // The map is keyed by the message's own ID, so each message holds one
                            // inner dictionary. Duplicate application IDs keep the first name
                            // read.
                            if (!motd.MessagesToApplications.ContainsKey(messageID))
                                motd.MessagesToApplications.Add(messageID, new Dictionary<Guid, string>());

                            foreach (KeyValuePair<Guid, string> kvp in listMOTDToApplications[messageID])
                            {
                                if (!motd.MessagesToApplications[messageID].ContainsKey(kvp.Key))
                                    motd.MessagesToApplications[messageID].Add(kvp.Key, kvp.Value);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// This method gets the mapping of MOTDs to Brands and sets them appropriately in the passed list.
        /// </summary>
        /// <param name="messages">List of MOTDs whose brand mapping are to be retrieved.</param>
        private void GetMessageOfTheDayToBrands(clsMessageOfTheDayList messages)
        {
            lock (m_oLockObject)
            {
                // query to retrieve the MOTD to Brand mapping
                string strSQL = "SELECT MOTDTB.MessageID AS MODID, MOTDTB.BrandID FROM MessageOfTheDayToBrand MOTDTB ";

                // list of messages to brands
                Dictionary<Guid, List<int>> listMOTDToBrands = new Dictionary<Guid, List<int>>();

                using (DbConnection cn = GetDBConnection())
                {
                    using (DbCommand nonQueryCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, cn))
                    {
                        using (DbDataReader odr = nonQueryCommand.ExecuteReader())
                        {
                            while (odr.Read())
                            {
                                Guid messageID = Guid.Empty;
                                int brandID = -1;

                                if (odr["MODID"] != System.DBNull.Value)
                                    messageID = new Guid(odr["MODID"].ToString());

                                if (odr["BrandID"] != System.DBNull.Value)
                                    brandID = Convert.ToInt32(odr["BrandID"].ToString());

                                // if we have valid message and brand
                                if (messageID != Guid.Empty && brandID != -1)
                                {
                                    //if there is already a list for this message
                                    if (listMOTDToBrands.ContainsKey(messageID))
                                    {
                                        // add the brand to the list if it isn't already there
                                        if (!listMOTDToBrands[messageID].Contains(brandID))
                                            listMOTDToBrands[messageID].Add(brandID);
                                    }
                                    else
                                    {
                                        // add a list for this message
                                        listMOTDToBrands.Add(messageID, new List<int>());

                                        // add the brand to the list 
                                        listMOTDToBrands[messageID].Add(brandID);
                                    }
                                }
                            }
                        }
                    }
                }

                // if we have any messages to map the brands to and some brands to map
                if (messages.Count > 0 && listMOTDToBrands.Count > 0)
                {
                    foreach (clsMessageOfTheDay motd in messages)
                    {
                        if (listMOTDToBrands.ContainsKey(motd.ID))
                        {
                            // set the list of brands to which this message belongs to
                            motd.Brands = listMOTDToBrands[motd.ID];
                        }
                    }
                }
            }
        }

        /// <summary>
        /// This method computes the number of MessageOfTheDays for a specified user.
        /// </summary>
        /// <param name="userID">UserID for which to compute the message count.</param>
        /// <returns>Returns the number of message of the day for a user.</returns>
        public int MessageOfTheDayCount(Guid userID)
        {
            lock (m_oLockObject)
            {
                int count = 0;
                // The brands allowed for this user under the configured brand filter.
                List<int> brandsAllowed = GetBrandsAllowed(this.m_oAppConfig.BrandFilter, userID, null, true);

                DbDataReader dr;
                DbConnection cn = GetDBConnection();
                // A message with no brand rows counts for every brand (BrandID IS NULL after the
                // left join). The join produces one row per brand link, so a message linked to two
                // allowed brands is counted twice.
                StringBuilder query = new StringBuilder("SELECT Count(*) FROM MessageOfTheDay MOTD LEFT JOIN MessageOfTheDayToBrand MOTDTB ON MOTDTB.MessageID = MOTD.ID WHERE MOTDTB.BrandID IS NULL ");

                // if we have brand(s) set in the MOTD - no brand = all brands
                if (brandsAllowed != null && brandsAllowed.Count > 0)
                {
                    bool firstBrand = true;
                    query.Append("OR MOTDTB.BrandID IN ( ");
                    foreach (int brandID in brandsAllowed)
                    {
                        if (!firstBrand)
                            query.Append(", ");
                        else
                            firstBrand = false;

                        // Brand IDs are ints appended straight into the SQL. For example, 3 and 7
                        // give "OR MOTDTB.BrandID IN ( 3, 7)".
                        query.Append(brandID);
                    }
                    query.Append(")");
                }

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, query.ToString(), cn);

                cmd.CommandType = CommandType.Text;

                dr = cmd.ExecuteReader();

                if (dr.Read() && !dr.IsDBNull(0))
                    count = dr.GetInt32(0);
                else
                    count = 0;

                dr.Close();
                CloseDBConnection(cn);

                return count;
            }
        }

        /// <summary>
        /// This method returns the lastMsgOfTheDayUpdated.
        /// </summary>
        /// <param name="userID">User Id for which to get the last update time.</param>
        /// <returns>Returns the datetime when the last message was updated.</returns>
        public DateTime GetLastMsgOfTheDayUpdated(Guid userID)
        {
            lock (m_oLockObject)
            {
                // DateTime.MinValue is returned when the user has no row or the column is NULL.
                DateTime lastMsgOfTheDayUpdated = DateTime.MinValue;
                string strSQL;
                DbDataReader dr;
                DbConnection cn = GetDBConnection();

                // The GUID is quoted as a string literal rather than going through
                // SQLHelper.GetGuidSyntax, so the comparison depends on how the provider matches
                // text against the UserID column.
                strSQL = "SELECT LastMsgOfTheDayUpdated FROM Users WHERE UserID = '" + userID.ToString() + "'";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, cn);
                cmd.CommandType = CommandType.Text;

                dr = cmd.ExecuteReader();

                if (dr.Read() && !dr.IsDBNull(0))
                    lastMsgOfTheDayUpdated = dr.GetDateTime(0);

                dr.Close();
                CloseDBConnection(cn);

                return lastMsgOfTheDayUpdated;
            }
        }

        /// <summary>
        /// This method updates the lastMsgOfTheDayUpdated time.
        /// </summary>
        /// <param name="userID">User Id for which to update the last update time.</param>
        public bool UpdateLastMsgOfTheDayUpdated(Guid userID, DateTime lastMsgOfTheDayUpdated)
        {
            lock (m_oLockObject)
            {
                DbCommand cmd;
                DbDataAdapter da;
                DataSet ds;
                
                DbConnection cn = GetDBConnection();

                String strSQL = "SELECT UserID, LastMsgOfTheDayUpdated FROM Users WHERE UserID = '" + userID.ToString() + "'";

                cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, cn);
                cmd.CommandType = CommandType.Text;

                using (da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, da);

                    ds = new DataSet();
                    da.Fill(ds, "Users");

                    // should be only one row with the specified user
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        DataRow updateRow = ds.Tables[0].Rows[0];
                        // DateTime.MinValue means "now", stamping the local time at which the user
                        // saw the messages.
                        if (lastMsgOfTheDayUpdated == DateTime.MinValue)
                            updateRow["LastMsgOfTheDayUpdated"] = System.DateTime.Now;
                        else
                            updateRow["LastMsgOfTheDayUpdated"] = lastMsgOfTheDayUpdated;

                        da.Update(ds, "Users");
                    }

                    ds.Dispose();
                    ds = null;
                }

                CloseDBConnection(cn);

                return true;
            }
        }

        /// <summary>
        /// This method handles the bulk import of the MessageOfTheDay table.
        /// </summary>
        /// <param name="messages">List of message of the day to be added.</param>
        /// <returns>Returns true.</returns>
        public bool AddMessageOfTheDay(clsMessageOfTheDayList messages)
        {
            lock (m_oLockObject)
            {
                // delete the old MessageOfTheDay.
                DeleteMessageOfTheDay();

                string strSQL;
                DbCommand cmd;
                DbDataAdapter da;
                DataSet ds;
                DataRow dr;

                DbConnection cn = GetDBConnection();

                strSQL = "SELECT * FROM MessageOfTheDay";

                cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, cn);
                cmd.CommandType = CommandType.Text;

                using (da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    ds = new DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, da);
                    da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    da.Fill(ds, "MessageOfTheDay");

                    for (int iCount = 0; iCount < messages.Count; iCount++)
                    {
                        clsMessageOfTheDay messageOfTheDay = messages[iCount] as clsMessageOfTheDay;
                        dr = ds.Tables[0].NewRow();
                        FillMsgOfTheDayRow(ref dr, messageOfTheDay);
                        ds.Tables[0].Rows.Add(dr);
                        // Update runs after every added row. Rows already saved are unchanged, so
                        // each call writes only the new one, and messages before a failure stay
                        // stored.
                        da.Update(ds, "MessageOfTheDay");
                    }

                    ds.Dispose();
                    ds = null;
                }

                CloseDBConnection(cn);

                // Brand and application links are written after the connection is closed. Each
                // helper is expected to open its own connection.
                FillMOTDToBrands(messages);
                FillMessageOfTheDayToApplications(messages);

                return true;
            }
        }
        #endregion // MessageOfTheDay Methods
    }
}
