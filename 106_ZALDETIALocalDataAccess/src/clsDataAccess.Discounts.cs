/*
 * Stores and loads discount data over a DbConnection of the provider type held in
 * m_eCenterpointDBType. This covers discount definitions with per-language translations, discount
 * assignments to clients and to client ship addresses, and the effective-date rows under those
 * assignments. Each public overload without a connection argument takes m_oLockObject, opens a
 * connection with GetDBConnection, calls the overload that takes a connection, and closes it. The
 * overloads that take a connection do not lock, so the caller must manage that. AddDiscounts
 * decides insert or update per row from key snapshots read before its loop; the client,
 * ship-address and effective-date writers instead delete the old rows and insert the new ones.
 * GetAllDiscounts reads the Discounts table into objects and then attaches each translation row to
 * its discount through a lookup keyed by DiscountID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using System.Linq;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess: ZALDETIA.IDataAccess.IDataAccess
    {
        #region Discounts
        /// <summary>
        /// Add's combinationdiscounts to the assigned database.
        /// The parameter DeleteExisting will cause the existing table
        /// to be emptied before the new one gets added.
        /// </summary>
        /// <param name="discounts"></param>
        public bool AddDiscounts(DiscountsList discounts, bool DeleteExisting, DbConnection Connection)
        {
            // Both commands run on the caller's connection. cmdCommon writes Discounts rows and
            // cmdTranslations writes DiscountsTranslations rows. Each command keeps one parameter
            // set that is reused for every row, and only its CommandText changes between insert
            // and update.
            using (DbCommand cmdCommon = DBFactory.GetCommand(m_eCenterpointDBType))
            {
                cmdCommon.CommandType = System.Data.CommandType.Text;
                cmdCommon.Connection = Connection;
                using (DbCommand cmdTranslations = DBFactory.GetCommand(m_eCenterpointDBType))
                {
                    cmdTranslations.CommandType = System.Data.CommandType.Text;
                    cmdTranslations.Connection = Connection;

                    // load a list of existing discount combinations and create
                    // a dictionary of the ids so that we can quickly check
                    // if they exist
                    Dictionary<Guid, object> dicDiscounts = null;
                    // When DeleteExisting is true, the Discounts table is emptied and dicDiscounts
                    // stays null, because every later write on that path is an insert.
                    if (DeleteExisting)
                    {
                        DeleteDiscounts(Connection);
                    }
                    else
                    {
                        dicDiscounts = new Dictionary<Guid, object>();
                        // Only the IDs are needed, so the dictionary is used as a set and its
                        // values are always null.
                        cmdCommon.CommandText = "SELECT DiscountID FROM Discounts";
                        DbDataReader dr = cmdCommon.ExecuteReader();
                        while (dr.Read())
                        {
                            // The indexer assignment is used rather than Add, so a repeated ID
                            // overwrites its entry instead of throwing.
                            dicDiscounts[(Guid)dr[0]] = null;
                        }
                        dr.Close();
                    }

                    // load a list of existing discount combinations languages and create
                    // a dictionary of the ids so that we can quickly check
                    // if they exist
                    var dicDiscountTranslations = new Dictionary<Guid, List<int>>();
                    // dicDiscountTranslations is created before this branch, so it is never null.
                    // After the delete it stays empty, which makes every translation below an
                    // insert.
                    if (DeleteExisting)
                    {
                        DeleteDiscountsTranslations(Connection);
                    }
                    else
                    {
                        cmdTranslations.CommandText = "SELECT DiscountID, LCID FROM DiscountsTranslations";
                        using (DbDataReader dr = cmdTranslations.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                int langID;
                                Guid discountID = (Guid)dr["DiscountID"];
                                // LCID is read through ToString and TryParse, so a DBNull or
                                // non-numeric value gives language 0 instead of throwing.
                                int.TryParse(dr["LCID"].ToString(), out langID);
                                List<int> translations;
                                dicDiscountTranslations.TryGetValue(discountID, out translations);
                                // This groups languages by discount. For example, rows (A,1031),
                                // (A,1033) and (B,1033) give A → [1031, 1033] and B → [1033].
                                if (translations != null)
                                {
                                    translations.Add(langID);
                                }
                                else
                                {
                                    translations = new List<int>();
                                    translations.Add(langID);
                                    dicDiscountTranslations.Add(discountID, translations);
                                }
                            }
                        }
                    }

                    // create parameterized commands for updating common data
                    DbParameter commonDiscountName = DBFactory.GetParameter(m_eCenterpointDBType);
                    commonDiscountName.DbType = DbType.String;
                    cmdCommon.Parameters.Add(commonDiscountName);
                    DbParameter commonDescription;
                    // On SQL Server the description parameter is created with SqlDbType.NText.
                    // Other providers get a plain DbType.String parameter.
                    if (m_eCenterpointDBType == DataProviderType.SqlServer)
                    {
                        commonDescription = DBFactory.GetParameter(m_eCenterpointDBType, System.Data.SqlDbType.NText);
                        cmdCommon.Parameters.Add(commonDescription);
                    }
                    else
                    {
                        commonDescription = DBFactory.GetParameter(m_eCenterpointDBType);
                        commonDescription.DbType = DbType.String;
                        cmdCommon.Parameters.Add(commonDescription);
                    }
                    DbParameter commonDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
                    commonDiscountID.DbType = DbType.Guid;
                    cmdCommon.Parameters.Add(commonDiscountID);
                    string updateCommon = "UPDATE Discounts SET DiscountName = ?, Description = ? WHERE DiscountID = ?";
                    string insertCommon = "INSERT INTO Discounts (DiscountName, Description, DiscountID) VALUES (?, ?, ?)";

                    // create parameterized commands for updating translated data
                    DbParameter translatedDiscountName = DBFactory.GetParameter(m_eCenterpointDBType);
                    translatedDiscountName.DbType = DbType.String;
                    translatedDiscountName.ParameterName = "@DiscountName";
                    DbParameter translatedDescription;
                    if (m_eCenterpointDBType == DataProviderType.SqlServer)
                    {
                        translatedDescription = DBFactory.GetParameter(m_eCenterpointDBType, System.Data.SqlDbType.NText);
                    }
                    else
                    {
                        translatedDescription = DBFactory.GetParameter(m_eCenterpointDBType);
                        translatedDescription.DbType = DbType.String;
                    }
                    translatedDescription.ParameterName = "@Description";
                    DbParameter translatedKeyID = DBFactory.GetParameter(m_eCenterpointDBType);
                    translatedKeyID.DbType = DbType.Guid;
                    translatedKeyID.ParameterName = "@DiscountID";
                    DbParameter translatedLanguageID = DBFactory.GetParameter(m_eCenterpointDBType);
                    translatedLanguageID.DbType = DbType.Int32;
                    translatedLanguageID.ParameterName = "@LCID";
                    cmdTranslations.Parameters.Add(translatedDiscountName);
                    cmdTranslations.Parameters.Add(translatedDescription);
                    cmdTranslations.Parameters.Add(translatedKeyID);
                    cmdTranslations.Parameters.Add(translatedLanguageID);

                    // iterate through each new discount
                    foreach (Discounts combo in discounts)
                    {
                        Guid discountID = combo.DiscountID;

                        // write common values.
                        commonDiscountID.Value = discountID;
                        commonDiscountName.Value = combo.DiscountName;
                        commonDescription.Value = combo.Description;

                        // if the id of this combination exists in the dictionary, update them,
                        // otherwise insert
                        cmdCommon.CommandText = (DeleteExisting || !dicDiscounts.ContainsKey(discountID)) ? insertCommon : updateCommon;
                        cmdCommon.ExecuteNonQuery();

                        // get a list of keys to iterate through rather than the dictionary itself, since we can't modify
                        // the collection as we iterate through it.
                        List<int> keyCodes = combo.TranslatedNames.Keys.ToList();

                        // Each language key in TranslatedNames produces exactly one insert or
                        // update for this discount.
                        foreach (int keyCode in keyCodes)
                        {
                            // write translations and language/key identifiers
                            translatedDiscountName.Value = combo.TranslatedNames[keyCode];
                            // A language key in TranslatedNames that is missing from
                            // TranslatedDescriptions is written with an empty description.
                            translatedDescription.Value = combo.TranslatedDescriptions.ContainsKey(keyCode) ? combo.TranslatedDescriptions[keyCode] : string.Empty;
                            translatedKeyID.Value = discountID;
                            translatedLanguageID.Value = keyCode;
                            // if the id of this combination exists in the dictionary, update them,
                            // otherwise insert. Also check if it exists for the language translation.
                            List<int> translations;
                            
                            // An update is chosen only when both the discount ID and this LCID
                            // were in the snapshot. For example, if A had [1031] in the snapshot,
                            // language 1031 is updated and 1033 is inserted.
                            if (dicDiscountTranslations.TryGetValue(discountID, out translations) && translations.Contains(keyCode))
                            {
                                cmdTranslations.CommandText = "UPDATE DiscountsTranslations SET DiscountName = ?, Description = ? WHERE DiscountID = ? and LCID = ?";
                            }
                            else
                            {
                                cmdTranslations.CommandText = "INSERT INTO DiscountsTranslations (DiscountName, Description, DiscountID, LCID) VALUES (@DiscountName, @Description, @DiscountID, @LCID)";
                            }

                            // execute insert or update
                            cmdTranslations.ExecuteNonQuery();
                        }
                    }
                }
            }
            // Every path that finishes returns true, so a provider failure reaches the caller only
            // as an exception.
            return true;
        }

        /// <summary>
        /// Add's combinationdiscounts to the assigned database.
        /// The parameter DeleteExisting will cause the existing table
        /// to be emptied before the new one gets added.
        /// </summary>
        /// <param name="discounts"></param>
        public bool AddDiscounts(DiscountsList discounts, bool DeleteExisting)
        {
            // The lock covers opening the connection, the whole write, and closing it, which
            // serializes this method with the other methods that lock m_oLockObject.
            lock (m_oLockObject)
            {
                //set up local variables
                DbConnection pplusConn = GetDBConnection();
                bool blnReturn = AddDiscounts(discounts, DeleteExisting, pplusConn);
                CloseDBConnection(pplusConn);
                return blnReturn;
            }
        }

        /// <summary>
        /// Delete all discounts
        /// </summary>
        /// <param name="pplusConn"></param>
        private void DeleteDiscounts(DbConnection pplusConn)
        {
            // There is no WHERE clause, so every discount row is removed.
            string strSQL = "delete from Discounts";
            DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();
        }

        /// <summary>
        /// Delete all discount translations
        /// </summary>
        /// <param name="pplusConn"></param>
        private void DeleteDiscountsTranslations(DbConnection pplusConn)
        {
            // Every translation row is removed. The command is disposed when the using block ends.
            string sql = "DELETE FROM DiscountsTranslations";
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn))
            {
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Retrieves the contents of the discounts table.
        /// </summary>
        /// <returns></returns>
        public DiscountsList GetAllDiscounts()
        {
            // The whole read happens under the lock on one connection in two passes: a DataSet
            // fill of Discounts, then a reader over DiscountsTranslations whose rows are attached
            // to the loaded objects.
            lock (m_oLockObject)
            {
                //get a db connection
                DbConnection pplusConn = GetDBConnection();
                string strSQL = "SELECT * FROM Discounts ";

                //creaate the command
                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@LCID", System.Globalization.CultureInfo.CurrentCulture.LCID));
                DataSet dsDiscounts;
                using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    dsDiscounts = new DataSet();
                    // The adapter fills a table named "Discounts", and the loop below reads it as
                    // Tables[0].
                    da.Fill(dsDiscounts, "Discounts");
                }

                // load the tables' rows into a dictionary and create lookup table for the 
                // discounts as key value.
                DiscountsList combos = new DiscountsList();
                Dictionary<Guid, Discounts> lookup = new Dictionary<Guid, Discounts>();
                foreach (DataRow row in dsDiscounts.Tables[0].Rows)
                {
                    // Each row becomes a Discounts object. The lookup.Add call throws
                    // ArgumentException if two rows share a DiscountID.
                    Discounts combo = new Discounts(row);
                    combos.Add(combo);
                    lookup.Add(combo.DiscountID, combo);
                }

                // iterate through the language table adding all translations
                strSQL = "SELECT * FROM DiscountsTranslations ";
                // The cmd variable is reassigned to a new command for the translations query, and
                // this using block disposes that new command.
                using (cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn))
                {
                    using (DbDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            Guid keyID = (Guid)dr["DiscountID"];
                            // LCID is unboxed directly to int, so the column must come back as
                            // Int32. This differs from the TryParse read in AddDiscounts.
                            int languageID = (int)dr["LCID"];
                            string name = string.Empty;
                            string description = string.Empty;
                            // A DBNull name or description is kept as an empty string.
                            if (dr["DiscountName"] != System.DBNull.Value)
                            {
                                name = dr["DiscountName"].ToString();
                            }
                            if (dr["Description"] != System.DBNull.Value)
                            {
                                description = dr["Description"].ToString();
                            }

                            // look up the combination from the stored table
                            Discounts combo;
                            lookup.TryGetValue(keyID, out combo);
                            // A translation row whose DiscountID has no matching Discounts row is
                            // skipped.
                            if (combo != null)
                            {
                                // Empty values are not added, so TranslatedNames and
                                // TranslatedDescriptions can hold different language keys. For
                                // example, a row with name "X" and a NULL description adds only
                                // TranslatedNames[LCID]. When two rows share a language, the first
                                // one read is kept.
                                if (!string.IsNullOrEmpty(name))
                                {
                                    if (!combo.TranslatedNames.ContainsKey(languageID))
                                    {
                                        combo.TranslatedNames.Add(languageID, name);
                                    }
                                }
                                if (!string.IsNullOrEmpty(description))
                                {
                                    if (!combo.TranslatedDescriptions.ContainsKey(languageID))
                                    {
                                        combo.TranslatedDescriptions.Add(languageID, description);
                                    }
                                }
                            }
                        }
                    }
                }

                // The connection is closed before the list is returned.
                CloseDBConnection(pplusConn);

                return combos;
            }
        }

        /// <summary>
        /// When DeleteAllUserToClientEntries is true, all UsersToClients rows for the user are
        /// removed. Otherwise one DELETE runs per client in alClients. GUIDs are put into the SQL
        /// text as literals produced by SQLHelper.GetGuidSyntax for the provider. An empty list
        /// deletes nothing.
        /// </summary>
        private void DeleteUsersToClients(Guid UserID, DbConnection pplusConn, ClientsList alClients, bool DeleteAllUserToClientEntries)
        {
            string strSQL;
            //see if we want to delete all entries
            if (DeleteAllUserToClientEntries)
            {
                strSQL = "delete from UsersToClients where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);
                DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();
            }
            //nope just delete the ones in the collection
            else
            {
                foreach (Clients cli in alClients)
                {
                    strSQL = "delete from UsersToClients where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " and ClientID = "
                        + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, cli.ClientID);
                    DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// This builds a single DELETE with an IN list of every client ID. An empty list returns
        /// early, because an empty IN () is not valid SQL.
        /// </summary>
        private void DeleteClientDiscounts(ClientsList alClients, DbConnection pplusConn)
        {
            if (alClients.Count == 0)
                return;

            string strSQL = "DELETE FROM Discounts2Clients WHERE ClientID IN (";

            // OleDb wraps each GUID in braces, and SqlServer wraps each in single quotes. For
            // example, two clients on SqlServer give "... IN ('g1','g2')". The first item is
            // written without a comma and the rest with a leading comma.
            switch (m_eCenterpointDBType)
            {
                case DataProviderType.OleDb:
                    strSQL = strSQL + "{" + alClients[0].ClientID.ToString() + "}";
                    for (int i = 1; i < alClients.Count; i++)
                    {
                        strSQL = strSQL + ",{" + alClients[i].ClientID.ToString() + "}";
                    }
                    break;
                case DataProviderType.SqlServer:
                    strSQL = strSQL + "'" + alClients[0].ClientID.ToString() + "'";
                    for (int i = 1; i < alClients.Count; i++)
                    {
                        strSQL = strSQL + ",'" + alClients[i].ClientID.ToString() + "'";
                    }
                    break;
            }

            strSQL = strSQL + ")";
            DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();

        }

        /// <summary>
        /// All Discounts2Clients rows for the clients in alClients are deleted. Then one row is
        /// inserted for each entry in discounts, using that entry's own ClientID, and its effective
        /// dates are rewritten. Returns true when it finishes.
        /// </summary>
        public bool AddClientDiscounts(UserDiscountsList discounts, ClientsList alClients, DbConnection Connection)
        {
            //remove all old discounts for new ones
            DeleteClientDiscounts(alClients, Connection);

            // The command comes straight from the connection. Its four parameters are added in
            // ClientID, DiscountID, DiscountPercent, Token order to match the ? placeholders.
            DbCommand DiscCommand = Connection.CreateCommand();
            DiscCommand.CommandText = "INSERT INTO Discounts2Clients (ClientID, DiscountID, DiscountPercent, Token) VALUES(?,?,?,?)";

            DbParameter pplpClientID = DBFactory.GetParameter(m_eCenterpointDBType);
            pplpClientID.DbType = DbType.Guid;
            DiscCommand.Parameters.Add(pplpClientID);
            DbParameter pplpDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
            pplpDiscountID.DbType = DbType.Guid;
            DiscCommand.Parameters.Add(pplpDiscountID);
            DbParameter pplpDiscountPercentID = DBFactory.GetParameter(m_eCenterpointDBType);
            pplpDiscountPercentID.DbType = DbType.Single;
            DiscCommand.Parameters.Add(pplpDiscountPercentID);
            DbParameter pplpToken = DBFactory.GetParameter(m_eCenterpointDBType);
            pplpToken.DbType = DbType.String;
            // The Token parameter is declared with a size of 50.
            pplpToken.Size = 50;
            DiscCommand.Parameters.Add(pplpToken);

            foreach (UserDiscounts discount in discounts)
            {
                pplpDiscountID.Value = discount.DiscountID;
                pplpClientID.Value = discount.ClientID;
                pplpDiscountPercentID.Value = discount.DiscountPercent;
                pplpToken.Value = discount.Token;
                DiscCommand.ExecuteNonQuery();

                //time to insert the effective dates
                SaveClientDiscountEffectiveDates(discount.ClientID, discount.DiscountID, discount.ClientDiscountEffectiveDates, Connection);
            }

            return true;
        }

        /// <summary>
        /// All ClientDiscountEffectiveDates rows for the clientID and discountID pair are deleted,
        /// then one row is inserted per entry. An empty list leaves the pair with no dates.
        /// </summary>
        private bool SaveClientDiscountEffectiveDates(Guid clientID, Guid discountID, ClientDiscountEffectiveDateList effectiveDates, DbConnection connection)
        {
            // we have to delete the items in our list
            string strSQL = "DELETE FROM ClientDiscountEffectiveDates WHERE DiscountID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, discountID) + " AND ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection))
            {
                cmd.ExecuteNonQuery();
            }
            using (DbCommand DiscCommand = connection.CreateCommand())
            {
                // The [Value] column is bracketed in the SQL text. pPercent is added last so that
                // it binds to [Value], the seventh placeholder.
                DiscCommand.CommandText = "INSERT INTO ClientDiscountEffectiveDates (ClientID, DiscountID, StartDate, EndDate, LastUpdated, PresetDiscountID, [Value]) VALUES(?,?,?,?,?,?,?)";

                DbParameter pClientID = DBFactory.GetParameter(m_eCenterpointDBType);
                pClientID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pClientID);
                DbParameter pDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
                pDiscountID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pDiscountID);
                DbParameter pStartDate = DBFactory.GetParameter(m_eCenterpointDBType);
                pStartDate.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pStartDate);
                DbParameter pEndDate = DBFactory.GetParameter(m_eCenterpointDBType);
                pEndDate.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pEndDate);
                DbParameter pLastUpdated = DBFactory.GetParameter(m_eCenterpointDBType);
                pLastUpdated.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pLastUpdated);
                DbParameter pPresetDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
                pPresetDiscountID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pPresetDiscountID);
                DbParameter pPercent = DBFactory.GetParameter(m_eCenterpointDBType);
                pPercent.DbType = DbType.Single;
                DiscCommand.Parameters.Add(pPercent);

                foreach (ClientDiscountEffectiveDate date in effectiveDates)
                {
                    pClientID.Value = clientID;
                    pDiscountID.Value = discountID;
                    pPercent.Value = date.Percent;
                    pStartDate.Value = date.StartDate;
                    // An EndDate of DateTime.MinValue or DateTime.MaxValue is treated as no end
                    // date and stored as NULL.
                    if (date.EndDate != DateTime.MaxValue && date.EndDate != DateTime.MinValue)
                        pEndDate.Value = date.EndDate;
                    else
                        pEndDate.Value = System.DBNull.Value;

                    // A LastUpdated of MinValue or MaxValue is replaced by the local DateTime.Now
                    // at the moment the row is saved.
                    if (date.LastUpdated != DateTime.MaxValue && date.LastUpdated != DateTime.MinValue)
                        pLastUpdated.Value = date.LastUpdated;
                    else
                        pLastUpdated.Value = DateTime.Now;

                    // The preset ID comes from PresetDiscountID when that is not Guid.Empty,
                    // otherwise from the PresetDiscount object when present, and otherwise it is
                    // stored as NULL.
                    if (date.PresetDiscountID != Guid.Empty)
                        pPresetDiscountID.Value = date.PresetDiscountID;
                    else if (date.PresetDiscount != null)
                        pPresetDiscountID.Value = date.PresetDiscount.PresetDiscountID;
                    else
                        pPresetDiscountID.Value = System.DBNull.Value;

                    DiscCommand.ExecuteNonQuery();
                }
            }
            return true;
        }

        /// <summary>
        /// This does the same delete-then-insert as the client version above, keyed on
        /// ClientShipAddrID and DiscountID, with the same rules for dates and presets.
        /// </summary>
        private bool SaveClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID, ClientShipAddrDiscountEffectiveDateList effectiveDates, DbConnection connection)
        {
            // we have to delete the items in our list
            string strSQL = "DELETE FROM ClientShipAddrDiscountEffectiveDates WHERE DiscountID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, discountID) + " AND ClientShipAddrID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientShipAddrID);
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection))
            {
                cmd.ExecuteNonQuery();
            }
            using (DbCommand DiscCommand = connection.CreateCommand())
            {
                DiscCommand.CommandText = "INSERT INTO ClientShipAddrDiscountEffectiveDates (ClientShipAddrID, DiscountID, StartDate, EndDate, LastUpdated, PresetDiscountID, [Value]) VALUES(?,?,?,?,?,?,?)";

                DbParameter pClientShipAddrID = DBFactory.GetParameter(m_eCenterpointDBType);
                pClientShipAddrID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pClientShipAddrID);
                DbParameter pDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
                pDiscountID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pDiscountID);
                DbParameter pStartDate = DBFactory.GetParameter(m_eCenterpointDBType);
                pStartDate.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pStartDate);
                DbParameter pEndDate = DBFactory.GetParameter(m_eCenterpointDBType);
                pEndDate.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pEndDate);
                DbParameter pLastUpdated = DBFactory.GetParameter(m_eCenterpointDBType);
                pLastUpdated.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pLastUpdated);
                DbParameter pPresetDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
                pPresetDiscountID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pPresetDiscountID);
                DbParameter pPercent = DBFactory.GetParameter(m_eCenterpointDBType);
                pPercent.DbType = DbType.Single;
                DiscCommand.Parameters.Add(pPercent);

                foreach (ClientShipAddrDiscountEffectiveDate date in effectiveDates)
                {
                    pClientShipAddrID.Value = clientShipAddrID;
                    pDiscountID.Value = discountID;
                    pPercent.Value = date.Percent;
                    pStartDate.Value = date.StartDate;
                    if (date.EndDate != DateTime.MaxValue && date.EndDate != DateTime.MinValue)
                        pEndDate.Value = date.EndDate;
                    else
                        pEndDate.Value = System.DBNull.Value;

                    if (date.LastUpdated != DateTime.MaxValue && date.LastUpdated != DateTime.MinValue)
                        pLastUpdated.Value = date.LastUpdated;
                    else
                        pLastUpdated.Value = DateTime.Now;

                    if (date.PresetDiscountID != Guid.Empty)
                        pPresetDiscountID.Value = date.PresetDiscountID;
                    else if (date.PresetDiscount != null)
                        pPresetDiscountID.Value = date.PresetDiscount.PresetDiscountID;
                    else
                        pPresetDiscountID.Value = System.DBNull.Value;

                    DiscCommand.ExecuteNonQuery();
                }
            }
            return true;

        }

        /// <summary>
        /// This rewrites the dates of one preset discount. It deletes by PresetDiscountID alone and
        /// has no preset-reference column, so only the date rules and the percent apply.
        /// </summary>
        private bool SavePresetDiscountEffectiveDates(Guid presetDiscountID, PresetDiscountEffectiveDateList effectiveDates, DbConnection connection)
        {
            // we have to delete the items in our list
            string strSQL = "DELETE FROM PresetDiscountEffectiveDates WHERE PresetDiscountID =  " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, presetDiscountID);
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, connection))
            {
                cmd.ExecuteNonQuery();
            }
            using (DbCommand DiscCommand = connection.CreateCommand())
            {
                DiscCommand.CommandText = "INSERT INTO PresetDiscountEffectiveDates (PresetDiscountID, StartDate, EndDate, LastUpdated, [Value]) VALUES(?,?,?,?,?)";

                DbParameter pPresetDiscountID = DBFactory.GetParameter(m_eCenterpointDBType);
                pPresetDiscountID.DbType = DbType.Guid;
                DiscCommand.Parameters.Add(pPresetDiscountID);
                DbParameter pStartDate = DBFactory.GetParameter(m_eCenterpointDBType);
                pStartDate.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pStartDate);
                DbParameter pEndDate = DBFactory.GetParameter(m_eCenterpointDBType);
                pEndDate.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pEndDate);
                DbParameter pLastUpdated = DBFactory.GetParameter(m_eCenterpointDBType);
                pLastUpdated.DbType = DbType.DateTime;
                DiscCommand.Parameters.Add(pLastUpdated);
                DbParameter pPercent = DBFactory.GetParameter(m_eCenterpointDBType);
                pPercent.DbType = DbType.Single;
                DiscCommand.Parameters.Add(pPercent);

                foreach (PresetDiscountEffectiveDate date in effectiveDates)
                {
                    pPresetDiscountID.Value = presetDiscountID;
                    pPercent.Value = date.Percent;
                    pStartDate.Value = date.StartDate;
                    if (date.EndDate != DateTime.MaxValue && date.EndDate != DateTime.MinValue)
                        pEndDate.Value = date.EndDate;
                    else
                        pEndDate.Value = System.DBNull.Value;

                    if (date.LastUpdated != DateTime.MaxValue && date.LastUpdated != DateTime.MinValue)
                        pLastUpdated.Value = date.LastUpdated;
                    else
                        pLastUpdated.Value = DateTime.Now;

                    DiscCommand.ExecuteNonQuery();
                }
            }
            return true;
        }
        /// <summary>
        /// This is the locking wrapper. It opens a connection, runs the connection overload, closes
        /// the connection and returns the overload's result.
        /// </summary>
        public bool AddClientDiscounts(UserDiscountsList discounts, ClientsList alClients)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool blnReturn = AddClientDiscounts(discounts, alClients, pplusConn);
                CloseDBConnection(pplusConn);
                return blnReturn;
            }
        }

        /// <summary>
        /// A null clients argument empties Discounts2ClientsShipAddresses completely. Otherwise one
        /// DELETE runs for each address in each client's ClientAddr.
        /// </summary>
        private void DeleteClientShipAddrDiscounts(ClientsList clients, DbConnection pplusConn)
        {
            //wipe them out and deliver new ones..if we dont pass in a collection of clients wipe them ALL out
            if (clients == null)
            {
                string strSQL = "DELETE FROM Discounts2ClientsShipAddresses";
                DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();
            }
            else
            {
                foreach (Clients client in clients)
                {
                    foreach (ClientAddress addr in client.ClientAddr)
                    {
                        string strSQL = "DELETE FROM Discounts2ClientsShipAddresses where ClientShipAddressID = "
                            + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, addr.ID);
                        DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();
                    }
                }
            }
        }
        /// <summary>
        /// The deletion runs even when DiscList is empty. A null clients argument therefore removes
        /// every ship-address discount even if nothing is inserted afterwards.
        /// </summary>
        public bool AddClientShipAddrDiscounts(ClientShipAddrDiscountsList DiscList, ClientsList clients, DbConnection Connection)
        {

            //remove all old discounts for new ones
            DeleteClientShipAddrDiscounts(clients, Connection);

            //only do it if we have something to insert
            if (DiscList.Count > 0)
            {
                // The "where 1=0" query returns no rows. The fill still brings back the table
                // schema with keys (AddWithKey), so NewRow has the right columns.
                string strSQL = "Select * from Discounts2ClientsShipAddresses where 1=0";
                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL
                    , Connection);
                cmd.CommandType = System.Data.CommandType.Text;
                using (DbDataAdapter DiscAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    DataSet dsShipAddrDiscs = new DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DiscAdapter);
                    DiscAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DiscAdapter.Fill(dsShipAddrDiscs, "Discounts2ClientsShipAddresses");
                    foreach (ClientShipAddrDiscount disc in DiscList)
                    {
                        DataRow dr = dsShipAddrDiscs.Tables[0].NewRow();
                        dr["ClientShipAddressID"] = disc.ClientShipAddrID;
                        dr["DiscountID"] = disc.DiscountID;
                        dr["DiscountPercent"] = disc.DiscountPercent;
                        dr["Token"] = disc.Token;
                        dsShipAddrDiscs.Tables[0].Rows.Add(dr);
                    }
                    // A single Update writes all the added rows before any effective dates are
                    // saved.
                    DiscAdapter.Update(dsShipAddrDiscs, "Discounts2ClientsShipAddresses");

                    foreach (ClientShipAddrDiscount disc in DiscList)
                    {
                        // One call is made per entry, and each call replaces all date rows for its
                        // ship-address and discount pair.
                        SaveClientShipAddrDiscountEffectiveDates(disc.ClientShipAddrID, disc.DiscountID, disc.ClientShipAddrDiscountEffectiveDates, Connection);
                    }
                }
            }
            return true;
        }

        public bool AddClientShipAddrDiscounts(ClientShipAddrDiscountsList DiscList, ClientsList clients)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool blnReturn = AddClientShipAddrDiscounts(DiscList, clients, pplusConn);
                CloseDBConnection(pplusConn);
                return blnReturn;
            }
        }
        /// <summary>
        /// Delete all discount buckets
        /// </summary>
        /// <param name="pplusConn"></param>
        private void DeleteDiscountBuckets(DbConnection pplusConn)
        {
            // There is no WHERE clause, so every discount bucket row is removed.
            string strSQL = "DELETE FROM DiscountBuckets";
            DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteNonQuery();
        }

        /// <summary>
        /// This collects the QuoteID of every Quotes row whose Dirty equals -1, skipping NULL IDs.
        /// It then closes the reader and calls DeleteQuote for each ID, so no delete runs while the
        /// reader is still open.
        /// </summary>
        public void DeleteTemporarySavedQuotes()
        {
            List<Guid> quotesToDelete = new List<Guid>();

            //get a db connection
            DbConnection pplusConn = GetDBConnection();
            string strSQL = "select * from Quotes where Dirty = -1";

            //creaate the command
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
            cmd.CommandType = System.Data.CommandType.Text;
            DbDataReader dr = cmd.ExecuteReader();
            while (dr.Read())
            {
                if (dr["QuoteID"] != DBNull.Value)
                {
                    quotesToDelete.Add((Guid)dr["QuoteID"]);
                }
            }

            dr.Close();
            foreach (Guid quoteID in quotesToDelete)
            {
                DeleteQuote(quoteID);
            }
        }
        #endregion
    }
}
