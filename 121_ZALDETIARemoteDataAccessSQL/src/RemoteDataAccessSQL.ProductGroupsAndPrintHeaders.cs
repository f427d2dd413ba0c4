/*
 * Reads and writes the product groups of quotes and line item masters, client grouping versions,
 * end-user licence acceptance, basic client data, baseline test sessions and quote print headers
 * in SQL Server. Public methods run their SQL through m_oRetry, which passes in a connection, and
 * for the write overloads also a transaction. Private helpers take a connection and sometimes a
 * transaction from the caller, so they become part of the caller's unit of work. Saves of child
 * rows delete the existing rows and insert the current list. Print headers are loaded in two
 * passes: first the headers, then the assigned users of each one.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Replaces the quote's product group rows with the current contents of
        /// quote.AssociatedProductGroups. Both the delete and the inserts run on the caller's
        /// connection and transaction, so they commit or roll back with the rest of the caller's
        /// save. The list position becomes a 1-based Priority: ["A","B"] is stored as A with
        /// priority 1 and B with priority 2. An empty list leaves the quote with no rows.
        /// </summary>
        private void SaveAssociatedProductGroups(clsQuotation quote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Deleting first makes the save a full replacement. Groups removed from the list in
            // memory also disappear from the table, and saving the same list again does not
            // duplicate rows.
            using (var deleteCommand = new SqlCommand("DELETE FROM QuoteProductGroups WHERE QuoteID = @QuoteID", pplusConn, trans))
            {
                deleteCommand.Parameters.AddWithValue("QuoteID", quote.QuotationID);
                deleteCommand.ExecuteNonQuery();
            }

            // One command object is reused for every row; only its parameter values change on each
            // pass.
            using (var command = new SqlCommand("INSERT INTO QuoteProductGroups(QuoteID, ProductGroupName, Priority)" +
                                                                            "VALUES (@QuoteID, @ProductGroupName, @Priority);", pplusConn, trans))
            {
                for (var index = 0; index < quote.AssociatedProductGroups.Count; index++)
                {
                    command.Parameters.AddWithValue("QuoteID", quote.QuotationID);
                    command.Parameters.AddWithValue("ProductGroupName", quote.AssociatedProductGroups[index]);
                    // Priority follows list order, counted from 1.
                    command.Parameters.AddWithValue("Priority", index + 1);

                    command.ExecuteNonQuery();
                    // Clearing is required because AddWithValue appends. Without it the second
                    // pass would add a second @QuoteID and the command would fail on duplicate
                    // parameter names.
                    command.Parameters.Clear();
                }
            }
        }

        /// <summary>
        /// Appends the stored product group names to each line item master of one quote. Rows are
        /// matched to objects through lineMapping, which is keyed by LineItemMasterID. Entries
        /// already in each AssociatedProductGroups list are kept, so calling this twice on the same
        /// objects adds each name twice. Rows whose LineItemMasterID has no entry in lineMapping
        /// are ignored.
        /// </summary>
        private void LoadQuoteLineItemMasterAssociatedProductGroups(SqlConnection conn, Guid quoteId, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Associated ProductGroup
            var resultProductGroupList = new List<Tuple<Guid, string>>();
            using (var command = conn.CreateCommand())
            {
                // The join on LineItemMaster limits the rows to line items of this quote. There is
                // no ORDER BY, so the names within one line item arrive in whatever order the
                // server returns.
                command.CommandText = "SELECT LIMPG.ProductGroupName,LIMPG.LineItemMasterID FROM LineItemMasterProductGroups LIMPG " +
                    "INNER JOIN LineItemMaster LIM ON LIMPG.LineItemMasterID = LIM.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                command.Parameters.AddWithValue("@QuoteID", quoteId);
                // Uses the class's CommandTimeOut setting instead of the command's default.
                command.CommandTimeout = CommandTimeOut;
                using (var reader = command.ExecuteReader())
                {
                    // All rows are buffered in the list first, and the objects are updated only
                    // after the reader is disposed.
                    while (reader.Read())
                    {
                        var limId = (Guid)reader["LineItemMasterID"];
                        resultProductGroupList.Add(new Tuple<Guid, string>(limId, (string)reader["ProductGroupName"]));
                    }
                }
            }

            foreach (var item in resultProductGroupList)
            {
                // TryGetValue skips ids the caller did not map instead of throwing.
                if (lineMapping.TryGetValue(item.Item1, out var origlimCopy))
                {
                    origlimCopy.AssociatedProductGroups.Add(item.Item2);
                }
            }
        }

        /// <summary>
        /// Reads the product group names of one line item master outside any transaction and
        /// returns an empty list when it has none. No CommandTimeout is set here, so the command's
        /// default applies.
        /// </summary>
        private List<string> GetLIMAssociatedProductGroups(Guid limID, SqlConnection conn)
        {
            var productGroups = new List<string>();
            using (SqlCommand command = new SqlCommand("SELECT ProductGroupName FROM LineItemMasterProductGroups WHERE LineItemMasterID = @LineItemMasterID", conn))
            {
                command.Parameters.AddWithValue("LineItemMasterID", limID);
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var productGroup = (string)reader["ProductGroupName"];
                        productGroups.Add(productGroup);
                    }
                }
            }
            return productGroups;
        }

        /// <summary>
        /// Performs the same delete-then-insert replacement as SaveAssociatedProductGroups, for one
        /// line item master. This table has no priority column, so list order is not stored.
        /// </summary>
        private void SaveLIMAssociatedProductGroups(clsLineItemMaster lim,SqlConnection pplusConn, SqlTransaction trans)
        {
            using (var deleteCommand = new SqlCommand("DELETE FROM LineItemMasterProductGroups WHERE LineItemMasterID = @LineItemMasterID", pplusConn, trans))
            {
                deleteCommand.Parameters.AddWithValue("LineItemMasterID", lim.LineItemMasterID);
                deleteCommand.ExecuteNonQuery();
            }

            using (var command = new SqlCommand("INSERT INTO LineItemMasterProductGroups(LineItemMasterID, ProductGroupName)" +
                                                "VALUES (@LineItemMasterID, @ProductGroupName);", pplusConn, trans))
            {
                for (var index = 0; index < lim.AssociatedProductGroups.Count; index++)
                {
                    command.Parameters.AddWithValue("LineItemMasterID", lim.LineItemMasterID);
                    command.Parameters.AddWithValue("ProductGroupName", lim.AssociatedProductGroups[index]);
                    command.ExecuteNonQuery();
                    // Cleared for the same reason as in the quote version: AddWithValue would
                    // otherwise add duplicate parameter names on the next row.
                    command.Parameters.Clear();
                }
            }
        }

        /// <summary>
        /// Delegates to the static helper, passing it the connection that m_oRetry supplies.
        /// </summary>
        public int GetEULAAcceptedVersion(Guid CurrentUserID)
        {
            return m_oRetry.ExecuteWithRetry(conn => RemoteDataAccessSQLStatic.GetEULAAcceptedVersion(conn, CurrentUserID));
        }

        /// <summary>
        /// Follows the same pattern as GetEULAAcceptedVersion, for the write.
        /// </summary>
        public void UpdateEULAAcceptance(Guid CurrentUserID, int AcceptedVersion)
        {
            m_oRetry.ExecuteWithRetry(conn => RemoteDataAccessSQLStatic.UpdateEULAAcceptance(conn, CurrentUserID, AcceptedVersion));
        }

        /// <summary>
        /// Import's a ClientGroupVersion for the client groupingID
        /// </summary>
        /// <param name="ClientGroupID">guid</param>
        /// <param name="ClientGroupingVersion">clsClientGroupingVersion</param>        
        /// <returns>int</returns>
        public override int ImportClientGroupingVersion(Guid ClientGroupID, CommonLibrary.ClientGroupingVersion ClientGroupingVersion)
        {
            // Forwards the grouping id and the version's id, number and date to the
            // ImportVersionRecords procedure on a connection from m_oRetry.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var command = new SqlCommand("ImportVersionRecords", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    command.Parameters.AddWithValue("@GroupingID", ClientGroupID);
                    command.Parameters.AddWithValue("@VersionID", ClientGroupingVersion.VersionID);
                    command.Parameters.AddWithValue("@VersionNumber", ClientGroupingVersion.VersionNumber);
                    command.Parameters.AddWithValue("@VersionDate", ClientGroupingVersion.VersionDate);

                    // The procedure must return a single value whose text parses as an int. A null
                    // result makes ToString throw, and non-numeric text makes int.Parse throw a
                    // FormatException.
                    return int.Parse(command.ExecuteScalar().ToString());
                }
            });
        }

        public override Boolean ClientGroupingVersionExists(ClientGroupingForAdmin ClientGroup)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // The query returns the literal 'True' when a matching grouping and version number
                // exist, and no row otherwise.
                const string checkSQLString = @"SELECT 'True' FROM ClientGroupVersions WHERE (ClientGroupingID = @ClientGroupID) AND (ClientGroupVersionNumber = @VersionNumber)";

                // The timeout comes from the class's CommandTimeOut setting, as in the quote-wide
                // product group loader.
                var checkCommand = new SqlCommand(checkSQLString, conn) { CommandTimeout = CommandTimeOut };

                checkCommand.Parameters.AddWithValue("@ClientGroupID", ClientGroup.ClientGroupingID);
                checkCommand.Parameters.AddWithValue("@VersionNumber", ClientGroup.Version.VersionNumber);

                var iresult = checkCommand.ExecuteScalar();

                // ExecuteScalar gives null when there is no row, which yields false. Otherwise the
                // string "True" converts to true.
                return (iresult != null) && (Convert.ToBoolean(iresult));
            });
        }

        /// <summary>
        /// Runs the static discount translation loader on a connection from m_oRetry; nothing is
        /// returned to the caller here.
        /// </summary>
        public override void LoadDiscountsTranslations()
        {
            m_oRetry.ExecuteWithRetry(conn => { RemoteDataAccessSQLStatic.GetDiscountTranslationData(conn); });
        }

        /// <summary>
        /// The public entry point runs the private overload below on a connection from m_oRetry.
        /// </summary>
        public override Clients GetClientBasicInfo(Guid clientID)
        {
            return m_oRetry.ExecuteWithRetry(conn => GetClientBasicInfo(conn, clientID));
        }

        /// <summary>
        /// Always returns a Clients object with ClientID set to the requested id. If no row
        /// matches, ClientName and both integration ids keep their defaults. Only the first row of
        /// the result is read.
        /// </summary>
        private Clients GetClientBasicInfo(SqlConnection conn, Guid clientID)
        {
            var clientSearch = new Clients();
            clientSearch.ClientID = clientID;
            const string sqlQuery = @"Select ClientName, IntegrationID, IntegrationID2 from Clients where ClientID = @clientID";
            using (var command = new SqlCommand(sqlQuery, conn))
            {
                command.Parameters.AddWithValue("@clientID", clientID);
                using (var reader = command.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        // Columns are read by position, so the SELECT list order (ClientName,
                        // IntegrationID, IntegrationID2) must stay as written. Each field is set
                        // only when its column is not NULL.
                        if (reader[0] != DBNull.Value)
                        {
                            clientSearch.ClientName = reader.GetString(0);
                        }

                        if (reader[1] != DBNull.Value)
                        {
                            clientSearch.IntegrationID = reader.GetString(1);
                        }

                        if (reader[2] != DBNull.Value)
                        {
                            clientSearch.IntegrationID2 = reader.GetString(2);
                        }
                    }
                }
            }

            return clientSearch;
        }

        /// <summary>
        /// Runs the GetBaseLineInformation procedure and turns each returned row into a
        /// BaseLineData, keeping the order in which the procedure returns them. With no rows the
        /// list is empty.
        /// </summary>
        public override BaseLineDataList GetBaseLineSessionInfo()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var baseLineDataList = new BaseLineDataList();
                var iBaseLineSessionID = -1;
                var iSessionID = -1;
                var iTestCaseID = -1;
                var iPKTestGroupID = -1;
                var iPKVersion = -1;
                DateTime dtSessionRunDate = DateTime.MinValue;
                using (var baseLineSessionDataCommand = new SqlCommand("GetBaseLineInformation", conn))
                {
                    baseLineSessionDataCommand.CommandType = CommandType.StoredProcedure;
                    var baseLineSessionDataReader = baseLineSessionDataCommand.ExecuteReader();
                    while (baseLineSessionDataReader.Read())
                    {
                        // These values are reset on each row, so a NULL column in this row yields
                        // -1 or DateTime.MinValue rather than the previous row's value.
                        iBaseLineSessionID = -1;
                        iSessionID = -1;
                        iTestCaseID = -1;
                        iPKTestGroupID = -1;
                        iPKVersion = -1;
                        dtSessionRunDate = DateTime.MinValue;
                        // Both a NULL and an unparsable run date give DateTime.MinValue, because
                        // TryParse writes MinValue on failure.
                        if (baseLineSessionDataReader["RUNDATETIME"] != DBNull.Value)
                        { DateTime.TryParse(baseLineSessionDataReader["RUNDATETIME"].ToString(), out dtSessionRunDate); }

                        // A NULL column keeps -1, but a non-null value that fails to parse sets
                        // the variable to 0, because int.TryParse writes 0 on failure. For
                        // example, an ID of "abc" gives 0, while NULL gives -1. The same holds for
                        // the four integer columns that follow.
                        if (baseLineSessionDataReader["ID"] != DBNull.Value)
                        { int.TryParse(baseLineSessionDataReader["ID"].ToString(), out iSessionID); }

                        if (baseLineSessionDataReader["TestCaseID"] != DBNull.Value)
                        { int.TryParse(baseLineSessionDataReader["TestCaseID"].ToString(), out iTestCaseID); }

                        if (baseLineSessionDataReader["PKTestGroupID"] != DBNull.Value)
                        { int.TryParse(baseLineSessionDataReader["PKTestGroupID"].ToString(), out iPKTestGroupID); }

                        if (baseLineSessionDataReader["BaselineSessionID"] != DBNull.Value)
                        { int.TryParse(baseLineSessionDataReader["BaselineSessionID"].ToString(), out iBaseLineSessionID); }

                        if (baseLineSessionDataReader["FirstPKVersion"] != DBNull.Value)
                        { int.TryParse(baseLineSessionDataReader["FirstPKVersion"].ToString(), out iPKVersion); }

                        // SessionLabel becomes an empty string for NULL. The cast to String
                        // expects a text column.
                        BaseLineData baseLineSessionData = new BaseLineData
                        {
                            TestSessionRunDateTime = dtSessionRunDate,
                            TestSessionID = iSessionID,
                            SessionLabel = (baseLineSessionDataReader["SessionLabel"] != DBNull.Value) ? (String)baseLineSessionDataReader["SessionLabel"] : string.Empty,
                            TestCaseID = iTestCaseID,
                            TestGroupID = iPKTestGroupID,
                            BaseLineSessionID = iBaseLineSessionID,
                            PKVersion = iPKVersion
                        };
                        baseLineDataList.Add(baseLineSessionData);
                    }
                }

                return baseLineDataList;
            });
        }

        /// <summary>
        /// Counts PKTest rows for several groups of PKTestGroupID values in one round trip. Each
        /// argument is a comma-separated id list that becomes one SELECT, and the SELECTs are
        /// joined with UNION ALL. The result maps each argument string, as passed, to its count.
        /// </summary>
        public override Dictionary<string, int> GetTestCaseCount(params string[] sGroupIDs)
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<string, int>>(conn =>
            {
                var sbStringBuilder = new StringBuilder();
                var dictTestCaseCount = new Dictionary<string, int>();
                var parameters = new List<SqlParameter>();
                var iTestCaseCount = -1;
                var dKey = string.Empty;
                foreach (var sGroupID in sGroupIDs)
                {
                    if (sbStringBuilder.Length > 0)
                    {
                        sbStringBuilder.Append(" UNION ALL ");
                    }

                    // Parameter names use the running parameter count as a suffix, so they stay
                    // unique across every SELECT. For sGroupIDs {"3,5", "7"} the names are @Key0,
                    // @ID1, @ID2, @Key3 and @ID4, and the SQL reads "... @Key0 as dKey ... in (
                    // @ID1,@ID2 ) UNION ALL ... @Key3 as dKey ... in ( @ID4 )".
                    var keyName = "@Key" + parameters.Count;
                    parameters.Add(new SqlParameter(keyName, sGroupID));
                    var idNames = new List<string>();
                    foreach (var id in sGroupID.Split(','))
                    {
                        var idName = "@ID" + parameters.Count;
                        // Each id is trimmed, so "3, 5" and "3,5" select the same ids. The values
                        // are sent as strings, and the server compares them with PKTestGroupID.
                        parameters.Add(new SqlParameter(idName, id.Trim()));
                        idNames.Add(idName);
                    }

                    // The key parameter is selected back as dKey, which ties each count row to the
                    // input string it came from.
                    sbStringBuilder.Append(string.Format("Select count(P.PKTestGroupID) as TestCaseCount, {0} as dKey from PKTest P where PKTestGroupID in ( {1} )", keyName, string.Join(",", idNames)));
                }

                using (var testCaseCntCommand = new SqlCommand(sbStringBuilder.ToString(), conn))
                {
                    testCaseCntCommand.CommandType = CommandType.Text;
                    testCaseCntCommand.Parameters.AddRange(parameters.ToArray());
                    var testCaseCntReader = testCaseCntCommand.ExecuteReader();
                    while (testCaseCntReader.Read())
                    {
                        if (testCaseCntReader["TestCaseCount"] != DBNull.Value)
                        {
                            int.TryParse(testCaseCntReader["TestCaseCount"].ToString(), out iTestCaseCount);
                        }

                        if (testCaseCntReader["dKey"] != DBNull.Value)
                        {
                            dKey = testCaseCntReader["dKey"].ToString();
                        }

                        // When the same group string is passed twice, both SELECTs return rows
                        // with the same dKey, and only the first one is kept.
                        if (!dictTestCaseCount.ContainsKey(dKey))
                        {
                            dictTestCaseCount.Add(dKey, iTestCaseCount);
                        }
                    }
                }

                return dictTestCaseCount;
            });
        }

        /// <summary>
        /// Sets BaseLineSessionID on each PKTEST row whose PKTESTID is in sIDs, inside the
        /// transaction that m_oRetry passes in. When iSessionID is -1 the column is set to NULL
        /// instead.
        /// </summary>
        public override void SetBaseLineSessionInfo(int iSessionID, string[] sIDs)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Builds the placeholder list: three ids give "@ID0,@ID1,@ID2". Aggregate without
                // a seed throws InvalidOperationException on an empty sequence, so sIDs must hold
                // at least one id.
                string sPKTESTIDs = sIDs.Select((s, index) => "@ID" + index).Aggregate((s1, s2) => { return s1 + "," + s2; });

                using (SqlCommand setPKTestBaseLineCommand = new SqlCommand("UPDATE dbo.PKTEST SET BaseLineSessionID = @SessionID WHERE PKTESTID in (" + sPKTESTIDs + ")".ToString(), conn, trans))
                {
                    for (var index = 0; index < sIDs.Length; index++)
                    {
                        // The placeholder names use the same index as the list built above, so
                        // each @IDn carries sIDs[n].
                        setPKTestBaseLineCommand.Parameters.AddWithValue("@ID" + index, sIDs[index]);
                    }

                    // -1 is the value that removes a baseline assignment by writing NULL.
                    if (iSessionID == -1)
                    {
                        setPKTestBaseLineCommand.Parameters.AddWithValue("@SessionID", DBNull.Value);
                    }
                    else
                    {
                        setPKTestBaseLineCommand.Parameters.AddWithValue("@SessionID", iSessionID);
                    }

                    setPKTestBaseLineCommand.CommandType = CommandType.Text;
                    setPKTestBaseLineCommand.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Returns true when PKTestSessionClientResults has at least one row. The count query
        /// returns one row, so ROWCOUNTER stays at -1 only if no row is read, and that case gives
        /// false.
        /// </summary>
        public override bool TestSessionClientResultsHasData()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                using (SqlCommand hasTestSessionDataCommand = new SqlCommand("Select Count(1) as ROWCOUNTER from dbo.[PKTestSessionClientResults]".ToString(), conn))
                {
                    hasTestSessionDataCommand.CommandType = CommandType.Text;
                    SqlDataReader dataReader = hasTestSessionDataCommand.ExecuteReader();
                    int ROWCOUNTER = -1;
                    while (dataReader.Read())
                    {
                        int.TryParse(dataReader["ROWCOUNTER"].ToString(), out ROWCOUNTER);
                    }

                    if (ROWCOUNTER > 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            });
        }

        /// <summary>
        /// Gets the default print header for the user
        /// </summary>
        /// <returns>CommonLibrary.QuotePrintHeader</returns>
        public override QuotePrintHeader GetDefaultQuotePrintHeaderForUser(Guid userID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // The WHERE clause filters on columns from UsersToQuotePrintHeaders. So only
                // headers with an assignment row for this user and IsDefault = 1 are returned. The
                // image join stays optional, which leaves ImageComp NULL when no stored image
                // matches the header's hash code.
                const string sCommand = "SELECT QPH.QuotePrintHeaderID,QPH.HeaderName,QPH.AddressInfo,QHI.ImageComp, UTQPH.IsDefault, UTQPH.AssignedBy, UTQPH.UserID, UTQPH.AssignedUserID, QPH.ImageHashCode " +
                                        "FROM QuotePrintHeaders QPH " +
                                        "LEFT JOIN QuoteHeaderImages QHI ON QPH.ImageHashCode = QHI.ImageHashCode " +
                                        "LEFT JOIN UsersToQuotePrintHeaders UTQPH ON QPH.QuotePrintHeaderID=UTQPH.QuotePrintHeaderID " +
                                        "WHERE UTQPH.UserID=@UserID " +
                                        "AND UTQPH.IsDefault = 1 ";
                using (var command = new SqlCommand(sCommand, conn))
                {
                    // The user id is sent in its string form.
                    command.Parameters.AddWithValue("@UserID", userID.ToString());
                    using (var reader = command.ExecuteReader())
                    {
                        // Only the first matching row is read. If the user has several default
                        // rows, which one is returned depends on the order the server returns them
                        // in.
                        if (reader.Read())
                        {
                            QuotePrintHeader header = new QuotePrintHeader();
                            // Ordinals follow the SELECT list. AssignedBy at ordinal 5 is read
                            // with GetInt16, so that column has to come back as a smallint.
                            if (!reader.IsDBNull(0))
                            {
                                header.QuotePrintHeaderID = reader.GetGuid(0);
                            }

                            if (!reader.IsDBNull(1))
                            {
                                header.RealName = reader.GetString(1);
                            }

                            if (!reader.IsDBNull(2))
                            {
                                header.FormattedAddressInfomation = reader.GetString(2);
                            }

                            if (!reader.IsDBNull(3))
                            {
                                header.Logo = (byte[])reader[3];
                            }

                            if (!reader.IsDBNull(4))
                            {
                                header.Default = reader.GetBoolean(4);
                            }

                            if (!reader.IsDBNull(5))
                            {
                                header.AssignedBy = reader.GetInt16(5);
                            }

                            if (!reader.IsDBNull(6))
                            {
                                header.UserID = reader.GetGuid(6);
                            }

                            if (!reader.IsDBNull(7))
                            {
                                header.AssignedUserID = reader.GetGuid(7);
                            }

                            if (!reader.IsDBNull(8))
                            {
                                header.LogoID = reader.GetString(8);
                            }

                            // RelatedUsers is set to an empty list. This method does not load the
                            // header's assigned users, unlike GetQuotePrintHeaders.
                            header.RelatedUsers = new List<Guid>();

                            return header;
                        }
                    }
                }

                // Reached when the user has no default header.
                return null;
            });
        }

        /// <summary>
        /// Gets the headers assigned to the user.
        /// </summary>
        /// <returns>CommonLibrary.QuotePrintHeaderList</returns>
        public override QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID, Boolean IncludeAssignedHeader)
        {
            // Makes two passes on one connection. The first reads every header row from
            // LoadQuotePrintHeaders. The second calls LoadUsersTOQuotePrintHeaders once per header
            // to fill RelatedUsers.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                QuotePrintHeaderList headerList = new QuotePrintHeaderList();

                using (var command = new SqlCommand("dbo.LoadQuotePrintHeaders", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@UserID", UserID.ToString());
                    command.Parameters.AddWithValue("@IncludeAssignedHeader", IncludeAssignedHeader);
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            QuotePrintHeader header = new QuotePrintHeader();
                            // Uses the same ordinals and typed reads as
                            // GetDefaultQuotePrintHeaderForUser. The procedure's result columns
                            // must come in that order, with the same types.
                            if (!reader.IsDBNull(0))
                            {
                                header.QuotePrintHeaderID = reader.GetGuid(0);
                            }

                            if (!reader.IsDBNull(1))
                            {
                                header.RealName = reader.GetString(1);
                            }

                            if (!reader.IsDBNull(2))
                            {
                                header.FormattedAddressInfomation = reader.GetString(2);
                            }

                            if (!reader.IsDBNull(3))
                            {
                                header.Logo = (byte[])reader[3];
                            }

                            if (!reader.IsDBNull(4))
                            {
                                header.Default = reader.GetBoolean(4);
                            }

                            if (!reader.IsDBNull(5))
                            {
                                header.AssignedBy = reader.GetInt16(5);
                            }

                            if (!reader.IsDBNull(6))
                            {
                                header.UserID = reader.GetGuid(6);
                            }

                            if (!reader.IsDBNull(7))
                            {
                                header.AssignedUserID = reader.GetGuid(7);
                            }

                            if (!reader.IsDBNull(8))
                            {
                                header.LogoID = reader.GetString(8);
                            }
                            
                            header.RelatedUsers = new List<Guid>();

                            headerList.Add(header);
                        }
                        // The first reader is finished before any per-header command runs, so only
                        // one reader is open on the connection at a time.
                        reader.Close();
                    }
                }

                // Runs one extra query per header, so n headers mean n+1 commands in total. Each
                // header's list starts empty from the first pass, and only user ids from this
                // query are added to it.
                foreach (QuotePrintHeader header in headerList)
                {
                    using (var usersreader = new SqlCommand("dbo.LoadUsersTOQuotePrintHeaders", conn))
                    {
                        usersreader.CommandType = CommandType.StoredProcedure;
                        // The header id is passed in string form. Rows with a NULL user id are
                        // skipped.
                        usersreader.Parameters.AddWithValue("@QuotePrintHeaderID", header.QuotePrintHeaderID.ToString());
                        using (var reader1 = usersreader.ExecuteReader())
                        {
                            while (reader1.Read())
                            {
                                if (!reader1.IsDBNull(0))
                                {
                                    Guid relateduserid = reader1.GetGuid(0);
                                    header.RelatedUsers.Add(relateduserid);
                                }
                            }
                            reader1.Close();
                        }
                    }
                }

                return headerList;
            });
        }

        /// <summary>
        /// Saves quote print headers for the user.
        /// </summary>
        /// <param name="QuotePrintHeaders">CommonLibrary.QuotePrintHeaderList</param>
        public override void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders)
        {
            // Applies each header's Action inside the transaction that m_oRetry passes in. New and
            // Update write the header row, its logo and its user assignments, and Delete calls
            // DeleteQuotePrintHeader. Headers with any other Action value are left untouched. A
            // null or empty list does nothing.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                if (QuotePrintHeaders != null && QuotePrintHeaders.Count > 0)
                {
                    foreach (var quoteHeader in QuotePrintHeaders)
                    {
                        if (quoteHeader.Action == QuotePrintHeaderAction.New || quoteHeader.Action == QuotePrintHeaderAction.Update)
                        {
                            // Removes the editing user's own assignment of this header first. The
                            // per-user loop below writes it again if that user is in RelatedUsers.
                            using (var deletecmd = new SqlCommand("DELETE FROM UsersToQuotePrintHeaders WHERE QuotePrintHeaderID=@QuotePrintHeaderID AND UserID=@UserID", conn, trans))
                            {
                                deletecmd.CommandType = CommandType.Text;
                                deletecmd.Parameters.AddWithValue("@UserID", quoteHeader.UserID);
                                deletecmd.Parameters.AddWithValue("@QuotePrintHeaderID", quoteHeader.QuotePrintHeaderID);
                                deletecmd.ExecuteNonQuery();
                            }

                            StringBuilder strUsers = new StringBuilder();

                            // Removes every assignment of this header whose user is not in
                            // RelatedUsers. With an empty RelatedUsers the list is an empty
                            // subquery, so every assignment of the header is removed.
                            strUsers.Append("DELETE FROM UsersToQuotePrintHeaders WHERE UserID NOT IN (");
                            foreach (Guid relateduser in quoteHeader.RelatedUsers)
                            {
                                // The Guids are written into the SQL text quoted, so two users
                                // give NOT IN ('guid1','guid2').
                                strUsers.AppendFormat("'{0}',", relateduser);
                            }
                            if (quoteHeader.RelatedUsers.Count > 0)
                            {
                                // Drops the trailing comma left by the loop.
                                strUsers.Remove(strUsers.Length - 1, 1);
                            }
                            else
                            {
                                strUsers.Append("SELECT UserID FROM UsersToQuotePrintHeaders WHERE 1 = 0");
                            }
                            strUsers.Append(") AND QuotePrintHeaderID=@QuotePrintHeaderID");

                            using (var deletecmd1 = new SqlCommand(strUsers.ToString(), conn, trans))
                            {
                                deletecmd1.CommandType = CommandType.Text;
                                deletecmd1.Parameters.AddWithValue("@QuotePrintHeaderID", quoteHeader.QuotePrintHeaderID);
                                deletecmd1.ExecuteNonQuery();
                            }

                            // This is an upsert keyed on QuotePrintHeaderID, so New and Update
                            // both go through the same statement.
                            var addQuery = @"IF NOT EXISTS(SELECT * FROM QuotePrintHeaders WHERE QuotePrintHeaderID=@QuotePrintHeaderID)
		                                                BEGIN
			                                                INSERT INTO QuotePrintHeaders(QuotePrintHeaderID, HeaderName, AddressInfo, ImageHashCode) 
			                                                VALUES(@QuotePrintHeaderID, @HeaderName, @AddressInfo, @ImageHashCode);
		                                                END
	                                                ELSE
		                                                BEGIN
			                                                UPDATE QuotePrintHeaders SET HeaderName=@HeaderName, AddressInfo=@AddressInfo, ImageHashCode=@ImageHashCode
                                                            WHERE QuotePrintHeaderID=@QuotePrintHeaderID;
		                                                END";

                            using (var cmd = new SqlCommand(addQuery, conn, trans))
                            {
                                cmd.CommandType = CommandType.Text;
                                cmd.Parameters.AddWithValue("@UserID", quoteHeader.UserID);
                                cmd.Parameters.AddWithValue("@QuotePrintHeaderID", quoteHeader.QuotePrintHeaderID);
                                cmd.Parameters.AddWithValue("@HeaderName", quoteHeader.RealName);
                                cmd.Parameters.AddWithValue("@AddressInfo", quoteHeader.FormattedAddressInfomation);
                                // ImageHashCode is stored only when a logo is present. A header
                                // without a logo gets NULL, which clears any earlier link to an
                                // image.
                                if (quoteHeader.Logo != null)
                                {
                                    cmd.Parameters.AddWithValue("@ImageHashCode", quoteHeader.LogoID);
                                }
                                else
                                {
                                    cmd.Parameters.AddWithValue("@ImageHashCode", DBNull.Value);
                                }

                                cmd.ExecuteNonQuery();
                            }

                            if (quoteHeader.Logo != null)
                            {
                                // The image row is keyed by LogoID. An existing row has its bytes
                                // replaced, and a new row is inserted only when LogoID is not
                                // null.
                                const string saveLogoSQLString = @"IF NOT EXISTS(SELECT * FROM QuoteHeaderImages WHERE ImageHashCode=@ImageHashCode)
		                                            BEGIN
			                                            IF (@ImageHashCode IS NOT NULL)
				                                            BEGIN
					                                            INSERT INTO QuoteHeaderImages(ImageHashCode, ImageComp) 
					                                            VALUES(@ImageHashCode, @ImageComp);
				                                            END
		                                            END
	                                            ELSE
		                                            BEGIN
			                                            UPDATE QuoteHeaderImages SET ImageComp = @ImageComp WHERE ImageHashCode=@ImageHashCode;
		                                            END";

                                using (var cmd1 = new SqlCommand(saveLogoSQLString, conn, trans))
                                {
                                    cmd1.CommandType = CommandType.Text;
                                    cmd1.Parameters.AddWithValue("@ImageHashCode", quoteHeader.LogoID);
                                    cmd1.Parameters.AddWithValue("@ImageComp", quoteHeader.Logo);
                                    cmd1.ExecuteNonQuery();
                                }
                            }

                            // Calls the procedure once per related user. It receives whether this
                            // user is the assigner, and whether this is the header's own user, the
                            // only one whose default flag may change.
                            foreach (Guid RelatedUser in quoteHeader.RelatedUsers)
                            {
                                using (var cmd2 = new SqlCommand("dbo.SaveUsersToQuotePrintHeaders", conn, trans))
                                {
                                    cmd2.CommandType = CommandType.StoredProcedure;
                                    cmd2.Parameters.AddWithValue("@UserID", RelatedUser);
                                    cmd2.Parameters.AddWithValue("@QuotePrintHeaderID", quoteHeader.QuotePrintHeaderID);
                                    // AssignedBy is 0 for the user named in AssignedUserID and 1
                                    // for every other user.
                                    cmd2.Parameters.AddWithValue("@AssignedBy", ((RelatedUser == quoteHeader.AssignedUserID) ? 0 : 1));
                                    cmd2.Parameters.AddWithValue("@AssignedUserID", quoteHeader.AssignedUserID);

                                    // The header's own user gets the Default flag as it is; every
                                    // other user gets false.
                                    if (RelatedUser == quoteHeader.UserID)
                                        cmd2.Parameters.AddWithValue("@IsDefault", quoteHeader.Default ? quoteHeader.Default : false);
                                    else
                                        cmd2.Parameters.AddWithValue("@IsDefault", false);

                                    // ChangeDefault is true only for the header's own user.
                                    if (RelatedUser == quoteHeader.UserID)
                                        cmd2.Parameters.AddWithValue("@ChangeDefault", true);
                                    else
                                        cmd2.Parameters.AddWithValue("@ChangeDefault", false);

                                    cmd2.ExecuteNonQuery();
                                }
                            }
                        }

                        // Delete is checked after the New/Update block. A single Action value can
                        // match only one of the two blocks.
                        if (quoteHeader.Action == QuotePrintHeaderAction.Delete)
                        {
                            using (var cmd4 = new SqlCommand("dbo.DeleteQuotePrintHeader", conn, trans))
                            {
                                cmd4.CommandType = CommandType.StoredProcedure;
                                cmd4.Parameters.AddWithValue("@UserID", quoteHeader.UserID);
                                cmd4.Parameters.AddWithValue("@QuotePrintHeaderID", quoteHeader.QuotePrintHeaderID);
                                cmd4.ExecuteNonQuery();
                            }
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Determines if the QuotePrintHeader exists in the database.
        /// </summary>
        /// <param name="HeaderName">The name of the QuotePrintHeader.</param>
        /// <returns>bool</returns>
        public override Boolean IsQuotePrintHeaderExist(String HeaderName)
        {
            // COUNT returns one int row, which the cast to Int32 relies on. The name must match
            // exactly, under the column's collation.
            const string sCommand = "SELECT Count(HeaderName) FROM QuotePrintHeaders WHERE HeaderName=@HeaderName";
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var command = new SqlCommand(sCommand, conn))
                {
                    command.CommandType = CommandType.Text;
                    command.Parameters.AddWithValue("@HeaderName", HeaderName);
                    var count = (Int32)command.ExecuteScalar();
                    if (count > 0)
                    {
                        return true;
                    }
                }
                return false;
            });
        }
    }
}
