/*
 * Reads lookup and code tables from SQL Server (business segments, order types, tax codes with
 * their schedules and groups, color codes, reason codes, responsibility codes, and a sales rep's
 * default window store) and rewrites the reason code table. Most public overrides hand a lambda to
 * m_oRetry.ExecuteWithRetry. The helper supplies the connection, and for the reason code save and
 * next-ID lookup also a transaction, and every command in the lambda uses them. Private overloads
 * that take a connection hold the query itself, so the matching public method only wraps them in
 * the retry call. Each reader loop maps one row to one list item, and a column that is DBNull
 * leaves the matching property at its default. The two PO delete helpers run on a connection and
 * transaction owned by their caller.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
        #region PORequest

        /// <summary>
        /// Runs the DeletePOSpecialNotes stored procedure for one PO line item inside the caller's
        /// transaction, so the delete commits or rolls back together with the caller's other work.
        /// pplusConn must be open and must be the connection that trans belongs to, as SqlCommand
        /// requires. No CommandTimeout is set here, so the SqlCommand default applies rather than
        /// CommandTimeOut.
        /// </summary>
        private void DeletePOSpecialNotes(Guid poLineItemID, SqlConnection pplusConn, SqlTransaction trans)
		{
		    const string Query = "dbo.DeletePOSpecialNotes";
            SqlCommand oCmd = new SqlCommand(Query, pplusConn, trans);
            oCmd.CommandType = CommandType.StoredProcedure;
      
            oCmd.Parameters.AddWithValue("@POLineItemID", poLineItemID);
            oCmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Follows the same pattern as DeletePOSpecialNotes, but for the DeletePOIntegrationErrors
        /// procedure. It shares the caller's connection and transaction and returns nothing, so any
        /// SQL error reaches the caller as an exception.
        /// </summary>
        private void DeletePOIntegrationErrors(Guid poLineItemID, SqlConnection pplusConn, SqlTransaction trans)
        {
            string Query = "dbo.DeletePOIntegrationErrors";
            SqlCommand oCmd = new SqlCommand(Query, pplusConn, trans);
            oCmd.CommandType = CommandType.StoredProcedure;
            
            oCmd.Parameters.AddWithValue("@POLineItemID", poLineItemID);
            oCmd.ExecuteNonQuery();
        }

        #region UpdateUserRecentQuotesTable

        public override bool UpdateUserRecentQuotesTable(Guid gQuoteID, Guid gUserID)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        #endregion

        #endregion

        #region BusinessSegments

        /// <summary>
        /// Lists the business segments linked to one user through UsersToBusinessSegments, sorted
        /// by segment name. A user with no links gets an empty list. The user ID is sent as a typed
        /// UniqueIdentifier parameter.
        /// </summary>
        public override BusinessSegmentList GetBusinessSegmentsForUser(Guid UserID)
        {
            BusinessSegmentList oList = m_oRetry.ExecuteWithRetry((conn) =>
            {
                BusinessSegmentList businessSegments = new BusinessSegmentList();
                // The derived table BSEG keeps only this user's link rows. The inner join then
                // drops any link whose segment row is absent, and only the BusinessSegments
                // columns are returned.
                string SQL = "SELECT BusinessSegments.* FROM (SELECT * FROM UsersToBusinessSegments where @UserID = UsersToBusinessSegments.UserID) as BSEG INNER JOIN BusinessSegments ON BSEG.BusinessSegmentID = BusinessSegments.ID ORDER BY BusinessSegments.Name";
                
                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {
                    SqlParameter userid = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    userid.Value = UserID;
                    oCmd.Parameters.Add(userid);
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.Text;
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            //Now read the field values...
                            try
                            {
                                // A row that throws while being mapped, for example an ID that
                                // int.Parse rejects, is caught below and left out of the list, and
                                // reading carries on with the next row.
                                BusinessSegment oItem = new BusinessSegment();
                                oItem.ID = int.Parse(oReader["ID"].ToString());
                                oItem.Name = oReader["Name"].ToString();
                                oItem.Code = oReader["Code"].ToString();
                                // IsDefault is optional; on DBNull the segment keeps its default
                                // IsDefault value. Unlike the private GetBusinessSegments, this
                                // mapping does not copy SecuritySetting.
                                if (oReader["IsDefault"] != DBNull.Value)
                                    oItem.IsDefault = Convert.ToBoolean(oReader["IsDefault"]);
                                businessSegments.Add(oItem);
                            }
                            catch { }
                        }
                        oReader.Close();
                        // Returning from inside the lambda hands the list to ExecuteWithRetry,
                        // which passes it back as oList.
                        return businessSegments;
                    }
                }
            });
            return oList;
        }

        /// <summary>
        /// Maps the rows of the GetBusinessSegments stored procedure, using a caller-supplied
        /// connection and no transaction.
        /// </summary>
        private BusinessSegmentList GetBusinessSegments(string Code, SqlConnection pplusConn)
        {
            BusinessSegmentList businessSegments = new BusinessSegmentList();
            SqlCommand oCmd = new SqlCommand("dbo.GetBusinessSegments", pplusConn);
            oCmd.CommandType = CommandType.StoredProcedure;
            oCmd.CommandTimeout = CommandTimeOut;
            // With a null or empty Code, no parameters are sent, so the procedure runs with
            // whatever defaults it declares. Otherwise @UseCode is true and @Code carries the
            // code; for example, Code "ABC" sends @UseCode = 1 and @Code = 'ABC'.
            if (!string.IsNullOrEmpty(Code))
            {
                oCmd.Parameters.AddWithValue("@UseCode", true);
                oCmd.Parameters.AddWithValue("@Code", Code);
            }

            using (SqlDataReader oReader = oCmd.ExecuteReader())
            {
                while (oReader.Read())
                {
                    //Now read the field values...
                    try
                    {
                        // As in GetBusinessSegmentsForUser, a row that fails to map is dropped by
                        // the catch below. This variant also reads SecuritySetting when it is not
                        // DBNull.
                        BusinessSegment oItem = new BusinessSegment();
                        oItem.ID = int.Parse(oReader["ID"].ToString());
                        oItem.Name = oReader["Name"].ToString();
                        oItem.Code = oReader["Code"].ToString();
                        if (oReader["IsDefault"] != DBNull.Value)
                            oItem.IsDefault = Convert.ToBoolean(oReader["IsDefault"]);
                        if (oReader["SecuritySetting"] != DBNull.Value)
                            oItem.SecuritySetting = oReader["SecuritySetting"].ToString(); ;
                        businessSegments.Add(oItem);
                    }
                    catch { }
                }
            }
            return businessSegments;
        }

        /// <summary>
        /// Public entry point that runs the private overload on the connection the retry helper
        /// provides.
        /// </summary>
        public override BusinessSegmentList GetBusinessSegments(string Code)
        {
            BusinessSegmentList oList = m_oRetry.ExecuteWithRetry((conn) =>
            {
                return GetBusinessSegments(Code, conn);
            });
            return oList;
        }

        #endregion

        #region Code Cleanup

        /// <summary>
        /// Gets the order types .
        /// </summary>
        /// <returns></returns>
        private OrderTypeList GetOrderTypes( SqlConnection pplusConn)
        {
            // Collects the order types that this method returns, one OrderType per row of the
            // GetOrderTypes procedure.
            OrderTypeList businessSegments;

            businessSegments = new OrderTypeList();
            SqlCommand oCmd = new SqlCommand("dbo.GetOrderTypes", pplusConn);
            oCmd.CommandType = CommandType.StoredProcedure;
            oCmd.CommandTimeout = CommandTimeOut;

            // There is no per-row catch here, unlike the business segment readers, so one bad row
            // ends the whole call with an exception. For example, a DBNull or non-string Name
            // fails the (string) cast at the DisplayName step.
            using (SqlDataReader oReader = oCmd.ExecuteReader())
            {
                while (oReader.Read())
                {
                    OrderType oItem = new OrderType();
                    oItem.ID = Convert.ToInt32(oReader["ID"]);
                    oItem.DisplayName = (string)oReader["Name"];
                    if (oReader["IsDefault"] != DBNull.Value)
                        oItem.IsDefault = Convert.ToBoolean(oReader["IsDefault"]);
                    // HardcodedType is stored as an integer and cast straight to
                    // OrderTypeHardcodedType. In C#, an integer with no named enum member still
                    // casts without error.
                    if (oReader["HardcodedType"] != DBNull.Value)
                        oItem.HardcodedType = (OrderTypeHardcodedType)Convert.ToInt32(oReader["HardcodedType"]);
                    if (oReader["SecuritySetting"] != DBNull.Value)
                        oItem.SecuritySetting = oReader["SecuritySetting"].ToString();
                    businessSegments.Add(oItem);
                }
            }
            return businessSegments;
        }


        /// <summary>
        /// Wraps the private GetOrderTypes in the retry helper. The list is not filtered, so every
        /// row the procedure returns is included.
        /// </summary>
        public override OrderTypeList GetOrderTypes()
        {
            OrderTypeList oList = m_oRetry.ExecuteWithRetry((conn) =>
            {
                return GetOrderTypes(conn);
            });
            return oList;
        }


        #endregion

        #region TaxCode Related methods

        /// <summary>
        /// Builds the tax codes available to a client today. Each tax code ID the query finds is
        /// loaded in full by GetTaxCodeBilling, tagged with the client's DisplayTaxCode flag and
        /// added to the list, and the list is then sorted with TaxCodeBillingComparer.
        /// </summary>
        public override TaxCodeBillingList GetTaxCodeBillingList(Guid ClientID)
        {
            TaxCodeBillingList oList = m_oRetry.ExecuteWithRetry((conn) =>
            {
                TaxCodeBillingList tcb = new TaxCodeBillingList();
                // Today's date as yyyy-MM-dd text, compared with the schedule StartDate and
                // EndDate so that a schedule counts only if today falls inside it, with both ends
                // inclusive.
                string sDate = System.DateTime.Today.ToString("yyyy-MM-dd");
                // A tax code qualifies when it is linked to the client, has Active = 1 and Deleted
                // = 0, and either has an undeleted schedule covering today or appears in
                // TaxCodeGroup2. The two outer joins yield one row per schedule and group pairing,
                // and DISTINCT folds these so each TaxCodeID and DisplayTaxCode pair appears once.
                // For example, a code with two current schedules and three group rows would
                // otherwise come back six times.
                string SQL = "SELECT DISTINCT TaxCode2.TaxCodeID, TaxCodeClient2.DisplayTaxCode "
                    + " FROM TaxCode2 INNER JOIN TaxCodeClient2 ON TaxCodeClient2.TaxCodeID = TaxCode2.TaxCodeID"
                    + " LEFT OUTER JOIN TaxCodeSchedule2 ON TaxCodeSchedule2.TaxCodeID = TaxCode2.TaxCodeID "
                    + " LEFT OUTER JOIN TaxCodeGroup2 ON TaxCodeGroup2.TaxCodeID = TaxCode2.TaxCodeID "
                    + " WHERE TaxCodeClient2.ClientID = '" + ClientID.ToString() + "' "
                    + " AND TaxCode2.Active = 1 AND TaxCode2.Deleted = 0 "
                    + " AND ((TaxCodeSchedule2.Deleted = 0 AND TaxCodeSchedule2.TaxCodeID = TaxCode2.TaxCodeID "
                    + " AND TaxCodeSchedule2.StartDate <= '" + sDate + "' AND TaxCodeSchedule2.EndDate >= '" + sDate + "')"
                    + " OR (TaxCodeGroup2.TaxCodeID = TaxCode2.TaxCodeID ))";

                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {
                    oCmd.CommandType = CommandType.Text;
                    oCmd.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            int iTaxCodeID = Convert.ToInt32(oReader["TaxCodeID"]);
                            bool bDisplayTaxCode;
                            // A DBNull DisplayTaxCode is treated as true, so the code is shown
                            // unless the client link explicitly says otherwise.
                            if (oReader["DisplayTaxCode"] == DBNull.Value)
                            {
                                bDisplayTaxCode = true;
                            }
                            else
                            {
                                bDisplayTaxCode = Convert.ToBoolean(oReader["DisplayTaxCode"]);
                            }

                            // Each row costs a further retry-wrapped call and query. The result is
                            // kept only when it is not null.
                            TaxCodeBilling taxCode = GetTaxCodeBilling(iTaxCodeID);
                            if (taxCode != null)
                            {
                                taxCode.DisplayTaxCode = bDisplayTaxCode;
                                tcb.Add(taxCode);
                            }
                        }
                    }
                }

                // Sorting happens once, after all rows are read, using whatever order
                // TaxCodeBillingComparer defines.
                TaxCodeBillingComparer myComparer = new TaxCodeBillingComparer();
                tcb.Sort(myComparer);
                return tcb;
            });
            return oList;
        }

        /// <summary>
        /// Loads one tax code through the GetTaxCodeBilling procedure and reads only the first row.
        /// If no row comes back, the freshly constructed TaxCodeBilling is returned with every
        /// property at its default rather than null.
        /// </summary>
        public override TaxCodeBilling GetTaxCodeBilling(int iTaxCodeID)
        {
           TaxCodeBilling oTaxCode = m_oRetry.ExecuteWithRetry((conn) =>
            {
                TaxCodeBilling oItem = new TaxCodeBilling();

                using (SqlCommand oCmd = new SqlCommand("dbo.GetTaxCodeBilling", conn))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.AddWithValue("@TaxCodeID", iTaxCodeID);
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            // TaxCodeID is unboxed directly to int, so that column must be a
                            // non-null int. The remaining fields are optional and skipped on
                            // DBNull, and Deleted is parsed from its text form into an int.
                            oItem.TaxCodeID = (int)oReader["TaxCodeID"];
                            if (oReader["Deleted"] != DBNull.Value)
                                oItem.Deleted = int.Parse(oReader["Deleted"].ToString());
                            if (oReader["Description"] != DBNull.Value)
                                oItem.Description = oReader["Description"].ToString();
                            if (oReader["Type"] != DBNull.Value)
                                oItem.Type = oReader["Type"].ToString();
                            if (oReader["BasisCode"] != DBNull.Value)
                                oItem.BasisCode = oReader["BasisCode"].ToString();
                            if (oReader["Code"] != DBNull.Value)
                                oItem.Code = oReader["Code"].ToString();
                            if (oReader["GroupCode"] != DBNull.Value)
                                oItem.GroupCode = Convert.ToBoolean(oReader["GroupCode"]);
                            if (oReader["Active"] != DBNull.Value)
                                oItem.Active = Convert.ToBoolean(oReader["Active"]);
                            if (oReader["MustTax"] != DBNull.Value)
                                oItem.MustTax = Convert.ToBoolean(oReader["MustTax"]);
                        }
                    }
                }
                return oItem;
            });
            return oTaxCode;
        }

        /// <summary>
        /// Convenience overload that looks up the schedules in force today.
        /// </summary>
        public override DataSet GetTaxCodeSchedule(int iTaxCodeID)
        {
            return GetTaxCodeSchedule(iTaxCodeID, System.DateTime.Today);
        }

        /// <summary>
        /// Returns the undeleted schedules of one tax code whose StartDate to EndDate range
        /// contains the effective date, with both ends included. The rows are ordered by StartDol
        /// and placed in a DataSet table named TaxCodeSchedule2.
        /// </summary>
        public override DataSet GetTaxCodeSchedule(int iTaxCodeID, DateTime EffectiveDate)
        {
            DataSet oResult = m_oRetry.ExecuteWithRetry((conn) =>
            {
                DataSet oDS;

                string SQL = "SELECT TaxCodeSchedule2.* "
               + "FROM TaxCodeSchedule2 "
               + "WHERE TaxCodeID = @TaxCodeID AND Deleted = 0 AND StartDate <= @EffectiveDate"
               + " AND EndDate >= @EffectiveDate "
               + "ORDER BY StartDol";

                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {
                    SqlParameter Taxid = new SqlParameter("@TaxCodeID", SqlDbType.Int);
                    Taxid.Value = iTaxCodeID;
                    oCmd.Parameters.Add(Taxid);

                    SqlParameter fromdate = new SqlParameter("@EffectiveDate", SqlDbType.DateTime);
                    // Formatting to yyyy-MM-dd and parsing back drops the time of day, so an
                    // EffectiveDate at 15:30 becomes midnight of that day. A schedule ending at
                    // that midnight therefore still matches, while one starting later that same
                    // day does not.
                    fromdate.Value = DateTime.ParseExact(EffectiveDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture);
                    oCmd.Parameters.Add(fromdate);

                    oCmd.CommandType = CommandType.Text;
                    SqlDataAdapter oDA = new SqlDataAdapter(oCmd);

                    oDS = new DataSet();
                    // Fill copies every matching row into the DataSet before the lambda returns,
                    // so the caller receives a disconnected copy of the data.
                    oDA.Fill(oDS, "TaxCodeSchedule2");
                }
                return oDS;
            });
            return oResult;
        }

        /// <summary>
        /// Returns every TaxCodeGroup2 row of one tax code, ordered by SeqNum, in a DataSet table
        /// named TaxCodeGroup2. The ID is written into the SQL text as a quoted literal.
        /// </summary>
        public override DataSet GetTaxCodeGroup(int iTaxCodeID)
        {
            DataSet oResult = m_oRetry.ExecuteWithRetry((conn) =>
            {

                DataSet oDS;

                string SQL = "SELECT TaxCodeGroup2.* "
                    + "FROM TaxCodeGroup2 "
                    + "WHERE TaxCodeID = '" + iTaxCodeID.ToString() + "' ORDER BY SeqNum";

                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {
                    oCmd.CommandType = CommandType.Text;
                    SqlDataAdapter oDA = new SqlDataAdapter(oCmd);

                    oDS = new DataSet();
                    oDA.Fill(oDS, "TaxCodeGroup2");
                }

                return oDS;
            });
            return oResult;
        }

        #endregion

        #region Windo/Store

        /// <summary>
        /// Reads the default window store ID of the user behind a sales rep. It returns 0 when the
        /// ID is Guid.Empty, in which case no query is sent. It also returns 0 when no SalesRep row
        /// matches, or when the join finds no user or a null WindowStoreDefaultID.
        /// </summary>
        public override int GetSalesRepWindowStore(Guid SalesRepID)
        {
            int iWindowStore = 0;
            if (SalesRepID == Guid.Empty)
            {
                return iWindowStore;
            }
            
            int? oResult = m_oRetry.ExecuteWithRetry((conn) =>
            {
                // The LEFT JOIN keeps the sales rep row even when it has no matching user, in
                // which case WindowStoreDefaultID comes back as DBNull.
                string SQL = "SELECT Users.WindowStoreDefaultID FROM SalesRep LEFT JOIN Users ON SalesRep.UserID = Users.UserID where SalesRep.SalesRepID = @SalesRepID";
                SqlParameter salesrepid = new SqlParameter("@SalesRepID", SqlDbType.UniqueIdentifier);
                salesrepid.Value = SalesRepID;

                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {

                    oCmd.Parameters.Add(salesrepid);
                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.Text;
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            if (oReader["WindowStoreDefaultID"] != DBNull.Value)
                            {
                                // The value is parsed from its text form into iWindowStore, the
                                // outer local captured by the lambda. When nothing is read, the 0
                                // set above is what the lambda returns.
                                iWindowStore = int.Parse(oReader["WindowStoreDefaultID"].ToString());
                            }
                        }
                        oReader.Close();
                        return iWindowStore;
                    }
                }
            });
            return oResult.Value;
        }

        #endregion

        #region Color Code

        /// <summary>
        /// Finds color codes by a type selector and an optional search on one column. CS1 and CS2
        /// each stand for a fixed pair of ColorType values, and any other value of up to two
        /// characters is matched as a single ColorType through a parameter.
        /// </summary>
        public override ColorCodeList GetColorCodes(string ColorCodeType, string Field, string SearchString)
        {
            ColorCodeList oColorCodes = m_oRetry.ExecuteWithRetry((conn) =>
            {
                ColorCodeList colorCodes = new ColorCodeList();
                List<SqlParameter> queryParams = new List<SqlParameter>();
                string Query;
                Query = "select ID, ColorCode, Description, ColorFlag, ColorType from ColorCodes where ";

                // Records whether a type condition follows the WHERE keyword, so the search
                // condition knows whether it needs a leading AND.
                bool ColorFound = false;


                // Upper-casing lets cs1 and CS1 select the same branch.
                switch (ColorCodeType.ToUpper())
                {
                    case "CS1":
                        //Product Range/ Security Color
                        Query = Query + " (ColorType = 'PR' OR ColorType = 'SC') ";
                        ColorFound = true;
                        break;
                    case "CS2":
                        //Exterior Color/ Secondary Exterior
                        Query = Query + " (ColorType = 'EW' OR ColorType = 'E2') ";
                        ColorFound = true;
                        break;
                    default:

                        // Only a code of two characters or fewer becomes a ColorType filter. For
                        // example, EW adds ColorType = @ColorType with the value EW, while a
                        // longer unknown code adds no type condition.
                        if (ColorCodeType.Length <= 2)
                        {
                            Query = Query + " (ColorType = @ColorType) ";
                            queryParams.Add(new SqlParameter("@ColorType", ColorCodeType));
                            ColorFound = true;
                        }
                        break;
                }

                // The search is skipped only when SearchString is exactly string.Empty. The
                // searched column is Field when it passes IsSafeColumnName, and ColorCode
                // otherwise.
                if (SearchString != string.Empty)
                {
                    if (ColorFound)
                        Query = Query + " and ";
                    if (Field != string.Empty && IsSafeColumnName(Field))
                        Query = Query + " " + Field + " ";
                    else
                        Query = Query + " ColorCode ";
                    // A * anywhere turns the match into LIKE, with every * rewritten to %. For
                    // example, RED* becomes LIKE 'RED%' and *BL* becomes '%BL%'. Without a *, the
                    // comparison is an exact =.
                    if (SearchString.Contains("*"))
                    {
                        SearchString = SearchString.Replace("*", "%");
                        Query = Query + " Like @SearchString";
                    }
                    else
                        Query = Query + " = @SearchString";
                    // The search value always travels as a parameter. Only the column name is
                    // placed in the SQL text, which is why the name is checked first.
                    queryParams.Add(new SqlParameter("@SearchString", SearchString));
                }
                using (SqlCommand oCmd = new SqlCommand(Query, conn))
                {

                    oCmd.CommandTimeout = CommandTimeOut;
                    oCmd.CommandType = CommandType.Text;
                    oCmd.Parameters.AddRange(queryParams.ToArray());
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {

                        // Only ID, ColorCode, Description and ColorType are copied onto each
                        // ColorCode, and DBNull columns keep their defaults.
                        while (oReader.Read())
                        {
                            ColorCode oItem = new ColorCode();
                            if (oReader["ID"] != DBNull.Value)
                                oItem.ID = int.Parse(oReader["ID"].ToString());
                            if (oReader["ColorCode"] != DBNull.Value)
                                oItem.Code = oReader["ColorCode"].ToString();
                            if (oReader["Description"] != DBNull.Value)
                                oItem.Description = oReader["Description"].ToString();
                            if (oReader["ColorType"] != DBNull.Value)
                                oItem.ColorType = oReader["ColorType"].ToString();

                            colorCodes.Add(oItem);
                        }
                    }
                }
                return colorCodes;
            });
            return oColorCodes;
        }

        /// <summary>
        /// Accepts a name only if it is non-empty and every character is a letter, digit,
        /// underscore or dot. For example, Description or ColorCodes.Description pass, while Code;
        /// or a name with a space fails, which makes GetColorCodes fall back to ColorCode.
        /// </summary>
        private static bool IsSafeColumnName(string name)
        {
            if (string.IsNullOrEmpty(name))
                return false;
            foreach (char ch in name)
            {
                if (!char.IsLetterOrDigit(ch) && ch != '_' && ch != '.')
                    return false;
            }
            return true;
        }

        #endregion


        #region Reason Code

        /// <summary>
        /// Selects reason codes using two kinds of filter. OnlyActive and AllowDeleted pick one of
        /// four base queries, and the four usage flags are OR'd together and joined to it, so a
        /// code qualifies if it allows any requested use. With no usage flag set, no usage
        /// condition is added, and results are always ordered by Code.
        /// </summary>
        public override ReasonCodeList GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry,
            bool OnService, bool AllowDeleted)
        {
            ReasonCodeList oList = m_oRetry.ExecuteWithRetry((conn) =>
            {
                ReasonCodeList reasonCodes = new ReasonCodeList();
                bool noWhere = false;
                string SQL = string.Empty;

                // OnlyActive adds IsActive = 1 and AllowDeleted false adds Deleted = 0. Only when
                // both filters are off does the query have no WHERE clause, which noWhere records
                // for the step below.
                if (OnlyActive && !AllowDeleted)
                {
                    SQL = "SELECT ReasonCodes.* FROM ReasonCodes WHERE IsActive = 1 AND Deleted = 0";
                }
                else if (OnlyActive)
                {
                    SQL = "SELECT ReasonCodes.* FROM ReasonCodes WHERE IsActive = 1";
                }
                else if (!AllowDeleted)
                {
                    SQL = "SELECT ReasonCodes.* FROM ReasonCodes WHERE Deleted = 0";
                }
                else
                {
                    SQL = "SELECT ReasonCodes.* FROM ReasonCodes";
                    noWhere = true;
                }

                // Each chosen flag appends its test followed by OR. For example, OnCreditMemo and
                // OnService give " AllowOnCreditMemo = 1 OR AllowOnService = 1 OR", and cutting
                // the last two characters removes the final OR.
                string sSQLCondition = string.Empty;
                if (OnCreditMemo)
                {
                    sSQLCondition += " AllowOnCreditMemo = 1 OR";
                }
                if (OnReturns)
                {
                    sSQLCondition += " AllowOnReturns = 1 OR";
                }
                if (OnOrderEntry)
                {
                    sSQLCondition += " AllowOnOrderEntry = 1 OR";
                }
                if (OnService)
                {
                    sSQLCondition += " AllowOnService = 1 OR";
                }
                if (sSQLCondition != string.Empty)
                {
                    // strip off the trailing OR
                    sSQLCondition = sSQLCondition.Substring(0, sSQLCondition.Length - 2);
                    // With OnlyActive true and AllowDeleted false, that example ends as WHERE
                    // IsActive = 1 AND Deleted = 0 AND ( AllowOnCreditMemo = 1 OR AllowOnService =
                    // 1 ). The parentheses keep the ORs inside the AND.
                    if (noWhere)
                    {
                        SQL = SQL + " WHERE " + sSQLCondition;
                    }
                    else
                    {
                        SQL = SQL + " AND (" + sSQLCondition + ")";
                    }
                }

                SQL = SQL + " ORDER BY Code ASC";

                // Unlike most readers in this class, this command sets no CommandTimeout, so the
                // SqlCommand default applies.
                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {
                    oCmd.CommandType = CommandType.Text;
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            ReasonCode oItem = new ReasonCode();
                            // ID is required. DBNull.ToString gives an empty string that int.Parse
                            // rejects, and there is no catch here, so the whole call fails.
                            oItem.ID = int.Parse(oReader["ID"].ToString());

                            if (oReader["Code"] != DBNull.Value)
                                oItem.Code = oReader["Code"].ToString();

                            if (oReader["Description"] != DBNull.Value)
                                oItem.Description = oReader["Description"].ToString();

                            if (oReader["StartDate"] != DBNull.Value)
                                oItem.StartDate = DateTime.Parse(oReader["StartDate"].ToString());

                            if (oReader["EndDate"] != DBNull.Value)
                                oItem.EndDate = DateTime.Parse(oReader["EndDate"].ToString());

                            // If the column is a bit, its text form is True or False, which
                            // Convert.ToBoolean accepts.
                            if (oReader["AllowOnCreditMemo"] != DBNull.Value)
                                oItem.AllowOnCreditMemo = Convert.ToBoolean(oReader["AllowOnCreditMemo"].ToString());

                            if (oReader["AllowOnReturns"] != DBNull.Value)
                                oItem.AllowOnReturns = Convert.ToBoolean(oReader["AllowOnReturns"].ToString());

                            if (oReader["AllowOnOrderEntry"] != DBNull.Value)
                                oItem.AllowOnOrderEntry = Convert.ToBoolean(oReader["AllowOnOrderEntry"].ToString());

                            if (oReader["AllowOnService"] != DBNull.Value)
                                oItem.AllowOnService = Convert.ToBoolean(oReader["AllowOnService"].ToString());

                            if (oReader["DiscountPct"] != DBNull.Value)
                                oItem.DiscountPct = double.Parse(oReader["DiscountPct"].ToString());

                            if (oReader["DiscountType"] != DBNull.Value)
                                oItem.DiscountType = oReader["DiscountType"].ToString();

                            if (oReader["MfgDateRequired"] != DBNull.Value)
                                oItem.MfgDateRequired = Convert.ToBoolean(oReader["MfgDateRequired"].ToString());

                            if (oReader["ReferenceRequired"] != DBNull.Value)
                                oItem.ReferenceRequired = Convert.ToBoolean(oReader["ReferenceRequired"].ToString());

                            if (oReader["GLCode"] != DBNull.Value)
                                oItem.GLCode = oReader["GLCode"].ToString();

                            // CommentRequired is parsed as an integer first, so its text must be
                            // numeric. Any nonzero number maps to true; for example, 1 gives true
                            // and 0 gives false.
                            if (oReader["CommentRequired"] != DBNull.Value)
                                oItem.CommentRequired = Convert.ToBoolean(int.Parse(oReader["CommentRequired"].ToString()));

                            if (oReader["IsActive"] != DBNull.Value)
                                oItem.IsActive = Convert.ToBoolean(oReader["IsActive"].ToString());

                            if (oReader["Deleted"] != DBNull.Value)
                                oItem.Deleted = Convert.ToBoolean(oReader["Deleted"].ToString());
                            reasonCodes.Add(oItem);
                        }
                    }
                }
                return reasonCodes;
            });
            return oList;
        }


        /// <summary>
        /// Replaces the stored reason codes with oRCL inside one transaction from the retry helper.
        /// The DeleteReasonCodes procedure runs first, then every item is inserted, then
        /// UpdateUserLastUpdateDateAllUsers runs. With an empty list, no rows are inserted after
        /// the delete procedure.
        /// </summary>
        public override void SaveReasonCodes(ReasonCodeList oRCL)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand oCmd = new SqlCommand("DeleteReasonCodes", conn, trans))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.ExecuteNonQuery();
                }

                // WHERE 1=0 returns no rows but gives the adapter the table's columns and, through
                // AddWithKey, its key. SqlCommandBuilder needs that key to generate the insert
                // command that Update uses.
                using (SqlCommand oCmd = new SqlCommand("SELECT * FROM reasoncodes WHERE 1=0", conn, trans))
                {
                    oCmd.CommandType = CommandType.Text;
                    SqlDataAdapter oDA = new SqlDataAdapter(oCmd);
                    oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    SqlCommandBuilder oCB = new SqlCommandBuilder(oDA);
                    oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    DataSet oDS = new DataSet();

                    oDA.Fill(oDS, "ReasonCodes");

                    foreach (ReasonCode reasoncode in oRCL)
                    {

                        // Each item becomes a row in the Added state, so Update turns every one
                        // into an INSERT carrying the item's own ID.
                        DataRow oDR = oDS.Tables[0].NewRow();
                        oDR["ID"] = reasoncode.ID;
                        oDR["Code"] = reasoncode.Code;
                        oDR["Description"] = reasoncode.Description;
                        // A StartDate or EndDate left at DateTime.MinValue is replaced by the
                        // current time.
                        if (reasoncode.StartDate == DateTime.MinValue)
                            oDR["StartDate"] = DateTime.Now;
                        else
                            oDR["StartDate"] = reasoncode.StartDate;
                        if (reasoncode.EndDate == DateTime.MinValue)
                            oDR["EndDate"] = DateTime.Now;
                        else
                            oDR["EndDate"] = reasoncode.EndDate;
                        oDR["AllowOnCreditMemo"] = reasoncode.AllowOnCreditMemo;
                        oDR["AllowOnReturns"] = reasoncode.AllowOnReturns;
                        oDR["AllowOnOrderEntry"] = reasoncode.AllowOnOrderEntry;
                        oDR["AllowOnService"] = reasoncode.AllowOnService;
                        oDR["DiscountPct"] = reasoncode.DiscountPct;
                        oDR["DiscountType"] = reasoncode.DiscountType;
                        oDR["MfgDateRequired"] = reasoncode.MfgDateRequired;
                        oDR["ReferenceRequired"] = reasoncode.ReferenceRequired;
                        // Both LastUpdated and FENMEROLastUpdate are stamped with the current time
                        // on every row.
                        oDR["LastUpdated"] = DateTime.Now;
                        oDR["GLCode"] = reasoncode.GLCode;
                        oDR["FENMEROLastUpdate"] = DateTime.Now;
                        oDR["CommentRequired"] = reasoncode.CommentRequired;
                        oDR["IsActive"] = reasoncode.IsActive;
                        oDR["Deleted"] = reasoncode.Deleted;
                        oDS.Tables[0].Rows.Add(oDR);
                    }
                    // update the adapter with the linked Data Table
                    oDA.Update(oDS, "ReasonCodes");
                }

                // Runs last, on the same connection and transaction as the delete and the inserts.
                using (SqlCommand oCmd = new SqlCommand("UpdateUserLastUpdateDateAllUsers", conn, trans))
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.ExecuteNonQuery();
                }
                return;
            });
            

        }

        /// <summary>
        /// Returns one more than the largest ReasonCodes ID, read inside a transaction from the
        /// retry helper. With a highest ID of 42 it returns 43. On an empty table, MAX gives NULL,
        /// iTemp stays 0 and the result is 1.
        /// </summary>
        public override int GetNextReasonCodeID()
        {
            int iID = m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int iTemp = 0;

                using (SqlCommand oCmd = new SqlCommand("SELECT MAX(id) FROM ReasonCodes", conn, trans))
                {
                    oCmd.CommandType = CommandType.Text;
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    { 
                        // MAX returns a single row, so the loop body runs once.
                        while (oReader.Read())
                        {
                            // There is no data in the table
                            if (oReader[0] != DBNull.Value)
                                iTemp = Convert.ToInt32(oReader[0]);
                        }
                    }
                }
                return iTemp + 1;
            });
            return iID;

        }

        #endregion

        #region Responsibility Code


        /// <summary>
        /// Reads every row of ResponsibilityCodes with no filter and no ORDER BY, so the list comes
        /// back in whatever order the server returns. ID is required, and the other columns are
        /// skipped on DBNull.
        /// </summary>
        public override ResponsibilityCodeList GetResponsibilityCodes()
        {
            ResponsibilityCodeList oList = m_oRetry.ExecuteWithRetry((conn) =>
            {
                ResponsibilityCodeList responsibilitycodes = new ResponsibilityCodeList();
                string SQL = "SELECT ResponsibilityCodes.* FROM ResponsibilityCodes";
                using (SqlCommand oCmd = new SqlCommand(SQL, conn))
                {
                    oCmd.CommandType = CommandType.Text;
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            ResponsibilityCode oItem = new ResponsibilityCode();
                            oItem.ID = int.Parse(oReader["ID"].ToString());

                            if (oReader["Code"] != DBNull.Value)
                                oItem.Code = oReader["Code"].ToString();

                            if (oReader["Description"] != DBNull.Value)
                                oItem.Description = oReader["Description"].ToString();

                            if (oReader["StartDate"] != DBNull.Value)
                                oItem.StartDate = DateTime.Parse(oReader["StartDate"].ToString());

                            if (oReader["EndDate"] != DBNull.Value)
                                oItem.EndDate = DateTime.Parse(oReader["EndDate"].ToString());

                            if (oReader["AllowOnOrderMgmt"] != DBNull.Value)
                                oItem.AllowOnOrderMgmt = Convert.ToBoolean(oReader["AllowOnOrderMgmt"].ToString());

                            responsibilitycodes.Add(oItem);
                        }
                    }
                }
                return responsibilitycodes;
            });
            return oList;
        }

        #endregion

        #region Quote Search History

        /// <summary>
        /// Single-type overload that wraps eType in a one-element list and defers to the overload
        /// that takes a list of ChildQuoteTypes, which builds the DataSet.
        /// </summary>
        public override DataSet SumOfLineItems(Guid oQuoteID, ChildQuoteTypes eType)
        {
            List<ChildQuoteTypes> childTypess = new List<ChildQuoteTypes>(1);
            childTypess.Add(eType);
            return SumOfLineItems(oQuoteID, childTypess);
        }

        #endregion
    }

}//EOF namespace
