/*
 * Static ADO.NET helpers that read and write quote, line-item, drawing-hash, user, presentation,
 * branding, synchronization and report rows over a SqlConnection the caller has already opened.
 * Each method builds its own SqlCommand, runs one stored procedure or inline query, and maps the
 * result rows into library objects or simple values. Methods that take a SqlTransaction enlist
 * their commands in it, so the caller can group several of them into one unit of work. The only
 * state kept across calls is two lock objects, which guard the translation load and the report
 * cache; the cached data itself lives in TranslationHelper and ReportingCache. The drawing-hash
 * methods work as a group: EnsureUnitDrawingHashEntryExists decides between inserting a row and
 * refreshing its date, using the smaller hash methods.
 */
#region Using

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.WCF;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Holds no per-instance state; every method works only on the connection, transaction and
    /// arguments it is given, apart from the two lock fields and the caches they guard.
    /// </summary>
    public static class RemoteDataAccessSQLStatic
    {
        #region Drawing hash interfaces

        /// <summary>
        /// Reports whether the drawing-hash procedure returns any row for this hash and check
        /// value. ExecuteScalar gives null only when the result set is empty, so a row whose first
        /// column is NULL still counts as existing.
        /// </summary>
        public static bool UnitDrawingHashExists(string hashCode, int checkDigit, SqlConnection pplusConn, int CommandTimeOut, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("UnitDrawingHashExists", pplusConn, trans);
            cmd.CommandTimeout = CommandTimeOut;
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@CheckSum", checkDigit);
            // The hash is sent as fixed-length Char rather than the NVarChar that AddWithValue
            // would infer from a string; the other hash methods set it up the same way.
            SqlParameter hashParam = new SqlParameter("@HashCode", hashCode);
            hashParam.SqlDbType = SqlDbType.Char;
            cmd.Parameters.Add(hashParam);
            return cmd.ExecuteScalar() != null;
        }

        /// <summary>
        /// Runs the procedure that updates the stored date for an existing hash row. It returns
        /// nothing and does not check whether any row matched.
        /// </summary>
        internal static void UpdateUnitDrawingHashDate(string hashCode, int checkDigit, SqlConnection pplusConn, int CommandTimeOut, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("UpdateUnitDrawingHashDate", pplusConn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = CommandTimeOut;

                cmd.Parameters.AddWithValue("@CheckSum", checkDigit);
                SqlParameter hashParam = new SqlParameter("@HashCode", hashCode);
                hashParam.SqlDbType = SqlDbType.Char;
                cmd.Parameters.Add(hashParam);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Inserts a compressed drawing under its hash and check value, and also passes the
        /// previous hash and check value to the insert procedure.
        /// </summary>
        public static void AddUnitDrawingHash(string hashCode, int checkDigit, byte[] data, SqlConnection pplusConn, int CommandTimeOut, string oldHashCode, int oldCheckSum, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("InsertUnitDrawingHash", pplusConn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;
                SqlParameter hashParam = new SqlParameter("@HashCode", hashCode);
                hashParam.SqlDbType = SqlDbType.Char;
                cmd.Parameters.Add(hashParam);
                cmd.Parameters.AddWithValue("@CheckSum", checkDigit);
                cmd.Parameters.AddWithValue("@UnitDrawingComp", data);
                // A null old hash is sent as an empty string, so the procedure receives a Char
                // value instead of a missing parameter.
                SqlParameter oldHashParam = new SqlParameter("OldHashCode", (oldHashCode ?? string.Empty));
                oldHashParam.SqlDbType = SqlDbType.Char;
                cmd.Parameters.Add(oldHashParam);
                cmd.Parameters.AddWithValue("@OldCheckSum", oldCheckSum);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Makes sure a drawing-hash row exists, touching the database as little as possible.
        /// Trace: with hash "H" and no drawing bytes, only the date is updated; with bytes and no
        /// stored "H", the drawing is inserted; with bytes and "H" already stored, only the date is
        /// updated and the bytes are not sent.
        /// </summary>
        internal static void EnsureUnitDrawingHashEntryExists(string HashCode, int CheckDigit, byte[] DrawingData, SqlConnection pplusConn, int CommandTimeOut, string oldHashCode, int oldCheckSum, SqlTransaction trans)
        {

            // A null or empty hash means there is no drawing to record, so nothing is run.
            if (string.IsNullOrEmpty(HashCode)) return;

            // Without drawing bytes an insert is not possible, so the method only refreshes the
            // date, even if the row may not exist.
            if (DrawingData == null || DrawingData.Length == 0)
            {
                UpdateUnitDrawingHashDate(HashCode, CheckDigit, pplusConn, CommandTimeOut, trans);
                return;
            }


            // The existence check and the insert run on the same transaction, so the caller's
            // transaction decides what other sessions can see between the two steps.
            if (!UnitDrawingHashExists(HashCode, CheckDigit, pplusConn, CommandTimeOut, trans))
            {
                AddUnitDrawingHash(HashCode, CheckDigit, DrawingData, pplusConn, CommandTimeOut, oldHashCode, oldCheckSum, trans);
                return;
            }

            // Reached only when the row already exists. The stored drawing is left as it is and
            // only its date changes.
            UpdateUnitDrawingHashDate(HashCode, CheckDigit, pplusConn, CommandTimeOut, trans);
        }

        /// <summary>
        /// Loads the compressed drawing bytes for a hash through the shared LoadHashData reader. It
        /// returns null when there is no row or the value is NULL.
        /// </summary>
        public static byte[] LoadUnitDrawingHash(string hashCode, int checkDigit, SqlConnection pplusConn, int CommandTimeOut)
        {
            return LoadHashData("LoadUnitDrawingHash", hashCode, checkDigit, pplusConn, CommandTimeOut);
        }

        private static byte[] LoadHashData(string StoredProcedure, string hashCode, int checkDigit, SqlConnection pplusConn, int CommandTimeOut)
        {
            SqlCommand cmd = new SqlCommand(StoredProcedure, pplusConn);
            cmd.CommandTimeout = CommandTimeOut;
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.Parameters.AddWithValue("@CheckDigit", checkDigit);
            SqlParameter hashParam = new SqlParameter("@HashCode", hashCode);
            hashParam.SqlDbType = SqlDbType.Char;
            cmd.Parameters.Add(hashParam);

            // ExecuteScalar reads only the first column of the first row; any further rows or
            // columns are ignored.
            object temp = cmd.ExecuteScalar();

            // Both no row (null) and a NULL column (DBNull) map to a null return. Any other value
            // is cast directly, so a column that is not binary throws InvalidCastException.
            if (temp != null && temp != DBNull.Value)
            {
                return (byte[])temp;
            }

            return null;
        }
        #endregion

        #region Client Groupings

        /// <summary>
        /// Finds the quote that owns a line-item master by joining the two tables. It returns
        /// Guid.Empty when the master ID matches no row.
        /// </summary>
        public static Guid GetQuoteIDFromLineItemMaster(SqlConnection Connection, int CommandTimeout,
            Guid LineItemMasterID)
        {
            // Guid.Empty is the not-found value that callers see when Reader.Read finds no row.
            Guid QuoteID = Guid.Empty;

            // Create a database command
            using (SqlCommand Command = new SqlCommand("Select top 1 Quotes.QuoteID from Quotes inner join lineitemmaster on lineitemmaster.quoteid = quotes.quoteid where lineitemmaster.lineitemmasterid = @LineItemMasterID", Connection))
            {
                Command.CommandType = CommandType.Text;
                Command.CommandTimeout = CommandTimeout;

                // Now add the LineItemMasterID parameter
                SqlParameter LineItemMasterIDParam = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                LineItemMasterIDParam.Value = LineItemMasterID;
                Command.Parameters.Add(LineItemMasterIDParam);

                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    if (Reader.Read())
                    {
                        QuoteID = Reader.GetGuid(0);
                    }
                }
            }
            return QuoteID;
        }

        /// <summary>
        /// Reads a quote's status code through a stored procedure and casts the integer to
        /// QuoteStatus. The cast does no range check, so an integer outside the enum passes through
        /// as-is.
        /// </summary>
        public static ZALDETIA.CommonLibrary.Quotation.QuoteStatus GetQuoteStatus(SqlConnection Connection, int CommandTimeout, Guid QuoteID)
        {
            // default(QuoteStatus) is the enum member with value zero. It is returned when there
            // is no row or the status column is NULL.
            ZALDETIA.CommonLibrary.Quotation.QuoteStatus retVal = default(ZALDETIA.CommonLibrary.Quotation.QuoteStatus);

            using (SqlCommand Command = new SqlCommand("dbo.GetQuoteStatus", Connection))
            {
                Command.CommandType = CommandType.StoredProcedure;
                Command.CommandTimeout = CommandTimeout;

                Command.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    // Only the first column of the first row is used; GetInt32 requires that
                    // column to be an int.
                    if (Reader.Read() && !Reader.IsDBNull(0))
                    {
                        retVal = (ZALDETIA.CommonLibrary.Quotation.QuoteStatus)Reader.GetInt32(0);
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Appends every grouping for the client to the caller's list. The list is not cleared
        /// first, so calling it twice with the same list adds the rows twice.
        /// </summary>
        public static void GetClientGroupingsForClient(SqlConnection connection, Guid clientID, ZALDETIA.CommonLibrary.ClientGroupingList output, SqlTransaction transaction = null)
        {
            using (SqlCommand cmd = new SqlCommand("dbo.GetClientGroupingsForClient", connection))
            {
                // The transaction is attached only when one is given. Otherwise the command runs
                // outside any transaction.
                if (transaction != null) cmd.Transaction = transaction;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ClientID", clientID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        object temp;
                        ZALDETIA.CommonLibrary.ClientGrouping grouping = new ZALDETIA.CommonLibrary.ClientGrouping();
                        // ID and backend name are cast directly, so a NULL in either column throws
                        // InvalidCastException. The three optional string columns are left at
                        // their default when NULL.
                        grouping.ClientGroupingID = (Guid)reader["ClientGroupingID"];
                        grouping.GroupBackendName = (string)reader["GroupBackendName"];

                        temp = reader["GroupType"];
                        if (temp != DBNull.Value) grouping.GroupType = (string)temp;

                        temp = reader["IntegrationID"];
                        if (temp != DBNull.Value) grouping.IntegrationID = (string)temp;

                        temp = reader["IntegrationID2"];
                        if (temp != DBNull.Value) grouping.IntegrationID2 = (string)temp;

                        output.Add(grouping);
                    }
                }
            }
        }
        #endregion

        #region Line Item Master

        /// <summary>
        /// Builds the line-item tree for a master in two forms: the returned LineItemIDList of
        /// nested nodes, and the ref list flattened breadth-first at the top level. Trace: top
        /// items A, B with A's children A1, A2 and A1's child A1a give the flat list A, B, A1, A2,
        /// A1a.
        /// </summary>
        public static ZALDETIA.CommonLibrary.Quotation.LineItemIDList GetLineItemIDListForUnitConfigConversion(SqlConnection Connection,
            int CommandTimeout, Guid LIMasterID, ref List<Guid> LineItemIDList)
        {

            ZALDETIA.CommonLibrary.Quotation.LineItemIDList lineItemIDRet = new ZALDETIA.CommonLibrary.Quotation.LineItemIDList();

            // The ref argument is replaced by a new list, not appended to, so whatever the caller
            // passed in is discarded.
            LineItemIDList = new List<Guid>();

            String Query = "SELECT LineItemID " +
                "FROM LineItems " +
                "WHERE LineItemMasterID = @LineItemMasterID " +
                "AND ParentLineItemID IS NULL " +
                "ORDER BY LineItemOrder";

            SqlCommand Command = new SqlCommand(Query, Connection);
            Command.CommandTimeout = CommandTimeout;

            // Now set the Parameter we have added
            SqlParameter LineItemMasterIDParam = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
            LineItemMasterIDParam.Value = LIMasterID;
            Command.Parameters.Add(LineItemMasterIDParam);

            // The top-level reader is fully closed before any child query runs. This matters
            // because a connection without multiple active result sets allows only one open reader
            // at a time.
            using (SqlDataReader Reader = Command.ExecuteReader())
            {
                // Loop through the results
                while (Reader.Read())
                {
                    Guid id = (Guid)Reader["LineItemID"];
                    LineItemIDList.Add(id);
                    ZALDETIA.CommonLibrary.Quotation.LineItemID liid = new ZALDETIA.CommonLibrary.Quotation.LineItemID();
                    liid.ParentLineItemID = id;
                    lineItemIDRet.Add(liid);
                }
            }

            // Each top-level node is expanded only after all top-level IDs have been read and the
            // reader is closed.
            foreach (ZALDETIA.CommonLibrary.Quotation.LineItemID id in lineItemIDRet)
            {
                GetChildLineItemIDsForUnitConfigConversion(Connection, CommandTimeout, id, LineItemIDList);
            }
            return lineItemIDRet;
        }

        /// <summary>
        /// Adds the direct children of ParentLI in LineItemOrder to both the node's ChildIDs and
        /// the flat list, then recurses into each child. The node's ParentLineItemID property holds
        /// the node's own line-item ID here.
        /// </summary>
        private static void GetChildLineItemIDsForUnitConfigConversion(SqlConnection Connection, int CommandTimeout, ZALDETIA.CommonLibrary.Quotation.LineItemID ParentLI, List<Guid> LineItemIDs)
        {
            Guid id;
            String Query = "SELECT LineItemID " +
                "FROM LineItems " +
                "WHERE ParentLineItemID = @ParentLineItemID " +
                "ORDER BY LineItemOrder";

            SqlCommand Command = new SqlCommand(Query, Connection);
            Command.CommandTimeout = CommandTimeout;

            // Now set the Parameter we have added
            SqlParameter LineItemMasterIDParam = new SqlParameter("@ParentLineItemID", SqlDbType.UniqueIdentifier);
            LineItemMasterIDParam.Value = ParentLI.ParentLineItemID;
            Command.Parameters.Add(LineItemMasterIDParam);
            using (SqlDataReader Reader = Command.ExecuteReader())
            {
                // Loop through the results
                while (Reader.Read())
                {
                    id = (Guid)Reader["LineItemID"];
                    LineItemIDs.Add(id);
                    ZALDETIA.CommonLibrary.Quotation.LineItemID liid = new ZALDETIA.CommonLibrary.Quotation.LineItemID();
                    liid.ParentLineItemID = id;
                    ParentLI.ChildIDs.Add(liid);
                }
            }

            // Recursion starts only after this level's reader is disposed, for the same
            // single-open-reader reason as the top-level method.
            foreach (ZALDETIA.CommonLibrary.Quotation.LineItemID liid in ParentLI.ChildIDs)
            {
                GetChildLineItemIDsForUnitConfigConversion(Connection, CommandTimeout, liid, LineItemIDs);
            }
        }

        /// <summary>
        /// Returns every line item under the master, top-level and nested alike, with no ORDER BY,
        /// so the order is whatever the server returns. An unknown master gives an empty list.
        /// </summary>
        public static List<Guid> GetLineItemIDsFromLineItemMasterID(SqlConnection Connection, int CommandTimeout, Guid LineItemMasterID, SqlTransaction trans = null)
        {
            List<Guid> retVal = new List<Guid>();

            using (SqlCommand Command = new SqlCommand("SELECT LineItemID FROM LineItems WHERE LineItemMasterID = @LineItemMasterID", Connection, trans))
            {
                Command.CommandTimeout = CommandTimeout;
                Command.CommandType = CommandType.Text;

                SqlParameter LineItemMasterIDParam = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                LineItemMasterIDParam.Value = LineItemMasterID;
                Command.Parameters.Add(LineItemMasterIDParam);

                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    while (Reader.Read())
                    {
                        retVal.Add((Guid)Reader["LineItemID"]);
                    }
                }
            }

            return retVal;
        }
        #endregion

        #region Line Item
        /// <summary>
        /// Reads a line item's compressed BOM column and returns the string from Zip.UnZipData. It
        /// returns an empty string when there is no such row or the column is NULL.
        /// </summary>
        public static string GetBomXML(SqlConnection Connection, int CommandTimeout, Guid lineItemID)
        {
            string retVal = "";

            using (SqlCommand Command = new SqlCommand("SELECT BOMXmlComp FROM LineItems WHERE LineItemID = @LineItemID", Connection))
            {
                Command.CommandTimeout = CommandTimeout;

                SqlParameter LineItemIDParam = new SqlParameter("@LineItemID", SqlDbType.UniqueIdentifier);
                LineItemIDParam.Value = lineItemID;
                Command.Parameters.Add(LineItemIDParam);

                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    if (Reader.Read() && !Reader.IsDBNull(0))
                    {
                        retVal = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])Reader.GetValue(0));
                    }
                }
            }
            return retVal;
        }
        #endregion

        #region QUser
        /// <summary>
        /// Returns the EULA version stored for the user, or 0 when the user row is missing or the
        /// column is NULL.
        /// </summary>
        public static Int32 GetEULAAcceptedVersion(SqlConnection Connection, Guid CurrentUserID)
        {
            Int32 ret = 0;

            // Create a new Database Command
            using (SqlCommand Command = new SqlCommand("SELECT EULAVersion FROM Users WHERE userid = @UserID", Connection))
            {
                Command.CommandType = CommandType.Text;
                // The user ID is sent as its string form, so SQL Server converts it when comparing
                // against userid.
                Command.Parameters.AddWithValue("@UserID", CurrentUserID.ToString());

                // Create a Data Reader
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    // Read the Record
                    if (Reader.Read())
                    {
                        // Populate the User
                        if (Reader["EULAVersion"] != DBNull.Value)
                        {
                            // Convert.ToInt32 accepts any numeric column type, so the column is
                            // not required to be exactly int.
                            ret = Convert.ToInt32(Reader["EULAVersion"]);
                        }
                    }
                }

            }
            return ret;
        }

        /// <summary>
        /// Writes the accepted EULA version for the user. A user ID that matches no row updates
        /// nothing and raises no error.
        /// </summary>
        public static void UpdateEULAAcceptance(SqlConnection Connection, Guid CurrentUserID, Int32 AcceptedVersion)
        {
            using (SqlCommand Command = new SqlCommand("UPDATE Users SET EULAVersion = @EULAVersion WHERE userid = @UserID", Connection))
            {
                Command.CommandType = CommandType.Text;
                Command.Parameters.AddWithValue("@EULAVersion", AcceptedVersion);
                Command.Parameters.AddWithValue("@UserID", CurrentUserID.ToString());

                // Execute the command
                Command.ExecuteNonQuery();
            }
        }
        #endregion

        #region Translation Data

        /// <summary>
        /// Shared by every caller of GetDiscountTranslationData, so only one thread runs the
        /// translation query at a time.
        /// </summary>
        private static System.Object m_TranslationLock = new System.Object();

        /// <summary>
        /// Loads discount-name translations into TranslationHelper once the helper reports none
        /// loaded. Each row pairs a locale ID with the base discount name and its translated name.
        /// </summary>
        public static void GetDiscountTranslationData(SqlConnection conn)
        {
            if (TranslationHelper.HasDiscountsTranslations()) return;

            // Threads that pass the check above at the same time queue here and then each run the
            // query in turn.
            lock (m_TranslationLock)
            {
                StringBuilder sb = new StringBuilder();
                // The join to Discounts supplies the untranslated name that serves as the lookup
                // key next to each translation.
                sb.AppendLine("SELECT LCID, D.DiscountName as DiscountName, DT.DiscountName as TranslatedName, DT.Description FROM DiscountsTranslations DT");
                sb.AppendLine("INNER JOIN Discounts D ON D.DiscountID = DT.DiscountID");

                SqlCommand cmd = new SqlCommand(sb.ToString(), conn);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        string untranslated = string.Empty;
                        string translation = string.Empty;
                        string description = string.Empty;

                        // The direct cast requires LCID to be read as int; NULL or another numeric
                        // type throws InvalidCastException.
                        int lcid = (int)reader["LCID"];
                        if (reader["DiscountName"] != System.DBNull.Value) untranslated = (string)reader["DiscountName"];
                        if (reader["TranslatedName"] != System.DBNull.Value) translation = (string)reader["TranslatedName"];
                        if (reader["Description"] != System.DBNull.Value) description = (string)reader["Description"];

                        TranslationHelper.AddDiscountsTranslation(lcid, untranslated, translation);
                    }
                }
            }
        }


        #endregion

        #region Presentations

        /// <summary>
        /// Gathers presentations visible to the user in three passes. First come those linked to
        /// the user or client, or flagged for all users and all clients. Then come the group's
        /// presentations not already present, then the group IDs for each one. The list is sorted
        /// by file name and then newest first.
        /// </summary>
        public static List<WBCPresentation> GetPresentations(SqlConnection Connection, int TimeOutSeconds, Guid UserID, Guid GroupID, Guid ClientID)
        {
            List<WBCPresentation> list = new List<WBCPresentation>();

            const string spGetGroupPresentationFiles = "GetGroupPresentationFiles";
            const string spGetGroupsForPresentationFile = "GetGroupsForPresentationFile";

            // Get the presentations
            using (SqlCommand cmd = new SqlCommand("SELECT PF.*, U2P.UserID, C2P.ClientID\r\n                                FROM PresentationFiles PF\r\n                                LEFT OUTER JOIN UsersToPresentations U2P ON PF.ID = U2P.PresentationID \r\n                                LEFT OUTER JOIN ClientsToPresentations C2P ON PF.ID = C2P.PresentationID\r\n                                WHERE U2P.UserID = @UserID OR C2P.ClientID = @ClientID OR (PF.AllUsers = 1 AND PF.AllClients = 1)", Connection))
            {
                // The same timeout applies to each of the three kinds of query below. One group
                // lookup runs per presentation, so the total time grows with the list.
                cmd.CommandTimeout = TimeOutSeconds;
                cmd.Parameters.AddWithValue("@UserID", UserID);
                cmd.Parameters.AddWithValue("@ClientID", ClientID);
                // Create a Reader
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    // Read the Records
                    while (reader.Read())
                    {
                        // Create the presentation object
                        WBCPresentation pres = new WBCPresentation();
                        // This first pass adds every joined row without checking for duplicates. A
                        // presentation that matches through more than one link row appears once
                        // per row.
                        pres.ID = new Guid(reader["ID"].ToString());
                        // UserID is NULL when the row matched only through the client link or the
                        // all-users flag; the property is then left unset.
                        if (reader["UserID"] != DBNull.Value)
                            pres.UserID = new Guid(reader["UserID"].ToString());
                        pres.FileName = reader["FileName"].ToString();
                        pres.Description = reader["Description"].ToString();
                        pres.FileExtension =
                            (TabletPresentationFileExtensionType)Convert.ToInt32(reader["FileExtension"].ToString());
                        pres.Date = Convert.ToDateTime(reader["Date"].ToString());

                        // Add it to the list
                        list.Add(pres);
                    }
                }
            }

            // Get presentations by group
            using (SqlCommand cmd = new SqlCommand(spGetGroupPresentationFiles, Connection))
            {
                // This pass reads UserID without a NULL check. A NULL value becomes an empty
                // string through ToString, and new Guid then throws FormatException.
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = TimeOutSeconds;
                cmd.Parameters.AddWithValue("@GroupID", GroupID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    // Read the Records
                    while (reader.Read())
                    {
                        // Create the presentation object
                        WBCPresentation pres = new WBCPresentation();
                        pres.ID = new Guid(reader["ID"].ToString());
                        pres.UserID = new Guid(reader["UserID"].ToString());
                        pres.FileName = reader["FileName"].ToString();
                        pres.Description = reader["Description"].ToString();
                        pres.FileExtension =
                            (TabletPresentationFileExtensionType)Convert.ToInt32(reader["FileExtension"].ToString());
                        pres.Date = Convert.ToDateTime(reader["Date"].ToString());

                        // Add it to the list - unless it already exists
                        if (!list.Exists((o) => { return o.FileName == pres.FileName; }) &&
                            !list.Exists((o) => { return o.ID == pres.ID; })
                        )
                        {
                            // Reached only when no entry already in the list has the same FileName
                            // or the same ID. Either match alone is enough to skip the row.
                            list.Add(pres);
                        }
                    }
                }
            }

            // Get groups for each presentation
            foreach (WBCPresentation pres in list)
            {
                // Each presentation's Groups list is replaced, so it holds exactly the rows
                // returned for its ID.
                pres.Groups = new List<Guid>();
                using (SqlCommand cmd = new SqlCommand(spGetGroupsForPresentationFile, Connection))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = TimeOutSeconds;
                    cmd.Parameters.AddWithValue("@PresentationFileID", pres.ID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            Guid g = new Guid(reader["GroupID"].ToString());
                            pres.Groups.Add(g);
                        }
                    }
                }
            }

            // Sorting happens after the group lists are filled, so it reorders the complete
            // objects.
            list.Sort(new WBCPresentationComparer());

            return list;
        }

        /// <summary>
        /// Orders presentations by FileName ascending with string.CompareTo, which is
        /// culture-sensitive, and then by Date descending.
        /// </summary>
        private class WBCPresentationComparer : IComparer<WBCPresentation>
        {
            public int Compare(WBCPresentation x, WBCPresentation y)
            {
                int diff = x.FileName.CompareTo(y.FileName);
                // The arguments are swapped (y before x), so of two entries with the same name the
                // one with the later Date sorts first.
                if (diff == 0) diff = DateTime.Compare(y.Date, x.Date);

                return diff;
            }
        }
        #endregion


        /// <summary>
        /// Returns the user's default client ID, or Guid.Empty when the user row is missing or the
        /// column is NULL.
        /// </summary>
        public static Guid GetDefaultClientForUser(Guid UserID, SqlConnection FENMEROConnection, int TimeOutSeconds)
        {
            Guid ret = Guid.Empty;
            string query = "SELECT ClientDefaultID FROM Users WHERE userid = @User_ID ";

            // Create a new Database Command
            using (SqlCommand Command = new SqlCommand(query, FENMEROConnection))
            {
                Command.Parameters.AddWithValue("@User_ID", UserID);

                // Create a Data Reader
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    if (Reader.Read() && Reader["ClientDefaultID"] != DBNull.Value)
                    {
                        ret = (Guid)Reader["ClientDefaultID"];
                    }
                }
            }

            return ret;
        }





        /// <summary>
        /// Chooses the branding colors and logos for the user, from among configurations tied to
        /// the user, to the user's default client, or to all users and clients. Fields stay at
        /// their defaults if no row's branding level falls below BrandingLevel.Default.
        /// </summary>
        public static UpdateUserUIConfigParams GetUIConfigurationInfo(SqlConnection Connection, int TimeOutSeconds, Guid UserID)
        {
            // If the user has no default client, Guid.Empty is sent as @ClientID, so normally only
            // user links and all-users rows match.
            Guid ClientID = GetDefaultClientForUser(UserID, Connection, TimeOutSeconds);
            BrandingLevel brandingLevel = BrandingLevel.Default;

            UpdateUserUIConfigParams retVal = new UpdateUserUIConfigParams();

            // Like the presentations query, this one uses AND between AllUsers and AllClients, so
            // only a row flagged for both audiences is returned to every user.
            string getConfigQuery =
                "SELECT titlebarcolor, activebuttoncolor, titlebarlogo, watermarklogo, U2B.UserID, C2B.ClientID\r\n                                FROM UIConfiguration UIC\r\n                                LEFT OUTER JOIN UsersToUIConfiguration U2B ON UIC.UIConfigurationID = U2B.UIConfigurationID \r\n                                LEFT OUTER JOIN ClientsToUIConfiguration C2B ON UIC.UIConfigurationID = C2B.UIConfigurationID\r\n                                WHERE U2B.UserID = @UserID OR C2B.ClientID = @ClientID OR (UIC.AllUsers = 1 AND UIC.AllClients = 1)\r\n                                ORDER BY UIC.AllClients, UIC.AllUsers";

            using (SqlCommand Command = new SqlCommand(getConfigQuery, Connection))
            {
                // Now add the UserID parameter
                Command.Parameters.AddWithValue("@UserID", UserID);
                Command.Parameters.AddWithValue("@ClientID", ClientID);
                Command.CommandTimeout = TimeOutSeconds;

                // Create a data reader
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    // read the rows
                    while (Reader.Read())
                    {
                        Guid? tempGuid = null;
                        if (Reader["ClientID"] != DBNull.Value) tempGuid = (Guid)Reader["ClientID"];

                        Guid? userGuid = null;
                        if (Reader["UserID"] != DBNull.Value) userGuid = (Guid)Reader["UserID"];

                        // The level is derived only from which link columns are non-NULL on the
                        // row: the user link, the client link, or neither.
                        BrandingLevel tempBrandingLevel = UpdateUserUIConfigParams.GetBrandingLevelFromDBRowClientAndUser(userGuid, tempGuid);

                        // A row wins only with a strictly lower level than the best so far. When
                        // two rows give the same level, the one read first keeps its values, so
                        // the ORDER BY decides ties.
                        if (tempBrandingLevel < brandingLevel)
                        {
                            brandingLevel = tempBrandingLevel;

                            retVal.titlebarcolor = Reader["titlebarcolor"].ToString();
                            retVal.activebuttoncolor = Reader["activebuttoncolor"].ToString();
                            retVal.titlebarlogo = Reader["titlebarlogo"].ToString();
                            retVal.watermarklogo = Reader["watermarklogo"].ToString();
                        }
                    }
                }
                // The return sits inside the using block; the command and reader are still
                // disposed on the way out.
                return retVal;
            }
        }

        /// <summary>
        /// Reads every lead-time code row; each LeadTimeCode fills itself from the reader's current
        /// row through FillDataFromReader.
        /// </summary>
        public static ZALDETIA.CommonLibrary.LeadTimeCodeList GetLeadTimeCodes(
            SqlConnection FENMEROConnection)
        {
            ZALDETIA.CommonLibrary.LeadTimeCodeList retList = new ZALDETIA.CommonLibrary.LeadTimeCodeList();

            string query = "SELECT * FROM LeadTimeCodes";

            // Create a new Database Command
            using (SqlCommand Command = new SqlCommand(query, FENMEROConnection))
            {
                // Create a Data Reader
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    while (Reader.Read())
                    {
                        ZALDETIA.CommonLibrary.LeadTimeCode ltc = new ZALDETIA.CommonLibrary.LeadTimeCode();
                        ltc.FillDataFromReader(Reader);
                        retList.Add(ltc);
                    }
                }
            }
            return retList;
        }


        #region Synchronization

        /// <summary>
        /// Returns one entry per synchronization-table row, holding its type and its last-modified
        /// time.
        /// </summary>
        public static ZALDETIA.CommonLibrary.TableSynchronizationCollection GetTableSynchronizationData(
            SqlConnection FENMEROConnection)
        {
            ZALDETIA.CommonLibrary.TableSynchronizationCollection retVal = new ZALDETIA.CommonLibrary.TableSynchronizationCollection();

            string query = "SELECT * FROM LocalSynchronizationTables";

            // Create a new Database Command
            using (SqlCommand Command = new SqlCommand(query, FENMEROConnection))
            {
                // Create a Data Reader
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    while (Reader.Read())
                    {
                        ZALDETIA.CommonLibrary.SynchronizationTable sTable = new ZALDETIA.CommonLibrary.SynchronizationTable();
                        // Convert.ToInt32 accepts any numeric TypeID, and the enum cast does no
                        // range check.
                        sTable.TableType = (WeltaRia.WebCommon.LocalSynchronizationTableType)Convert.ToInt32(Reader["TypeID"]);
                        sTable.LastModified = Convert.ToDateTime(Reader["LastModified"]);
                        retVal.Add(sTable);
                    }
                }
            }
            return retVal;
        }
        #endregion

        #region Update PK

        /// <summary>
        /// Builds a result per line-item master for the quote. Each row's compressed serialized
        /// result is decompressed and then loaded into a new UpdatePKResult.
        /// </summary>
        public static ZALDETIA.UpdatePKBusinessLogic.UpdatePKResultDictionary GetUpdatePKResultsForQuote(Guid quoteID, SqlConnection oConn)
        {
            ZALDETIA.UpdatePKBusinessLogic.UpdatePKResultDictionary retval = new ZALDETIA.UpdatePKBusinessLogic.UpdatePKResultDictionary();

            // Setup the command
            using (SqlCommand Command = new SqlCommand("GetUpdatePKResultsForQuote", oConn))
            {
                Command.CommandType = CommandType.StoredProcedure;

                // Add params
                Command.Parameters.AddWithValue("@QuoteID", quoteID);

                // Execute the command
                using (SqlDataReader Reader = Command.ExecuteReader())
                {
                    while (Reader.Read())
                    {
                        Guid limID = new Guid(Reader["LineItemMasterID"].ToString());
                        // The direct byte[] cast throws InvalidCastException when the compressed
                        // column is NULL.
                        string serializedResult = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])Reader["UpdatePKResultSerializedComp"]);

                        ZALDETIA.UpdatePKBusinessLogic.UpdatePKResult result = new ZALDETIA.UpdatePKBusinessLogic.UpdatePKResult();
                        result.LoadSerialization(serializedResult);

                        retval.Add(limID, result);
                    }
                }
            }
            return retval;
        }

        /// <summary>
        /// Sets the viewed flag on a master's update result through a stored procedure. It uses no
        /// timeout override and no transaction.
        /// </summary>
        public static void MarkLineItemMasterUpdatePKResultAsViewed(Guid lineItemMasterID, bool viewed, SqlConnection sqlConn)
        {
            // Setup the command
            using (SqlCommand Command = new SqlCommand("MarkLineItemMasterUpdatePKResultAsViewed", sqlConn))
            {
                Command.CommandType = CommandType.StoredProcedure;

                // Add params

                Command.Parameters.AddWithValue("LIMID", lineItemMasterID);
                Command.Parameters.AddWithValue("Viewed", viewed);

                // Run the command
                Command.ExecuteNonQuery();
            }
        }

        #endregion

        #region QuoteHashCodeTypeVersion
        /// <summary>
        /// Reads the quote's hash-code version from Quotes2. It returns Unknown when the quote has
        /// no row or the column is NULL; otherwise the integer is cast to the enum with no range
        /// check.
        /// </summary>
        public static QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersion(Guid quoteID, SqlConnection conn, SqlTransaction trans = null)
        {
            using (SqlCommand command = conn.CreateCommand())
            {
                // Assigning a null transaction is allowed and leaves the command outside any
                // transaction.
                command.Transaction = trans;
                command.CommandText = "SELECT HashCodeTypeVersion FROM Quotes2 WHERE QuoteID = @QuoteID";
                command.Parameters.AddWithValue("@QuoteID", quoteID);
                object result = command.ExecuteScalar();
                // null means no matching row and DBNull means a NULL column; both are treated as
                // Unknown.
                if (result == null || result == DBNull.Value)
                {
                    return QuoteHashCodeTypeVersion.Unknown;
                }
                else
                {
                    int value = Convert.ToInt32(result);
                    QuoteHashCodeTypeVersion hashVersion = (QuoteHashCodeTypeVersion)value;
                    return hashVersion;
                }
            }
        }


        /// <summary>
        /// Same lookup as the quote version, but it reaches Quotes2 through the line-item master's
        /// QuoteID, so a master with no quote row also gives Unknown.
        /// </summary>
        public static QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersionForLIM(Guid limID, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand command = conn.CreateCommand())
            {
                if (trans != null) command.Transaction = trans;
                command.CommandText = "SELECT HashCodeTypeVersion FROM Quotes2 INNER JOIN LineItemMaster ON Quotes2.QuoteID = LineItemMaster.QuoteID WHERE LineItemMaster.LineItemMasterID = @LIMID";
                command.Parameters.AddWithValue("@LIMID", limID);
                object result = command.ExecuteScalar();
                if (result == null || result == DBNull.Value)
                {
                    return QuoteHashCodeTypeVersion.Unknown;
                }
                else
                {
                    int value = Convert.ToInt32(result);
                    QuoteHashCodeTypeVersion hashVersion = (QuoteHashCodeTypeVersion)value;
                    return hashVersion;
                }
            }
        }
        /// <summary>
        /// Convenience overload that runs the lookup with no transaction.
        /// </summary>
        public static QuoteHashCodeTypeVersion GetQuoteHashCodeTypeVersionForLIM(Guid limID, SqlConnection conn)
        {
            return GetQuoteHashCodeTypeVersionForLIM(limID, conn, null);
        }
        #endregion


        #region Update Quote Errors

        /// <summary>
        /// Records a quote's error status and message on a connection that the retry helper opens
        /// from the connection string. The SqlServerRetry instance supplies the connection and
        /// transaction that the overload below runs on.
        /// </summary>
        public static void UpdateQuoteErrorStatusAndMessage(Guid quoteID, ZALDETIA.CommonLibrary.Quotation.QuoteErrors errorStatus, string errorStatusMessage, int? CommandTimeOut, string connectionString)
        {
            var dbRetry = new SqlServerRetry(connectionString, null);
            dbRetry.ExecuteWithRetry((conn, trans) =>
            {
                UpdateQuoteErrorStatusAndMessage(quoteID, errorStatus, errorStatusMessage, CommandTimeOut, conn, trans);
            });
        }

        /// <summary>
        /// Writes both the error status and the message. The two update flags are always true, so
        /// both columns are written, and a blank message clears the message by sending NULL.
        /// </summary>
        public static void UpdateQuoteErrorStatusAndMessage(Guid quoteID, ZALDETIA.CommonLibrary.Quotation.QuoteErrors errorStatus, string errorStatusMessage, int? CommandTimeOut, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand command = new SqlCommand("UpdateQuoteErrorStatusAndMessage", conn, trans))
            {
                // A null timeout falls back to 60 seconds.
                command.CommandTimeout = CommandTimeOut ?? 60;
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@QuoteID", quoteID);
                command.Parameters.AddWithValue("@ErrorStatus", errorStatus);
                // Both a null and an empty message are sent as DBNull, so the procedure receives
                // NULL rather than an empty string.
                command.Parameters.AddWithValue("@ErrorStatusMessage", !string.IsNullOrEmpty(errorStatusMessage) ? errorStatusMessage : (object)DBNull.Value);
                command.Parameters.AddWithValue("@UpdateErrorStatus", true);
                command.Parameters.AddWithValue("@UpdateErrorMessage", true);
                command.ExecuteNonQuery();
            }
        }

        #endregion

        #region Reporting

        /// <summary>
        /// Returns the report list from ReportingCache, loading it from ReportingAR in ReportOrder
        /// the first time. The check is repeated inside the lock, so threads that wait there reuse
        /// the list built by the first thread instead of querying again.
        /// </summary>
        public static ActiveReportList GetAllReports(SqlConnection connection)
        {
            if (ReportingCache.CacheIsEmpty == false) return ReportingCache.GetAllReports();

            lock (_reportingCacheLock)
            {
                // The second check catches a cache filled while this thread was waiting for the
                // lock.
                if (ReportingCache.CacheIsEmpty == false) return ReportingCache.GetAllReports();

                var list = new ActiveReportList();
                ActiveReport report;

                using (var command = new SqlCommand("SELECT * FROM ReportingAR ORDER BY ReportOrder", connection))
                {
                    command.CommandType = CommandType.Text;
                    // Loading the report table is given ten minutes, far longer than the other
                    // commands in this class use.
                    command.CommandTimeout = 600;
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            report = new ActiveReport();
                            report.ID = Convert.ToString(reader["ReportID"]);
                            // These string columns are cast directly, so a NULL in any of them
                            // throws InvalidCastException and the load stops before the cache is
                            // set.
                            report.Name = (string)reader["Name"];
                            report.Description = (string)reader["Description"];
                            report.Definition = (string)reader["XMLDefinition"];
                            report.RecordSetPattern = (string)reader["RecordSetPattern"];
                            // ManufacturerOnly and SubReport must come back as int; SubReport
                            // counts as true for any non-zero value.
                            report.ManufacturerOnly = (UserTypeForReports)((int)reader["ManufacturerOnly"]);
                            report.SubReport = Convert.ToBoolean((int)reader["SubReport"]);
                            if (reader["ReportOptionsXML"] != DBNull.Value)
                            {
                                report.ReportOptionsXml = (string)reader["ReportOptionsXML"];
                            }
                            // When LayoutType is NULL, the property keeps its default value.
                            object layoutType = reader["LayoutType"];
                            if (layoutType != DBNull.Value)
                            {
                                report.LayoutType = (ActiveReportLayoutType)Convert.ToInt32(layoutType);
                            }
                            if (report.LayoutType == ActiveReportLayoutType.HTML)
                            {
                                // Any exception while reading the script columns (for example, a
                                // missing column) is discarded. The report is still added with
                                // whatever references were collected before the failure.
                                try
                                {
                                    report.ScriptReferences = new List<ScriptReference>();
                                    if (reader["ScriptReference_Standard"] != DBNull.Value)
                                    {
                                        report.ScriptReferences.Add(new ScriptReference { FileName = reader["ScriptReference_Standard"].ToString(), ScriptReferenceType = ScriptReferenceType.Standard });
                                    }
                                    if (reader["ScriptReference_Custom"] != DBNull.Value)
                                    {
                                        report.ScriptReferences.Add(new ScriptReference { FileName = reader["ScriptReference_Custom"].ToString(), ScriptReferenceType = ScriptReferenceType.Custom });
                                    }
                                }
                                catch
                                {
                                }
                            }
                            list.Add(report);
                        }
                    }
                }
                               
                 
                // The cache is set only after every row loads; an exception above leaves it empty,
                // so the next call queries again.
                ReportingCache.SetCachedReportList(list);
                return list;
            }
        }

        /// <summary>
        /// Fills the cache on first use and then returns the sub-reports chosen by ReportingCache.
        /// </summary>
        public static ActiveReportList GetAllSubReports(SqlConnection connection)
        {
            if (ReportingCache.CacheIsEmpty) GetAllReports(connection);
            return ReportingCache.GetAllSubReports();
        }

        /// <summary>
        /// Fills the cache on first use and then looks the report up by ID in ReportingCache.
        /// </summary>
        public static ActiveReport GetReportByID(Guid reportId, SqlConnection connection)
        {
            if (ReportingCache.CacheIsEmpty) GetAllReports(connection);
            return ReportingCache.GetReportById(reportId);
        }

        /// <summary>
        /// Fills the cache on first use and then looks the report up by name in ReportingCache.
        /// </summary>
        public static ActiveReport GetReportByName(string reportName, SqlConnection connection)
        {
            if (ReportingCache.CacheIsEmpty) GetAllReports(connection);
            return ReportingCache.GetReportByName(reportName);
        }

        /// <summary>
        /// Guards only the load in GetAllReports; reads that find the cache already filled do not
        /// take it.
        /// </summary>
        private static object _reportingCacheLock = new object();

        #endregion
    }
}
