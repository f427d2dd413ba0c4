/*
 * Reads and rewrites lookup data in the local database: order types, accessory management entries,
 * quote header expandable fields, global settings, product types, warranties, warranty lengths and
 * client-to-warranty links. Each public Add method has two overloads. One is a wrapper that takes
 * m_oLockObject, gets a connection from GetDBConnection and closes it with CloseDBConnection; the
 * other does the work on a connection the caller supplies, so a caller can run several writes on
 * one connection. Reads build SQL text, step through a DbDataReader and map each row into a list
 * or collection. Writes either empty a table and refill it from a WHERE 1=0 schema query, or fetch
 * each row by ID and edit or create it, then push the changes through a data adapter's Update.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections.Generic;
using System.Linq;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;


namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
        /// <summary>
        /// Lists the order types linked to a client through ClientsToOrderTypes, sorted by name, as
        /// name/value pairs whose Value is the OrderTypeID as text. It opens its own connection
        /// through GetSQLToAccessDBConnection rather than GetDBConnection, and it does not take
        /// m_oLockObject. A client with no linked types gives an empty list, not null.
        /// </summary>
        public List<clsNameValue> GetOrderTypesForClient(Guid ClientID, bool IsManufacturer)
        {
            List<clsNameValue> ordertypes = new List<clsNameValue>();
            using (IDbConnection pplusConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
            {
                pplusConn.Open();
                // The client GUID is written into the SQL text in the form SQLHelper.GetGuidSyntax
                // returns for the configured database type, so the literal's format follows
                // m_eCenterpointDBType.
                string sSQL = "SELECT OrderTypes.OrderTypeID, OrderTypes.Name FROM OrderTypes, ClientsToOrderTypes WHERE ClientsToOrderTypes.OrderTypeID = OrderTypes.OrderTypeID AND ClientsToOrderTypes.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                // Callers that are not manufacturers see only order types with InternalUserOnly =
                // 0, while manufacturers also see internal-only types. This filter has to be
                // appended before the ORDER BY clause, which is why the sort is added last.
                if (!IsManufacturer)
                {
                    sSQL += " AND InternalUserOnly = 0";
                }
                sSQL += " ORDER BY OrderTypes.Name ASC";
                using (DbCommand myCommand = DBFactory.GetCommand(sSQL, pplusConn))
                {
                    myCommand.CommandType = CommandType.Text;
                    using (DbDataReader objR = myCommand.ExecuteReader())
                    {
                        while (objR.Read())
                        {
                            clsNameValue myValue = new clsNameValue();
                            myValue.Name = objR["Name"].ToString();
                            myValue.Value = objR["OrderTypeID"].ToString();
                            ordertypes.Add(myValue);
                        }
                    }
                }
            }
            return ordertypes;
        }

        /// <summary>
        /// Looks up one order type's name by its ID. Unlike the warranty length lookups further
        /// down, an unknown ID returns null rather than an empty object, so callers must check for
        /// null. Value is filled from the argument rather than from the row.
        /// </summary>
        public clsNameValue GetOrderTypeByID(int OrderTypeID)
        {
            clsNameValue ordertype = null;
            using (IDbConnection pplusConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
            {
                pplusConn.Open();
                using (DbCommand myCommand = DBFactory.GetCommand("SELECT Name FROM OrderTypes WHERE OrderTypeID = " + OrderTypeID.ToString(), pplusConn))
                {
                    myCommand.CommandType = CommandType.Text;
                    using (DbDataReader objR = myCommand.ExecuteReader())
                    {
                        if (objR.Read())
                        {
                            ordertype = new clsNameValue();
                            ordertype.Name = objR["Name"].ToString();
                            ordertype.Value = OrderTypeID.ToString();
                        }
                    }
                }
            }
            return ordertype;
        }

        #region Accessory Management methods

        /// <summary>
        /// Loads the whole AccessoryManagement table into a new DataSet under the table name
        /// AccessoryManagement, ordered by its OrderBy column. The work runs under m_oLockObject,
        /// so it never overlaps any other method here that takes the same lock.
        /// </summary>
        public DataSet GetAllAccessoryManagement()
        {
            lock (m_oLockObject)
            {
                string sql;
                DbCommand myCommand;
                DataSet myData;
                DbConnection pplusConn = GetDBConnection();
                sql = "select * from AccessoryManagement ORDER BY OrderBy";
                myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                myCommand.CommandType = CommandType.Text;
                using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
                {
                    myData = new DataSet();
                    sqlAdapter.Fill(myData, "AccessoryManagement");
                }
                CloseDBConnection(pplusConn);
                return myData;
            }
        }

        /// <summary>
        /// Writes accessory management rows on a connection the caller has already obtained.
        /// DeleteAccessoryManagementList runs first on that connection. Each item is then fetched
        /// by its AccessoryManagementID and either edited in place or created as a new row, which
        /// costs one select and one adapter update per item. The method always returns true, and
        /// database errors reach the caller as exceptions.
        /// </summary>
        public bool AddAccessoryManagementList(List<AccessoryManagementInformation> oAccMgmtList, DbConnection Connection)
        {
            DeleteAccessoryManagementList(Connection);

            DbCommand myCommand;
            DataSet myData;
            DataRow myRow;
            foreach (AccessoryManagementInformation oAcc in oAccMgmtList)
            {
                string sql = "SELECT * FROM AccessoryManagement WHERE AccessoryManagementID = " + oAcc.AccessoryManagementID.ToString();
                myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
                myCommand.CommandType = CommandType.Text;
                using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
                {
                    myData = new DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, sqlAdapter);
                    // AddWithKey makes Fill load the table's primary key information into the
                    // DataTable schema along with the columns.
                    sqlAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    sqlAdapter.Fill(myData, "AccessoryManagement");
                    // Zero rows means the ID is not in the table, so a detached new row is
                    // created. Otherwise the single matching row is edited, and that edit marks it
                    // as modified.
                    if (myData.Tables[0].Rows.Count == 0)
                    {
                        myRow = myData.Tables[0].NewRow();
                    }
                    else
                    {
                        myRow = myData.Tables[0].Rows[0];
                    }
                    myRow["AccessoryManagementID"] = oAcc.AccessoryManagementID;
                    myRow["Code"] = oAcc.Code;
                    myRow["Description"] = oAcc.Description;
                    myRow["OrderBy"] = oAcc.OrderBy;
                    myRow["Security"] = oAcc.Security;
                    myRow["LastUpdated"] = oAcc.LastUpdated;
                    myRow["Deleted"] = oAcc.Deleted;

                    // NewRow does not attach the row, so the count is still zero exactly when a
                    // new row was created, and only then is the row added. Update then sends an
                    // insert for an added row or an update for a modified one.
                    if (myData.Tables[0].Rows.Count == 0)
                    {
                        myData.Tables[0].Rows.Add(myRow);
                    }

                    sqlAdapter.Update(myData, "AccessoryManagement");
                }
            }
            return true;
        }

        /// <summary>
        /// Locked wrapper: it gets a connection, runs the overload above on it, then closes the
        /// connection.
        /// </summary>
        public bool AddAccessoryManagementList(List<AccessoryManagementInformation> oAccMgmtList)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                var result = AddAccessoryManagementList(oAccMgmtList, pplusConn);
                CloseDBConnection(pplusConn);
                return result;
            }
        }

        #endregion Accessory Management methods

        /// <summary>
        /// Reads the active quote header expandable fields, where a NULL or 0 IsDeactivated counts
        /// as active. Internal users get every active field except external-only ones, and other
        /// users get every active field except internal-only ones. A NULL flag counts as 0 in both
        /// filters.
        /// </summary>
        private QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode, DbConnection pplusConn)
        {
            QuoteHeaderExpandableFieldList list = new QuoteHeaderExpandableFieldList();
            string sql = "";
            if (InternalUser)
                sql = "SELECT * FROM QuoteHeaderExpandableFields WHERE (IsDeactivated IS NULL OR IsDeactivated = 0) AND (IsExternalOnly IS NULL OR IsExternalOnly = 0)";
            else
                sql = "SELECT * FROM QuoteHeaderExpandableFields WHERE (IsDeactivated IS NULL OR IsDeactivated = 0) AND (IsInternalOnly IS NULL OR IsInternalOnly = 0)";

            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            myCommand.CommandType = CommandType.Text;
            using (DbDataReader dr = myCommand.ExecuteReader())
            {
                while (dr.Read())
                {
                    QuoteHeaderExpandableField field = new QuoteHeaderExpandableField();
                    // The direct cast unboxes the value, so the ID column must come back as a
                    // 32-bit integer or the cast throws InvalidCastException.
                    field.ID = (int)dr["ID"];

                    // Each nullable column is checked for DBNull before it is copied. A NULL
                    // leaves the property at the value a new QuoteHeaderExpandableField starts
                    // with.
                    if (dr["FieldValue"] != DBNull.Value)
                        field.Value = dr["FieldValue"].ToString();
                    if (dr["Description"] != DBNull.Value)
                        field.Description = dr["Description"].ToString();
                    // The stored flag is inverted here, so IsDeactivated = 1 gives Active = false.
                    if (dr["IsDeactivated"] != DBNull.Value)
                        field.Active = !Convert.ToBoolean(dr["IsDeactivated"]);
                    if (dr["IsInternalOnly"] != DBNull.Value)
                        field.InternalOnly = Convert.ToBoolean(dr["IsInternalOnly"]);
                    if (dr["IsExternalOnly"] != DBNull.Value)
                        field.ExternalOnly = Convert.ToBoolean(dr["IsExternalOnly"]);

                    list.Add(field);
                }
            }
            return list;
        }

        /// <summary>
        /// Public entry point. It holds m_oLockObject for the read and disposes the connection
        /// through using rather than through CloseDBConnection. The empty list created first is
        /// replaced by the result of the private overload.
        /// </summary>
        public QuoteHeaderExpandableFieldList GetQuoteHeaderExpandableFields(bool InternalUser, bool EditMode)
        {
            QuoteHeaderExpandableFieldList list = new QuoteHeaderExpandableFieldList();
           
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    list = GetQuoteHeaderExpandableFields(InternalUser, EditMode, pplusConn);
                }
            }
            return list;
        }

        /// <summary>
        /// Returns a field's FieldValue, optionally followed by " - " and its Description. For
        /// example, FieldValue "A" with Description "B" and includeTitle set gives "A - B". An
        /// unknown ID gives an empty string. This method does not take m_oLockObject.
        /// </summary>
        public string GetQuoteHeaderExpandableFieldValueByID(int ID, bool includeTitle)
        {
            string value = "";
            DbConnection pplusConn = GetDBConnection();
            string sql = "SELECT FieldValue, Description FROM QuoteHeaderExpandableFields WHERE ID = " + ID.ToString();
            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            myCommand.CommandType = CommandType.Text;
            
            DbDataReader dr = myCommand.ExecuteReader();
            if (dr.Read())
            {
                if (dr["FieldValue"] != DBNull.Value)
                    value = dr["FieldValue"].ToString();
                // With includeTitle set, a NULL FieldValue still gets the separator, giving " -
                // B". A NULL Description converts to an empty string through DBNull.ToString,
                // giving "A - ".
                if (includeTitle)
                    value = value + " - " + dr["Description"].ToString();
            }

            dr.Close();
            CloseDBConnection(pplusConn);

            return value;

        }

        /// <summary>
        /// Writes each field on the caller's connection by ID, with one select and one adapter
        /// update per field. Unlike the product type and warranty writers, nothing is deleted
        /// first, so fields missing from oList stay in the table. The method always returns true,
        /// and errors propagate.
        /// </summary>
        public bool AddQuoteHeaderExpandableFields(QuoteHeaderExpandableFieldList oList, DbConnection Connection)
        {
            foreach (QuoteHeaderExpandableField field in oList)
            {
                string sql = "SELECT * FROM QuoteHeaderExpandableFields WHERE ID = " + field.ID.ToString();
                DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
                myCommand.CommandType = CommandType.Text;
                using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, sqlAdapter);
                    DataSet myData = new DataSet();
                    sqlAdapter.Fill(myData, "QuoteHeaderExpandableFields");

                    bool NewRow = false;
                    DataRow myRow = null;
                    if (myData.Tables[0].Rows.Count == 0)
                    {
                        myRow = myData.Tables[0].NewRow();
                        NewRow = true;
                    }
                    else
                    {
                        myRow = myData.Tables[0].Rows[0];
                    }
                    myRow["FieldValue"] = field.Value;
                    myRow["Description"] = field.Description;
                    // Active is stored inverted, which matches how GetQuoteHeaderExpandableFields
                    // reads it back.
                    myRow["IsDeactivated"] = !field.Active;
                    myRow["IsInternalOnly"] = field.InternalOnly;
                    myRow["IsExternalOnly"] = field.ExternalOnly;
                    // ID is assigned only on a new row, because an existing row already holds the
                    // ID it was selected by.
                    if (NewRow)
                    {
                        myRow["ID"] = field.ID;
                        myData.Tables[0].Rows.Add(myRow);
                    }

                    sqlAdapter.Update(myData, "QuoteHeaderExpandableFields");
                }
            }
            return true;
        }

        /// <summary>
        /// Reads every GlobalSettings row into a GlobalSettings collection keyed by SettingName,
        /// while holding m_oLockObject. Rows whose name or value is NULL are skipped. An empty
        /// table gives an empty collection.
        /// </summary>
        public GlobalSettings GetGlobalSettings()
        {
            GlobalSettings Settings = new GlobalSettings();

            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    string sql = "SELECT * FROM GlobalSettings";
                    using (DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn))
                    {
                        using (DbDataReader dr = myCommand.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                if (dr["SettingName"] != DBNull.Value && dr["SettingValue"] != DBNull.Value)
                                {
                                    string SettingName = dr["SettingName"].ToString();
                                    string SettingValue = dr["SettingValue"].ToString();
                                    Settings.Add(SettingName, new GlobalSetting(SettingName, SettingValue));
                                }
                            }
                        }
                    }
                }
            }
            return Settings;
        }

        /// <summary>
        /// Locked wrapper that turns any exception from the overload into a false result. The
        /// finally block closes the connection on both paths.
        /// </summary>
        public bool AddGlobalSettings(GlobalSettings lSettings)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                try
                {
                    return AddGlobalSettings(lSettings, pplusConn);
                }
                catch
                {
                    return false;
                }
                finally { CloseDBConnection(pplusConn); }
            }
        }
        
        /// <summary>
        /// Replaces the whole GlobalSettings table. Every row is deleted first, then each setting
        /// is inserted through a parameterised command. An empty collection therefore leaves the
        /// table empty, and the insert command is not even created.
        /// </summary>
        public bool AddGlobalSettings(GlobalSettings lSettings, DbConnection conn)
        {
            string sql = "DELETE FROM GlobalSettings";
            using (DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
            {
                myCommand.ExecuteNonQuery();
            }
            sql = "INSERT INTO GlobalSettings (SettingName, SettingValue) VALUES (@Name,@Value)";
            if (lSettings.Count > 0)
            {
                using (DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn))
                {
                    foreach (GlobalSetting setting in lSettings.Values)
                    {
                        // Name and value are passed as parameters rather than pasted into the SQL
                        // text, so quote characters inside a value stay part of the value.
                        myCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Name", setting.Name));
                        myCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Value", setting.Value));
                        myCommand.ExecuteNonQuery();
                        // One command object is reused for every insert, so its parameters are
                        // cleared after each execution. Without this, the next pass would add a
                        // second @Name and @Value.
                        myCommand.Parameters.Clear();
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Returns one setting's value from the cache held in GlobalSettings, which is filled from
        /// the table on first use. An unknown name returns an empty string. AddGlobalSettings does
        /// not reset this cache, so values written after the first load are not seen here unless
        /// GlobalSettings is set back to null.
        /// </summary>
        public string GetGlobalSetting(string settingName)
        {
            string settingValue = string.Empty;
            if (GlobalSettings == null)
                GlobalSettings = GetGlobalSettings();

            if (GlobalSettings != null && GlobalSettings.ContainsKey(settingName))
                settingValue = GlobalSettings[settingName].Value;

            return settingValue;
        }

        /// <summary>
        /// Locked wrapper for the overload that writes fields by ID. An exception yields false, and
        /// the connection is closed in finally.
        /// </summary>
        public bool AddQuoteHeaderExpandableFields(QuoteHeaderExpandableFieldList oList)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                try
                {
                    return AddQuoteHeaderExpandableFields(oList, pplusConn);
                }
                catch
                {
                    return false;
                }
                finally { CloseDBConnection(pplusConn); }
            }
        }

        #region ProductTypes Methods

        /// <summary>
        /// Get a list of all the product types from the centerpoint 2 database
        /// </summary>
        /// <returns></returns>
        public ProductTypeList GetProductTypes()
        {
            // The lock is held for the whole read, and the connection is closed in finally even
            // when the query throws. Rows with a NULL Name are left out. ProductTypeID goes
            // through Convert.ToInt32, so any numeric column type that fits an int is accepted.
            lock (m_oLockObject)
            {
                ProductTypeList ls = new ProductTypeList();
                DbConnection pplusConn = null;

                try
                {
                    pplusConn = GetDBConnection();
                    DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT ProductTypeID, Name FROM ProductTypes ORDER BY Name ASC", pplusConn);
                    myCommand.CommandType = CommandType.Text;
                    using (DbDataReader reader = myCommand.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            if (reader["Name"] != DBNull.Value)
                            {
                                ls.Add(new ProductType(Convert.ToInt32(reader["ProductTypeID"]), Convert.ToString(reader["Name"])));
                            }
                        }
                    }
                }
                finally
                {
                    CloseDBConnection(pplusConn);
                }
                return ls;
            }
        }

        /// <summary>
        /// Add the given list of product types to the product type table, returns true if successful.
        /// </summary>
        /// <param name="ProductTypes"></param>
        /// <param name="Connection"></param>
        /// <returns></returns>
        public bool AddProductTypes(ProductTypeList ProductTypes, DbConnection Connection)
        {
            // The table is emptied first. Then a WHERE 1=0 query, which matches no rows, gives the
            // DataSet an empty table with the table's columns and key. Each product type is added
            // as a new row, and one Update call writes them all as inserts.
            DeleteProductTypes(Connection);
            DbCommand myCommand = null;
            DataSet myData;
            DataRow myRow;

            string sql = "SELECT ProductTypeID, Name FROM ProductTypes WHERE 1=0";
            myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
            myCommand.CommandType = CommandType.Text;
            using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
            {
                myData = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, sqlAdapter);
                sqlAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                sqlAdapter.Fill(myData, "ProductTypes");
                foreach (ProductType pType in ProductTypes)
                {
                    // Items with ID 0 are skipped, so after the delete they are no longer in the
                    // table.
                    if (pType.ID != 0)
                    {
                        myRow = myData.Tables[0].NewRow();
                        myRow["ProductTypeID"] = pType.ID;
                        myRow["Name"] = pType.Name;
                        myData.Tables[0].Rows.Add(myRow);
                    }
                }
                sqlAdapter.Update(myData, "ProductTypes");
            }

            return true;
        }

        /// <summary>
        /// Add the given list of product types to the product type table, returns true if successful.
        /// </summary>
        /// <param name="ProductTypes"></param>
        /// <returns></returns>
        public bool AddProductTypes(ProductTypeList ProductTypes)
        {
            // Locked wrapper. Unlike AddGlobalSettings it has no catch, so exceptions reach the
            // caller, while finally still closes the connection.
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = false;
                try
                {
                    result = AddProductTypes(ProductTypes, pplusConn);
                }
                finally
                {
                    CloseDBConnection(pplusConn);
                }
                return result;
            }
        }

        /// <summary>
        /// Delete all records in the product types table.
        /// </summary>
        /// <param name="DbConn"></param>
        private void DeleteProductTypes(DbConnection DbConn)
        {
            string sql = "DELETE FROM ProductTypes";
            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, DbConn);
            myCommand.ExecuteNonQuery();
        }

        #endregion ProductTypes Methods

        #region Warranties Methods

        /// <summary>
        /// Get warranties available to a client.  Any warranty marked as ForAllClients
        /// is included.  
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        private WarrantyList GetWarrantiesAvailable(Guid ClientID, DbConnection pplusConn)
        {
            WarrantyList list = new WarrantyList();
            string sql = "SELECT Warranties.* FROM Warranties ";
            // With Guid.Empty no join and no client filter are added, so every warranty not marked
            // deleted is returned. For any other client, the left outer join keeps warranties that
            // have no client link, and the filter below keeps those with ForAllClients = 1 or a
            // link to this client.
            if (ClientID != Guid.Empty)
                sql += "LEFT OUTER JOIN ClientsToWarranties ON Warranties.WarrantyID = ClientsToWarranties.WarrantyID ";

            // Deleted may be NULL, and NULL counts as not deleted.
            sql += "WHERE (Warranties.Deleted IS NULL OR Warranties.Deleted = 0) ";

            if (ClientID != Guid.Empty)
                sql += "AND (Warranties.ForAllClients = 1 OR ClientsToWarranties.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + ") ";
            sql += "ORDER BY Warranties.Name";
            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            myCommand.CommandType = CommandType.Text;
            using (DbDataReader dr = myCommand.ExecuteReader())
            {
                while (dr.Read())
                {
                    Warranty warranty = new Warranty();
                    // SetData reads its values from the reader's current row. The query selects
                    // only Warranties.*, so no columns from the joined table reach it.
                    warranty.SetData(dr);
                    list.Add(warranty);
                }
            }
            return list;
        }

        /// <summary>
        /// Returns a list of all the warranties in the system
        /// </summary>
        /// <returns></returns>
        public WarrantyList GetAllWarranties()
        {
            // Unlike GetWarrantiesAvailable, this returns deleted warranties as well, and it does
            // not take m_oLockObject. The finally block closes the connection and disposes the
            // reader even if a read throws.
            WarrantyList list = new WarrantyList();
            DbConnection pplusConn = null;
            DbDataReader dr = null;
            try
            {
                pplusConn = GetDBConnection();
                string sql = "SELECT * FROM Warranties ORDER BY Name";
                DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                myCommand.CommandType = CommandType.Text;
                dr = myCommand.ExecuteReader();
                while (dr.Read())
                {
                    Warranty warranty = new Warranty();
                    warranty.SetData(dr);
                    list.Add(warranty);
                }
            }
            finally
            {
                CloseDBConnection(pplusConn);
                if (dr != null)
                    dr.Dispose();
            }
            return list;
        }

        /// <summary>
        /// Returns a list of all the warranty lengths in the system
        /// </summary>
        /// <returns></returns>
        public WarrantyLengthList GetAllWarrantyLengths()
        {
            // Returns the lengths of every warranty, deleted ones included, without taking
            // m_oLockObject.
            WarrantyLengthList list = new WarrantyLengthList();
            DbConnection pplusConn = null;
            DbDataReader dr = null;
            try
            {
                pplusConn = GetDBConnection();
                // The brackets quote Length as a column identifier. Rows are sorted by StartDate
                // first, then by Length.
                string sql = "SELECT * FROM WarrantyLengths ORDER BY StartDate, [Length]";
                DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                myCommand.CommandType = CommandType.Text;
                dr = myCommand.ExecuteReader();
                while (dr.Read())
                {
                    WarrantyLength length = new WarrantyLength();
                    length.SetData(dr);
                    list.Add(length);
                }
            }
            finally
            {
                CloseDBConnection(pplusConn);
                if (dr != null)
                    dr.Dispose();
            }
            return list;
        }

        /// <summary>
        /// Returns a single WarrantyLength object specified by its ID.  If the warranty length
        /// is not found, an empty object is returned.
        /// </summary>
        /// <param name="WarrantyLengthID"></param>
        /// <returns></returns>
        public WarrantyLength GetWarrantyLength(int WarrantyLengthID)
        {
            // The result is never null. When no row matches, the caller gets back a WarrantyLength
            // that SetData never filled.
            WarrantyLength length = new WarrantyLength();

            DbConnection pplusConn = null;
            DbDataReader dr = null;
            try
            {
                pplusConn = GetDBConnection();
                string sql = "SELECT * FROM WarrantyLengths WHERE WarrantyLengthID = " + WarrantyLengthID.ToString();
                DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                myCommand.CommandType = CommandType.Text;
                dr = myCommand.ExecuteReader();
                if (dr.Read())
                {
                    length.SetData(dr);
                }
            }
            finally
            {
                CloseDBConnection(pplusConn);
                if (dr != null)
                    dr.Dispose();
            }
            return length;
        }

        /// <summary>
        /// Returns the warranty length for the specified warranty that contains the specified date.
        /// </summary>
        /// <param name="WarrantyID"></param>
        /// <param name="WarrantyDate"></param>
        /// <returns></returns>
        public WarrantyLength GetWarrantyLength(int WarrantyID, DateTime WarrantyDate)
        {
            WarrantyLength length = new WarrantyLength();

            DbConnection pplusConn = null;
            DbDataReader dr = null;
            try
            {
                pplusConn = GetDBConnection();
                // The date is formatted as year-month-day, which drops any time of day. Both
                // bounds are inclusive, so a length whose StartDate and StopDate fall on the same
                // day matches that day. A row with a NULL StartDate or StopDate never matches,
                // because comparisons with NULL are not true in SQL. AddWarrantyLengths leaves
                // those columns unset when it is given DateTime.MinValue.
                string sql = "SELECT * FROM WarrantyLengths WHERE WarrantyID = " + WarrantyID.ToString() +
                    " AND StartDate <= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, WarrantyDate.ToString("yyyy-MM-dd")) +
                    " AND StopDate >= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, WarrantyDate.ToString("yyyy-MM-dd"));
                DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                myCommand.CommandType = CommandType.Text;
                dr = myCommand.ExecuteReader();
                // If several ranges for one warranty contain the date, only the first row returned
                // is used. The query has no ORDER BY, so which row comes first is not fixed.
                if (dr.Read())
                {
                    length.SetData(dr);
                }
            }
            finally
            {
                CloseDBConnection(pplusConn);
                if (dr != null)
                    dr.Dispose();
            }
            return length;
        }

        /// <summary>
        /// Clears the Warranty table and repopulates it from
        /// the list provided.  Does not replace.  This should only be used by clients
        /// to update the warranty list from a download.  The method uses the provided
        /// connection which must be opened prior to calling.
        /// </summary>
        /// <param name="Warranties"></param>
        /// <param name="Connection"></param>
        /// <returns></returns>
        public bool AddWarranties(WarrantyList Warranties, DbConnection Connection)
        {
            DeleteWarranties(Connection);
            DbCommand myCommand = null;
            DataSet myData;
            DataRow myRow;

            string sql = "SELECT * FROM Warranties WHERE 1=0";
            myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
            myCommand.CommandType = CommandType.Text;
            using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
            {
                myData = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, sqlAdapter);
                sqlAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                sqlAdapter.Fill(myData, "Warranties");
                foreach (Warranty warranty in Warranties)
                {
                    // Every warranty in the list becomes a new row. Unlike AddProductTypes, there
                    // is no ID check here, so an ID of 0 is written as given.
                    myRow = myData.Tables[0].NewRow();
                    myRow["WarrantyID"] = warranty.ID;
                    myRow["Name"] = warranty.Name;
                    myRow["Code"] = warranty.Code;
                    // Booleans are stored as 0 or 1 through Convert.ToInt32, the same form that
                    // GetWarrantiesAvailable compares against with ForAllClients = 1 and Deleted =
                    // 0.
                    myRow["ForAllClients"] = Convert.ToInt32(warranty.ForAllClients);
                    myRow["Deleted"] = Convert.ToInt32(warranty.Deleted);
                    myData.Tables[0].Rows.Add(myRow);
                }
                sqlAdapter.Update(myData, "Warranties");
            }
            return true;
        }

        /// <summary>
        /// Clears the Warranty table and repopulates it from
        /// the list provided.  Does not replace.  This should only be used by clients
        /// to update the warranty list from a download.
        /// </summary>
        /// <param name="Warranties"></param>
        /// <returns></returns>
        public bool AddWarranties(WarrantyList Warranties)
        {
            // The lock is held across the delete and the refill, so no other locked method here
            // runs between them. Exceptions reach the caller, and finally closes the connection.
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = false;
                try
                {
                    result = AddWarranties(Warranties, pplusConn);
                }
                finally
                {
                    CloseDBConnection(pplusConn);
                }
                return result;
            }
        }

        /// <summary>
        /// Repopulates the warranty lengths table from the supplied list.  The method uses
        /// the provided connection which must be open prior to calling.
        /// </summary>
        /// <param name="WarrantyLengths"></param>
        /// <param name="Connection"></param>
        /// <returns></returns>
        public bool AddWarrantyLengths(WarrantyLengthList WarrantyLengths, DbConnection Connection)
        {
            // Same delete-then-refill pattern as AddWarranties: an empty schema query followed by
            // one Update of added rows.
            DeleteWarrantyLengths(Connection);
            DbCommand myCommand = null;
            DataSet myData;
            DataRow myRow;

            string sql = "SELECT * FROM WarrantyLengths WHERE 1=0";
            myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
            myCommand.CommandType = CommandType.Text;
            using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
            {
                myData = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, sqlAdapter);
                sqlAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                sqlAdapter.Fill(myData, "WarrantyLengths");
                foreach (WarrantyLength warranty in WarrantyLengths)
                {
                    myRow = myData.Tables[0].NewRow();
                    myRow["WarrantyLengthID"] = warranty.ID;
                    myRow["WarrantyID"] = warranty.WarrantyID;
                    myRow["Length"] = warranty.Length;
                    // DateTime.MinValue stands for no date. The column is left unassigned, so the
                    // row's default is written instead of the minimum date, and the date lookup by
                    // warranty can then never match that row.
                    if (warranty.StartDate != DateTime.MinValue)
                        myRow["StartDate"] = warranty.StartDate;
                    if (warranty.StopDate != DateTime.MinValue)
                        myRow["StopDate"] = warranty.StopDate;
                    // Status and Deleted are stored as integers through Convert.ToInt32.
                    myRow["Status"] = Convert.ToInt32(warranty.Status);
                    myRow["Deleted"] = Convert.ToInt32(warranty.Deleted);
                    myData.Tables[0].Rows.Add(myRow);
                }
                sqlAdapter.Update(myData, "WarrantyLengths");
            }
            return true;
        }

        /// <summary>
        /// Clears the warranty lengths table.  This should only be used by clients because
        /// they receive the list from the server and must overwrite.  On the server we
        /// do not want to do this.
        /// </summary>
        /// <param name="WarrantyLengths"></param>
        /// <returns></returns>
        public bool AddWarrantyLengths(WarrantyLengthList WarrantyLengths)
        {
            // Locked wrapper. Exceptions propagate, and finally closes the connection.
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool result = false;
                try
                {
                    result = AddWarrantyLengths(WarrantyLengths, pplusConn);
                }
                finally
                {
                    CloseDBConnection(pplusConn);
                }
                return result;
            }
        }

        /// <summary>
        /// Clears the warranty table
        /// </summary>
        /// <param name="pplusConn"></param>
        private void DeleteWarranties(DbConnection pplusConn)
        {
            string sql = "DELETE FROM Warranties";
            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Clears the warranty lengths table
        /// </summary>
        /// <param name="pplusConn"></param>
        private void DeleteWarrantyLengths(DbConnection pplusConn)
        {
            string sql = "DELETE FROM Warrantylengths";
            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Get the list of warranty ids assigned to a client
        /// </summary>
        /// <returns></returns>
        public List<int> GetClientsToWarranties(Guid ClientID)
        {
            // Returns the warranty IDs linked to one client, while holding m_oLockObject. A null
            // connection from GetDBConnection gives an empty list instead of an exception. The
            // reader is disposed before the connection is closed.
            lock (m_oLockObject)
            {
                List<int> list = new List<int>();

                DbConnection pplusConn = null;
                DbDataReader dr = null;
                try
                {
                    pplusConn = GetDBConnection();
                    if (pplusConn != null)
                    {
                        string sql = "SELECT WarrantyID FROM ClientsToWarranties WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                        DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                        myCommand.CommandType = CommandType.Text;
                        dr = myCommand.ExecuteReader();
                        while (dr.Read())
                        {
                            // NULL WarrantyID values are skipped. GetInt32 requires the column to
                            // be a 32-bit integer.
                            if (!dr.IsDBNull(0))
                            {
                                list.Add(dr.GetInt32(0));
                            }
                        }
                    }
                }
                finally
                {
                    if (dr != null)
                        dr.Dispose();
                    CloseDBConnection(pplusConn);
                }
                return list;
            }
        }

        /// <summary>
        /// Clears the client warranties table for the specified client id
        /// </summary>
        /// <param name="gClientID"></param>
        /// <param name="pplusConn"></param>
        private void DeleteClientsToWarranties(Guid gClientID, DbConnection pplusConn)
        {
            // Only the given client's links are removed; rows for other clients are left as they
            // are.
            string sql = "DELETE FROM ClientsToWarranties WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);
            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Add the given list of warranties to the client
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="lWarranties"></param>
        /// <param name="Connection"></param>

        private void AddClientsToWarranties(Guid ClientID, List<int> lWarranties, DbConnection Connection)
        {
            // Replaces one client's links. Its existing rows are deleted, then one row per entry
            // in lWarranties is added to an empty-schema table and written by a single Update. An
            // empty list only removes the client's links.
            DeleteClientsToWarranties(ClientID, Connection);
            DbCommand myCommand = null;
            DataSet myData;
            DataRow myRow;

            string sql = "SELECT * FROM ClientsToWarranties WHERE 1=0";
            myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
            myCommand.CommandType = CommandType.Text;
            using (var sqlAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
            {
                myData = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, sqlAdapter);
                sqlAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                sqlAdapter.Fill(myData, "ClientsToWarranties");
                for (int i = 0; i < lWarranties.Count; i++)
                {
                    myRow = myData.Tables[0].NewRow();
                    myRow["ClientID"] = ClientID;
                    myRow["WarrantyID"] = lWarranties[i];
                    myData.Tables[0].Rows.Add(myRow);
                }
                sqlAdapter.Update(myData, "ClientsToWarranties");
            }
        }
        #endregion Warranties Methods
    }
}
