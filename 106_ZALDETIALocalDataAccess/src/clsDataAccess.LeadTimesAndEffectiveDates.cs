/*
 * Reads and writes the local database tables for lead-time codes, user-to-two-step-company links,
 * user two-step flags and dated discount values. It also declares private holders for cached
 * per-client data and the field set of the nested cache class. The public and user lookups take
 * m_oLockObject and open their own connection through GetDBConnection. UpdateLocalLeadTimesCodes
 * and the effective-date helpers run on a connection the caller passes in, and the effective-date
 * helpers do not lock. The client or shipping effective-date lookups supply the dictionary that
 * ModifyDiscountValuesOnEffectiveDate applies to a discount list, and that method then calls the
 * preset lookup itself.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Xml;
using System.Xml.XPath;
using System.Globalization;
using System.Resources;
using System.Linq;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;
using System.Data.SQLite;
using System.Xml.Serialization;
using System.Data.SqlServerCe;

using System.Windows.Forms; 
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Summary description for clsDataAccess.
    /// </summary>
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region PRIVATE METHODS
       
        /// <summary>
        /// Replaces the whole LeadTimeCodes table with the given list. Every row is deleted first,
        /// then the list is written back through a data adapter. It returns true on every path that
        /// does not throw, so a database failure surfaces as an exception rather than false.
        /// </summary>
        public bool UpdateLocalLeadTimesCodes(LeadTimeCodeList codes, DbConnection dbConn)
        {
            // Holding the shared lock keeps the delete and the re-insert from interleaving with
            // other methods of this class that lock the same object.
            lock (m_oLockObject)
            {
                string strClearDataSql = "DELETE FROM LeadTimeCodes";

                using (DbCommand cmdClearData = DBFactory.GetCommand(strClearDataSql, dbConn))
                {
                    // The delete runs before the null check, so a null or empty list leaves
                    // LeadTimeCodes empty and still returns true.
                    cmdClearData.ExecuteNonQuery();

                    if (null != codes && codes.Count > 0)
                    {
                        // WHERE 1=0 matches no rows, so Fill brings back only the column layout.
                        // The table therefore starts empty, and every row added below is new.
                        string strSelectSql = @"SELECT ID,Code,Description,LeadTime,Type FROM LeadTimeCodes WHERE 1=0";

                        string strInsertCommand = @"INSERT INTO LeadTimeCodes (ID,Code,Description,LeadTime,Type) VALUES (@ID, @Code, @Description, @LeadTime, @Type)";

                        using (DbCommand cmdSelect = DBFactory.GetCommand(strSelectSql, dbConn))
                        using (DbCommand cmdInsert = DBFactory.GetCommand(strInsertCommand, dbConn))
                        using (DbCommand cmdUpdate = DBFactory.GetCommand(m_eCenterpointDBType,
                        "UPDATE LeadTimeCodes SET Code = @Code, Description = @Description, LeadTime = @LeadTime, Type = @Type WHERE ID = @ID", dbConn))
                        {
                            // Each parameter is bound to the DataTable column of the same name, so
                            // the adapter copies that column's value from each row into the
                            // command when it runs.
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdInsert, "@ID", "ID");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdInsert, "@Code", "Code");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdInsert, "@Description", "Description");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdInsert, "@LeadTime", "LeadTime");   
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdInsert, "@Type", "Type");




                            // The update command is wired to the adapter, but every row is created
                            // with NewRow and Rows.Add and so is in the Added state. Update
                            // therefore only runs the insert command for these rows.
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdUpdate, "@ID", "ID");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdUpdate, "@Code", "Code");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdUpdate, "@Description", "Description");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdUpdate, "@LeadTime", "LeadTime");
                            DBFactory.AddParameterToCommandWithSourceColumn(cmdUpdate, "@Type", "Type");

                            using (DbDataAdapter da = DBFactory.GetDataAdapter(cmdSelect))
                            {
                                da.UpdateCommand = cmdUpdate;
                                da.InsertCommand = cmdInsert;

                                DataTable dtLeadTimeCodes = new DataTable();
                                // AddWithKey also loads key information. If the table defines a
                                // key on ID, a duplicate ID in codes throws at Rows.Add, before
                                // anything is inserted.
                                da.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                                da.Fill(dtLeadTimeCodes);

                                foreach (LeadTimeCode code in codes)
                                {
                                    DataRow newRow = dtLeadTimeCodes.NewRow();

                                    newRow["ID"] = code.ID;
                                    newRow["Code"] = code.Code;
                                    newRow["Description"] = code.Description;
                                    newRow["LeadTime"] = code.LeadTime;
                                    // The object's LeadTimeType property is stored in the Type
                                    // column.
                                    newRow["Type"] = code.LeadTimeType;                              

                                    dtLeadTimeCodes.Rows.Add(newRow);
                                }

                                // Issues one INSERT per added row. For example, three codes
                                // produce three inserts after the earlier delete.
                                da.Update(dtLeadTimeCodes);
                            }
                        }
                    }
                }

                return true;
            }
        }

        /// <summary>
        /// This gets the default record for this user from the two step company list and 
        /// returns the CompanyID. If no default company found we just return a Guid. This 
        /// just returns one company ID. For the new code we need to get a list of all the 
        /// companies that are available to the user.
        /// </summary>
        public Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId)
        {
            // new Guid() is Guid.Empty, and it is what the method returns when no row matches.
            Guid companyId = new Guid();
            lock (m_oLockObject)
            {
                using (var con = GetDBConnection())
                {
                    using (var cmd = DBFactory.GetCommand(m_eCenterpointDBType))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Connection = con;                        
                        // The join limits the query to companies that belong to clientId. When
                        // forceDefault is false, only links flagged IsDefault = 1 qualify. When it
                        // is true, any linked company qualifies, but the ordering puts the default
                        // first and then sorts by name and ID. Example: a user linked to company B
                        // (default) and company A returns B either way. If neither link is flagged
                        // default, false returns Guid.Empty and true returns A.
                        var sql = "SELECT UT.TwoStepCompanyID FROM UsersToTwoStepCompanies AS UT " +
                                     " INNER JOIN TwoStepCompany AS C ON (C.CompanyID = UT.TwoStepCompanyID AND C.ClientID = @ClientID) " +
                                     " WHERE UT.UserID = @UserID " + 
                                     (forceDefault ? String.Empty : "AND UT.IsDefault = 1 ") + 
                                     " ORDER BY UT.IsDefault DESC, C.CompanyName, C.CompanyID ";
                        cmd.CommandText = sql;
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userId));
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", clientId));
                        using
                        (var dr = cmd.ExecuteReader())
                        {
                            // Only the first row is read, so at most one company ID comes back
                            // even when several qualify.
                            if (dr.Read())
                            {
                                // Parsing the ToString text works whether the provider hands back
                                // a Guid or a string for the column.
                                companyId = new Guid(dr["TwoStepCompanyID"].ToString());
                            }
                        }
                    }
                }
            }
            return companyId;
        }

        /// <summary>
        /// This replaces GetDefaultTwoStepCompanyIDLocal from clsClientsLocalDataAccess.cs --PPLUS FOR Laptop App. This returns a list of the companies
        /// a user has access to.
        /// </summary>
        public UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null)
        {
            // An empty list is returned when the user has no links.
            UserToTwoStepCompanyList userCompanies = new UserToTwoStepCompanyList();
            lock (m_oLockObject)
            {
                using (var con = GetDBConnection())
                {
                    using (var cmd = DBFactory.GetCommand(m_eCenterpointDBType))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Connection = con;
                        string sql = "SELECT UT.UserID, UT.TwoStepCompanyID, UT.IsDefault, UT.TwoStepMarkupAmt, UT.TwoStepMarkupPct FROM UsersToTwoStepCompanies AS UT ";
                        // The client filter is added only for a non-null, non-empty clientId.
                        // Otherwise every company linked to the user is returned, whatever its
                        // client.
                        if (clientId != null && clientId != Guid.Empty)
                        {
                            sql += " INNER JOIN TwoStepCompany AS C ON (C.CompanyID = UT.TwoStepCompanyID AND C.ClientID = @ClientID) ";
                        }
                        sql += " WHERE UT.UserID = @UserID";
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userId));
                        // The parameter is added under the same condition as the join, so the
                        // parameter list always matches the placeholders in the SQL.
                        if (clientId != null && clientId != Guid.Empty)
                        {
                            cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", clientId));
                        }
                        cmd.CommandText = sql;
                        using (var dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                UserToTwoStepCompany userCompany = new UserToTwoStepCompany();
                                // UserID is taken from the argument rather than the row. That is
                                // equivalent here because the WHERE clause matches on it.
                                userCompany.UserID = userId;
                                userCompany.TwoStepCompanyID = new Guid(dr["TwoStepCompanyID"].ToString());
                                // Convert.ToBoolean accepts a bit or integer column value, with
                                // any non-zero value reading as true.
                                userCompany.IsDefault = Convert.ToBoolean(dr["IsDefault"]);
                                // A NULL markup column leaves the property at its default, so
                                // callers can tell a missing markup from a zero markup.
                                if (dr["TwoStepMarkupAmt"] != DBNull.Value)
                                {
                                    userCompany.TwoStepMarkupAmt = Convert.ToDecimal(dr["TwoStepMarkupAmt"]);
                                }
                                if (dr["TwoStepMarkupPct"] != DBNull.Value)
                                {
                                    userCompany.TwoStepMarkupPct = Convert.ToDecimal(dr["TwoStepMarkupPct"]);
                                }
                                userCompanies.Add(userCompany);
                            }
                        }
                    }
                }
            }
            return userCompanies;
        }

        /// <summary>
        /// Replaces every UsersToTwoStepCompanies link for userId with the entries of dataList that
        /// carry the same UserID. Entries for other users are skipped. It stops at the first insert
        /// that affects no row and returns false with a message naming that user and company. Later
        /// entries are not attempted.
        /// </summary>
        public bool AddUsersToTwoStepCompanies(Guid userId, UserToTwoStepCompanyList dataList, ref string errorMessage)
        {
            lock (m_oLockObject)
            {
                try
                {
                    // First delete all rows for this user from the table.
                    using (var con = GetDBConnection())
                    {
                        // One command object serves both the delete and each insert. Its text and
                        // parameters are reset before every insert.
                        using (var cmdDel = DBFactory.GetCommand(m_eCenterpointDBType))
                        {
                            cmdDel.CommandType = CommandType.Text;
                            cmdDel.Connection = con;
                            var delSql = "DELETE FROM UsersToTwoStepCompanies WHERE UserID = @UserId";
                            cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userId));
                            cmdDel.CommandText = delSql;
                            cmdDel.CommandType = CommandType.Text;
                            cmdDel.ExecuteNonQuery();


                            // Now loop through the passed in list and add all in there that match the given
                            // user.
                            foreach (UserToTwoStepCompany utc in dataList)
                            {
                                // We did not need to check this but I am leaving it here just in case 
                                // we change the list being passed in in the future.
                                if (utc.UserID == userId)
                                {
                                    // The INSERT has no column list, so the values must follow the
                                    // table's column order: user, company, default flag, markup
                                    // amount, markup percent.
                                    var sql = @"INSERT INTO UsersToTwoStepCompanies VALUES (@UserID, @TwoStepCompanyID, @IsDefault, @MarkupAmt, @MarkupPct)";
                                    cmdDel.CommandText = sql;
                                    cmdDel.CommandType = CommandType.Text;
                                    // Clearing the parameters is required. Otherwise the command
                                    // would still hold the delete's parameter and the previous
                                    // entry's values alongside the new ones.
                                    cmdDel.Parameters.Clear();
                                    cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", utc.UserID));
                                    cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@TwoStepCompanyID", utc.TwoStepCompanyID));
                                    cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@IsDefault", utc.IsDefault));
                                    // A markup without a value is sent as DBNull so that the
                                    // column is stored as NULL. GetTwoStepCompaniesForUser reads
                                    // such a NULL back as an unset markup.
                                    if (utc.TwoStepMarkupAmt.HasValue)
                                    {
                                        cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MarkupAmt", utc.TwoStepMarkupAmt));
                                    }
                                    else
                                    {
                                        cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MarkupAmt", DBNull.Value));
                                    }
                                    if (utc.TwoStepMarkupPct.HasValue)
                                    {
                                        cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MarkupPct", utc.TwoStepMarkupPct));
                                    }
                                    else
                                    {
                                        cmdDel.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MarkupPct", DBNull.Value));
                                    }
                                    // An insert that reports zero affected rows is treated as a
                                    // failure.
                                    if (cmdDel.ExecuteNonQuery() == 0)
                                    {
                                        errorMessage = "There was an error inserting a row into UsersToTwoStepCompanies";
                                        errorMessage += "UserID: " + utc.UserID.ToString()
                                            + ";  CompanyID: " + utc.TwoStepCompanyID.ToString();
                                        return false;
                                    }
                                }
                            }
                        }
                    }
                    return true;
                }
                catch (Exception e)
                {
                    // Any exception, including a null dataList failing in the loop after the
                    // delete has already run, returns false with the full exception text.
                    errorMessage = e.ToString();
                    return false;
                }
            }
        }

        /// <summary>
        /// Checks to see if the user is a two step user.
        /// </summary>
        private bool IsUserTwoStep(Guid userID)
        {
            // A user with no row, or with a NULL TwoStep value, is reported as not two-step.
            bool isTwoStepUser = false;
            lock (m_oLockObject)
            {
                using (var con = GetDBConnection())
                {
                    using (var cmd = DBFactory.GetCommand(m_eCenterpointDBType))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.Connection = con;

                        var sql = "SELECT TwoStep FROM Users WHERE UserID = @UserID";

                        cmd.CommandText = sql;
                        cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", userID));

                        // ExecuteScalar gives the first column of the first row. It gives null
                        // when no user row exists and DBNull when the column is NULL.
                        object val = cmd.ExecuteScalar();

                        if (val != null && val != DBNull.Value)
                        {
                            // Only a value that converts to exactly 1 counts as two-step. For
                            // example, 0 or 2 yields false, while a boolean true converts to 1 and
                            // yields true.
                            isTwoStepUser = Convert.ToInt32(val) == 1 ? true : false;
                        }
                    }
                }
            }

            return isTwoStepUser;
        }

        #region AUGMENTED DATA ACCESS METHODS
        /// <summary>
        /// This is more or less just copied from GetClientDiscountEffectiveDatesDS so that we
        /// can lookup preset information in the same function.
        /// </summary>
        private Dictionary<Guid, ClientDiscountEffectiveDate> GetEffectiveDatesForClientDiscountIds(
            DateTime effectiveDate, Guid clientId, List<Guid> discountIds, DbConnection pplusConn)
        {
            // An empty ID list returns an empty dictionary without querying. This also avoids
            // building an IN clause with nothing in it.
            var results = new Dictionary<Guid, ClientDiscountEffectiveDate>();
            if (discountIds.Count > 0)
            {
                // Both bounds are inclusive. NOT StartDate > @EffectiveDate means the row starts
                // on or before the date. The EndDate test accepts an open-ended row or one ending
                // on or after the date, so a row that starts and ends on the effective date itself
                // qualifies.
                var stSQL = @"SELECT DiscountID, Value, PresetDiscountID, StartDate, EndDate, LastUpdated
                                FROM ClientDiscountEffectiveDates
                                WHERE ClientID = @ClientId
                                AND NOT StartDate > @EffectiveDate
                                AND (EndDate IS NULL OR NOT EndDate < @EffectiveDate)
                                AND DiscountID IN (@DiscountIds)";
                // The IDs are written into the SQL as literals in the provider's GUID syntax,
                // because a single parameter cannot stand for a list. Each literal is followed by
                // a comma.
                var sb = new StringBuilder();
                foreach (Guid id in discountIds)
                {
                    sb.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, id));
                    sb.Append(",");
                }
                var idsstr = sb.ToString();
                // Drops the trailing comma. For example, IDs a and b build "a,b," and cutting one
                // character leaves "a,b" for the IN list.
                stSQL = stSQL.Replace("@DiscountIds", idsstr.Substring(0, idsstr.Length - ",".Length));
                using (DbCommand cmdSelect = DBFactory.GetCommand(m_eCenterpointDBType, stSQL, pplusConn))
                {
                    DbParameter param1;
                    DbParameter param2;
                    // For SqlServer and OleDb, the parameters are built straight from their
                    // values. Other providers get a parameter created with an explicit type, and
                    // the value is set afterwards.
                    if (m_eCenterpointDBType == DataProviderType.SqlServer || m_eCenterpointDBType == DataProviderType.OleDb)
                    {
                        param1 = DBFactory.GetParameter(m_eCenterpointDBType, "ClientId", clientId);
                        param2 = DBFactory.GetParameter(m_eCenterpointDBType, "EffectiveDate", effectiveDate);
                    }
                    else
                    {
                        param1 = DBFactory.GetParameter(m_eCenterpointDBType, "ClientId", SqlDbType.UniqueIdentifier);
                        param1.Value = clientId;
                        param2 = DBFactory.GetParameter(m_eCenterpointDBType, "EffectiveDate", SqlDbType.DateTime);
                        param2.Value = effectiveDate;
                    }

                    cmdSelect.Parameters.Add(param1);
                    cmdSelect.Parameters.Add(param2);
                    using (DbDataReader dr = cmdSelect.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var ced = new ClientDiscountEffectiveDate();
                            ced.DiscountID = (Guid)dr[0];
                            // ClientID is filled from the argument because the query does not
                            // select it.
                            ced.ClientID = clientId;
                            ced.Percent = Convert.ToSingle(dr[1]);
                            if (dr[2] != DBNull.Value)
                            {
                                ced.PresetDiscountID = (Guid)dr[2];
                            }
                            ced.StartDate = Convert.ToDateTime(dr[3]);
                            if (dr[4] != DBNull.Value)
                            {
                                ced.EndDate = Convert.ToDateTime(dr[4]);
                            }
                            if (dr[5] != DBNull.Value)
                            {
                                ced.LastUpdated = Convert.ToDateTime(dr[5]);
                            }
                            // Dictionary.Add throws if two active rows share a DiscountID, for
                            // example when two date ranges overlap the effective date.
                            results.Add(ced.DiscountID, ced);
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Returns the preset discount rows active on effectiveDate, keyed by preset ID. It uses
        /// the same inclusive date bounds and inlined ID list as the client lookup, but has no
        /// client filter.
        /// </summary>
        public Dictionary<Guid, PresetDiscountEffectiveDate> GetEffectiveDatesForPresetDiscountIds(DateTime effectiveDate,
            List<Guid> presetIds, DbConnection pplusConn)
        {
            var results = new Dictionary<Guid, PresetDiscountEffectiveDate>();
            if (presetIds.Count > 0)
            {
                var stSQL = @"SELECT PresetDiscountID, Value, StartDate, EndDate, LastUpdated 
                                FROM PresetDiscountEffectiveDates
                                WHERE NOT StartDate > @EffectiveDate 
                                AND (EndDate IS NULL OR NOT EndDate < @EffectiveDate)
                                AND PresetDiscountID IN (@PresetIds)";
                var sb = new StringBuilder();
                foreach (Guid id in presetIds)
                {
                    sb.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, id));
                    sb.Append(",");
                }
                var idsstr = sb.ToString();
                // Trims the trailing comma from the inlined preset ID list in the same way as the
                // client lookup.
                stSQL = stSQL.Replace("@PresetIds", idsstr.Substring(0, idsstr.Length - ",".Length));
                using (DbCommand cmdSelect = DBFactory.GetCommand(m_eCenterpointDBType, stSQL, pplusConn))
                {
                    DbParameter param1;
                    // Parameters are created by provider type, the same way as in the client
                    // lookup: from the value for SqlServer and OleDb, or with an explicit type
                    // otherwise.
                    if (m_eCenterpointDBType == DataProviderType.SqlServer || m_eCenterpointDBType == DataProviderType.OleDb)
                    {
                        param1 = DBFactory.GetParameter(m_eCenterpointDBType, "EffectiveDate", effectiveDate);
                    }
                    else
                    {
                        param1 = DBFactory.GetParameter(m_eCenterpointDBType, "EffectiveDate", SqlDbType.DateTime);
                        param1.Value = effectiveDate;
                    }

                    cmdSelect.Parameters.Add(param1);
                    using (DbDataReader dr = cmdSelect.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var ced = new PresetDiscountEffectiveDate();
                            ced.PresetDiscountID = (Guid)dr[0];
                            ced.Percent = Convert.ToSingle(dr[1]);
                            ced.StartDate = Convert.ToDateTime(dr[2]);
                            if (dr[3] != DBNull.Value)
                            {
                                ced.EndDate = Convert.ToDateTime(dr[3]);
                            }
                            ced.LastUpdated = Convert.ToDateTime(dr[4]);
                            // A preset with two rows active on the same date makes Add throw.
                            results.Add(ced.PresetDiscountID, ced);
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Same lookup as the client version, but it reads ClientShipAddrDiscountEffectiveDates
        /// filtered by a shipping address ID. Results are keyed by DiscountID.
        /// </summary>
        private Dictionary<Guid, ClientDiscountEffectiveDate> GetEffectiveDatesForShippingDiscountIds(
            DateTime effectiveDate, Guid shippingId, List<Guid> discountIds, DbConnection pplusConn)
        {

            var results = new Dictionary<Guid, ClientDiscountEffectiveDate>();
            if (discountIds.Count > 0)
            {
                var stSQL = @"SELECT DiscountID, Value, PresetDiscountID, StartDate, EndDate, LastUpdated 
                                FROM ClientShipAddrDiscountEffectiveDates
                                WHERE ClientShipAddrID=@ShipId
                                AND NOT StartDate > @EffectiveDate
                                AND (EndDate IS NULL OR NOT EndDate < @EffectiveDate)
                                AND DiscountID IN (@DiscountIds)";
                var sb = new StringBuilder();
                foreach (Guid id in discountIds)
                {
                    sb.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, id));
                    sb.Append(",");
                }
                var idsstr = sb.ToString();
                stSQL = stSQL.Replace("@DiscountIds", idsstr.Substring(0, idsstr.Length - ",".Length));
                using (DbCommand cmdSelect = DBFactory.GetCommand(m_eCenterpointDBType, stSQL, pplusConn))
                {
                    DbParameter param1;
                    DbParameter param2;
                    if (m_eCenterpointDBType == DataProviderType.SqlServer || m_eCenterpointDBType == DataProviderType.OleDb)
                    {
                        param1 = DBFactory.GetParameter(m_eCenterpointDBType, "ShipId", shippingId);
                        param2 = DBFactory.GetParameter(m_eCenterpointDBType, "EffectiveDate", effectiveDate);
                    }
                    else
                    {
                        param1 = DBFactory.GetParameter(m_eCenterpointDBType, "ShipId", SqlDbType.UniqueIdentifier);
                        param1.Value = shippingId;
                        param2 = DBFactory.GetParameter(m_eCenterpointDBType, "EffectiveDate", SqlDbType.DateTime);
                        param2.Value = effectiveDate;
                    }

                    cmdSelect.Parameters.Add(param1);
                    cmdSelect.Parameters.Add(param2);
                    using (DbDataReader dr = cmdSelect.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var ced = new ClientDiscountEffectiveDate();
                            ced.DiscountID = (Guid)dr[0];
                            // The ClientID property carries the shipping address ID here, because
                            // the client result type is reused for shipping rows.
                            ced.ClientID = shippingId;
                            // A NULL Value leaves Percent unset instead of failing the conversion.
                            if (dr[1] != DBNull.Value)
                            {
                                ced.Percent = Convert.ToSingle(dr[1]);
                            }
                            if (dr[2] != DBNull.Value)
                            {
                                ced.PresetDiscountID = (Guid)dr[2];
                            }
                            ced.StartDate = Convert.ToDateTime(dr[3]);
                            if (dr[4] != DBNull.Value)
                            {
                                ced.EndDate = Convert.ToDateTime(dr[4]);
                            }
                            if (dr[5] != DBNull.Value)
                            {
                                ced.LastUpdated = Convert.ToDateTime(dr[5]);
                            }
                            // Overlapping active rows for one DiscountID make Add throw, as in the
                            // client lookup.
                            results.Add(ced.DiscountID, ced);
                        }
                    }
                }
            }
            return results;
        }

        /// <summary>
        /// Rewrites discount values in place in two passes. The first pass copies each matching
        /// effective-date Percent into Value and records or clears that discount's preset in
        /// discountsWithPresets, which the caller owns and sees changed. The second pass overrides
        /// Value with the preset's active Percent where one exists. Example: discount D has a dated
        /// value of 5 linked to preset P. If P has an active value of 8, D ends at 8. If P has
        /// none, D stays at 5.
        /// </summary>
        private void ModifyDiscountValuesOnEffectiveDate(DiscountInfoList discounts, 
            Dictionary<Guid, ClientDiscountEffectiveDate> discountsEffectiveDates, 
            Dictionary<Guid, Guid> discountsWithPresets, 
            DateTime effectiveDate, DbConnection pplusConn)
        {
            foreach (DiscountInfo di in discounts)
            {
                ClientDiscountEffectiveDate ded;
                // A discount with no dated row keeps its current Value and any preset mapping the
                // caller passed in.
                if (discountsEffectiveDates.TryGetValue(di.ID, out ded))
                {
                    di.Value = ded.Percent;
                    if (ded.PresetDiscountID != Guid.Empty)
                    {
                        if (discountsWithPresets.ContainsKey(di.ID))
                        {
                            discountsWithPresets[di.ID] = ded.PresetDiscountID;
                        }
                        else
                        {
                            discountsWithPresets.Add(di.ID, ded.PresetDiscountID);
                        }
                    }
                    else if (discountsWithPresets.ContainsKey(di.ID))
                    {
                        discountsWithPresets.Remove(di.ID);
                    }
                }
            }
            // The preset query only runs when some mapping remains. This includes mappings
            // supplied by the caller for discounts that had no dated row.
            if (discountsWithPresets.Count > 0)
            {
                // Two discounts sharing a preset put its ID in the list twice. The IN clause
                // tolerates the repeat, and the query returns one row per active preset.
                var pIDs = discountsWithPresets.Values.ToList();
                var presetDatesDict = GetEffectiveDatesForPresetDiscountIds(effectiveDate, pIDs, pplusConn);
                foreach (DiscountInfo di in discounts)
                {
                    if (discountsWithPresets.ContainsKey(di.ID))
                    {
                        var pID = discountsWithPresets[di.ID];
                        // A preset with no row active on the date leaves the value set in the
                        // first pass unchanged.
                        if (presetDatesDict.ContainsKey(pID))
                        {
                            di.Value = presetDatesDict[pID].Percent;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Per-client cached data. The date-dependent parts are grouped so they can be dropped
        /// together when the effective date changes, while the client record, warranties and forced
        /// promotion IDs are kept.
        /// </summary>
        private class DataCachedByClient
        {
            public ClientInfo ClientInfo { get; set; }
            public WarrantyList Warranties { get; set; }
            /// <summary>
            /// The effective date the cached discounts and promotions belong to. It is null once
            /// the date-dependent data has been cleared.
            /// </summary>
            public DateTime? DiscountEffectiveDate { get; set; }
            public DiscountInfoList Discounts { get; set; }
            public PromotionList Promotions { get; set; }
            public List<int> ForcedPromotionIDs { get; set; }
            public DiscountInfoList PromotionDiscounts { get; set; }
            /// <summary>
            /// Nulls the date and every date-dependent list, so that the next read has to rebuild
            /// them.
            /// </summary>
            public void ClearEffectiveDateRelatedData()
            {
                DiscountEffectiveDate = null;
                Discounts = null;
                Promotions = null;
                PromotionDiscounts = null;
            }
        }

        /// <summary>
        /// Per-shipping-address counterpart of the client cache. Only the discounts depend on the
        /// effective date.
        /// </summary>
        private class DataCachedByClientShippingAddress
        {
            public ClientShippingInfo ClientShippingInfo { get; set; }
            public DateTime? DiscountEffectiveDate { get; set; }
            public DiscountInfoList Discounts { get; set; }
            /// <summary>
            /// Nulls the date and discounts but keeps the shipping info.
            /// </summary>
            public void ClearEffectiveDateRelatedData()
            {
                DiscountEffectiveDate = null;
                Discounts = null;
            }
        }
        #endregion

        #region PRIVATE CLASSES
        private partial class DataAccessCache
        {
            #region PRIVATE FIELD DECLARATIONS
            /// <summary>
            /// Separate objects are kept for read and write locking.
            /// </summary>
            private object m_oReadLockObject;
            private object m_oWriteLockObject;

            // These two are the dictionaries that hold the information on the cached PK files.
            private Dictionary<Guid, ConfiguratorStruct> m_alConfiguratorVersions;
            private Dictionary<Guid, ConfiguratorStruct> m_alConfiguratorVersionsLimited;

            // This holds the ListDataByConfigurator based on the PKID of the Configurator
            private Dictionary<Guid, DataCachedByConfiguratorID> m_alDataCachedByConfiguratorID;

            // This is based on the Type (PK or IOM) and the Version of the file
            private Dictionary<string, DataCachedByConfiguratorTypeAndPKVersion> m_alDataCachedByTypeAndVersion;

            // This holds a list of the working path based on the PKID
            private Dictionary<string, string> m_alPKWorkingPaths;

            // This is needed in the Configurator so that IOMs do not cause a branding change
            private List<string> m_alAllBrands;
            /// <summary>
            /// Brand names keyed by an integer brand ID.
            /// </summary>
            private Dictionary<int, string> m_lBrandNames;

            /// <summary>
            /// Lists of integer brand IDs keyed by Guid. The active-brand dictionary below has the
            /// same shape.
            /// </summary>
            private Dictionary<Guid, List<Int32>> m_alUserBrands;
            private Dictionary<Guid, List<Int32>> m_alUserActiveBrands;

            // This is to spview files so users are brought back to the same thing
            private Dictionary<Guid, DateTime> m_alPKLastAccessedCache;

            // This is new code that will be used to lookup data based on discount dates.
            private bool? m_bDiscountEffectiveDatesUsed;
            /// <summary>
            /// Entries of DataCachedByClient keyed by Guid. Their date-dependent data can be
            /// dropped on its own through ClearEffectiveDateRelatedData.
            /// </summary>
            private Dictionary<Guid, DataCachedByClient> m_oClientCache;
            /// <summary>
            /// Entries of DataCachedByClientShippingAddress keyed by Guid, each with the same
            /// clear-on-date-change method.
            /// </summary>
            private Dictionary<Guid, DataCachedByClientShippingAddress> m_oClientShippingAddressCache;

            // Adding new business object for vendors
            private PKVendorList m_alActivePKVendors;
            /// <summary>
            /// Nested dictionaries from a Guid to an integer-keyed Guid map. The ship-to dictionary
            /// below has the same shape.
            /// </summary>
            private Dictionary<Guid, Dictionary<int, Guid>> m_oClientToPKVendorClients;
            private Dictionary<Guid, Dictionary<int, Guid>> m_oClientShipToPKVendorClientShips;

            // Common resource for all configurators
            private Dictionary<Guid, ConfiguratorStructList> m_oAllConfigurators;
            /// <summary>
            /// Excluded-date lists keyed by Guid.
            /// </summary>
            private Dictionary<Guid, ExcludedDatesList> m_oExcludedDates;

            private Dictionary<Guid, String> m_oUserSecurity;
            /// <summary>
            /// Parsed XmlDocument objects keyed by Guid, held alongside the string values in the
            /// dictionary above.
            /// </summary>
            private Dictionary<Guid, XmlDocument> m_oUserSecurityXmlDocuments;

            // New Contact Params
            private ClientsStructList m_alContacts;

            // PPCR 058359
            private Dictionary<int, ClientTaxCode> m_oTaxCode;

            // Commercial GP - Needed to merge new links
            private Dictionary<Nullable<Guid>, SalesRepList> m_oSalesPeople;

            /// <summary>
            /// Two-step company data lists keyed by Guid.
            /// </summary>
            private Dictionary<Guid, TwoStepCompanyDataList> m_oCompanyList;
            private Dictionary<Guid, String> m_oClientIntegrationID;

            /// <summary>
            /// Version filter rule lists, grouped first by VersionType and then by Guid.
            /// </summary>
            private Dictionary<VersionType, Dictionary<Guid, VersionFilterRuleList>> m_oBrandVersionFilterRules;

            /// <summary>
            /// A single cached CultureInfo shared by this cache instance.
            /// </summary>
            private CultureInfo m_CachedCulture;
            #endregion
        }
        #endregion

        #endregion //PRIVATE METHODS
    }
}
