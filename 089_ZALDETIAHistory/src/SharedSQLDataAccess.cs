/*
 * Static lookup helpers that each run one parameterized text query or stored procedure on a
 * connection and transaction supplied by the caller, and return a single name, a quote id or a
 * list of line item ids. None of them opens or closes the connection, so the caller must pass one
 * that is already open and keeps ownership of it and of the transaction. Every command uses the
 * same 90-second timeout. When no row matches, the methods return an empty string, Guid.Empty or
 * an empty list rather than null, and only GetLineItemIDsFromLineItemMasterID reads more than the
 * first row.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SqlClient = System.Data.SqlClient;

namespace ZALDETIA.History
{
    /// <summary>
    /// Internal, so these helpers can be called only from within this assembly.
    /// </summary>
    internal static class SharedSQLDataAccess
    {
        /// <summary>
        /// Applied to every command below; without it SqlCommand would time out after its default
        /// of 30 seconds.
        /// </summary>
        private const int COMMAND_TIMEOUT = 90; //Seconds

        // This file should contain only static methods.  All access to the database 
        // from the quotation services should use these methods.
        public static string GetDealerVendorName(int VendorID, System.Data.SqlClient.SqlConnection conn,
        System.Data.SqlClient.SqlTransaction trans)
        {
            // Stays empty when the procedure returns no rows; only the first column of the first
            // row is read and any further rows are ignored.
            string retVal = "";

            using (System.Data.SqlClient.SqlCommand selC = new System.Data.SqlClient.SqlCommand("GetDealerVendorName", conn, trans))
            {
                selC.CommandType = System.Data.CommandType.StoredProcedure;
                selC.CommandTimeout =
                COMMAND_TIMEOUT;

                // AddWithValue infers the SQL type from the CLR value, here an int, whereas the
                // text queries below declare UniqueIdentifier explicitly.
                selC.Parameters.AddWithValue("@VendorID", VendorID);
                using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    if (reader.Read())
                        retVal = reader.GetString(0);
                }
            }

            return retVal;
        }

        public static string GetShippingMethodName(System.Guid shippingMethodID, System.Data.SqlClient.SqlConnection conn,
        System.Data.SqlClient.SqlTransaction trans)
        {
            string retval = String.Empty;
            using (System.Data.SqlClient.SqlCommand selC = new System.Data.SqlClient.SqlCommand("GetShippingMethodName", conn, trans))
            {
                selC.CommandType = System.Data.CommandType.StoredProcedure;
                selC.CommandTimeout =
                COMMAND_TIMEOUT;

                selC.Parameters.AddWithValue("@ID", shippingMethodID);
                using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    if (reader.Read())
                        retval = reader.GetString(0);
                }
            }

            return retval;
        }

        public static Guid GetQuoteID(Guid LineItemID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            Guid retVal = Guid.Empty;

            // Walks from the line item through its line item master up to the quote; TOP 1 keeps a
            // single row, and Guid.Empty is returned when the line item id matches nothing.
            string cmdTxt = "Select top 1 Quotes.QuoteID from Quotes inner join lineitemmaster on lineitemmaster.quoteid = quotes.quoteid inner join lineitems on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid where lineitems.lineitemid = @LineItemID";

            using (System.Data.SqlClient.SqlCommand selC = new System.Data.SqlClient.SqlCommand(cmdTxt, conn, trans))
            {
                selC.CommandType = System.Data.CommandType.Text;
                selC.CommandTimeout =
                COMMAND_TIMEOUT;

                System.Data.SqlClient.SqlParameter p1 = new System.Data.SqlClient.SqlParameter("@LineItemID", System.Data.SqlDbType.UniqueIdentifier);
                p1.Value = LineItemID;
                selC.Parameters.Add(p1);

                using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    if (reader.Read())
                        retVal = reader.GetGuid(0);
                }
            }
            return retVal;
        }

        public static string GetQuoteNumber(Guid QuoteID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            string retVal = "";

            using (var selC = new System.Data.SqlClient.SqlCommand("SELECT QuoteNumber FROM Quotes WHERE QuoteID = @QuoteID", conn, trans))
            {
                var p_QuoteID = new System.Data.SqlClient.SqlParameter("@QuoteID", System.Data.SqlDbType.UniqueIdentifier);
                p_QuoteID.Value = QuoteID;
                selC.Parameters.Add(p_QuoteID);

                selC.CommandTimeout = COMMAND_TIMEOUT;
                selC.CommandType = System.Data.CommandType.Text;

                using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    // The IsDBNull check makes a quote whose QuoteNumber is NULL yield an empty
                    // string, the same result as a missing quote.
                    if (reader.Read() && !reader.IsDBNull(0))
                        retVal = reader.GetString(0);
                }
            }

            return retVal;
        }

        public static string GetUserName(Guid UserID, System.Data.SqlClient.SqlConnection pplusConn, System.Data.SqlClient.SqlTransaction trans)
        {
            // Called from within a transaction ...

            System.Data.SqlClient.SqlDataReader reader;
            string sRetVal = "";
            // Built with the caller's transaction, so the lookup sees changes already made but not
            // yet committed in that transaction.
            System.Data.SqlClient.SqlCommand getUserID = new System.Data.SqlClient.SqlCommand("Select UserName from Users where UserID = @UserID", pplusConn, trans);
            System.Data.SqlClient.SqlParameter p3 = new System.Data.SqlClient.SqlParameter("@UserID", System.Data.SqlDbType.UniqueIdentifier);
            p3.Value = UserID;
            getUserID.Parameters.Add(p3);
            getUserID.CommandType = System.Data.CommandType.Text;
            getUserID.CommandTimeout =
                COMMAND_TIMEOUT;

            using (reader = getUserID.ExecuteReader())
            {
                // An unknown user id leaves the result as an empty string.
                if (reader.Read())
                {
                    sRetVal = reader.GetString(0);
                }
            }

            return sRetVal;
        }

        public static string GetTwoStepCompanyName(Guid companyID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            string retVal = string.Empty;
            using (System.Data.SqlClient.SqlCommand selC = new System.Data.SqlClient.SqlCommand("GetTwoStepCompanyName", conn, trans))
            {
                selC.CommandTimeout =
                    COMMAND_TIMEOUT;
                selC.CommandType = System.Data.CommandType.StoredProcedure;

                selC.Parameters.AddWithValue("@ID", companyID);
                using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    if (reader.Read())
                        retVal = reader.GetString(0);
                }

            }
            return retVal;
        }

        public static string GetPromotionName(int PromotionID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            System.Data.SqlClient.SqlCommand selectPromotion = new System.Data.SqlClient.SqlCommand("GetPromotionName", conn, trans);
            selectPromotion.CommandTimeout =
                COMMAND_TIMEOUT;
            selectPromotion.CommandType = System.Data.CommandType.StoredProcedure;
            selectPromotion.Parameters.AddWithValue("@PromotionID", PromotionID);
            // Returning from inside the using block still disposes the reader; a missing row and a
            // NULL name both fall through to string.Empty.
            using (System.Data.SqlClient.SqlDataReader reader2 = selectPromotion.ExecuteReader())
            {
                if (reader2.Read())
                {
                    if (!reader2.IsDBNull(0))
                        return reader2.GetString(0);
                }
            }

            return string.Empty;
        }

        public static string GetClientName(Guid ClientID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            string retString = "";
            // Guid.Empty short-circuits to an empty string without running the procedure.
            if (ClientID != Guid.Empty)
            {
                // Schema-qualified name, unlike the other procedure calls here, which are resolved
                // through the connection's default schema.
                using (System.Data.SqlClient.SqlCommand selC = new System.Data.SqlClient.SqlCommand("dbo.GetClientName", conn, trans))
                {
                    selC.CommandTimeout =
                    COMMAND_TIMEOUT;
                    selC.CommandType = System.Data.CommandType.StoredProcedure;

                    selC.Parameters.AddWithValue("@ClientID", ClientID);
                    using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                    {
                        if (reader.Read() && !reader.IsDBNull(0))
                            retString = reader.GetString(0);
                    }
                }
            }
            return retString;
        }

        public static string GetShippingZoneName(Guid shippingZoneID, System.Data.SqlClient.SqlConnection conn, System.Data.SqlClient.SqlTransaction trans)
        {
            string retVal = string.Empty;
            using (System.Data.SqlClient.SqlCommand selC = new System.Data.SqlClient.SqlCommand("GetShippingZoneName", conn, trans))
            {
                selC.CommandTimeout =
                    COMMAND_TIMEOUT;
                selC.CommandType = System.Data.CommandType.StoredProcedure;

                selC.Parameters.AddWithValue("@ID", shippingZoneID);
                using (System.Data.SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    if (reader.Read())
                        retVal = reader.GetString(0);
                }
            }
            return retVal;
        }

        /// <summary>
        /// Unlike the other helpers, the connection comes first and the transaction is optional,
        /// defaulting to null for calls made outside a transaction; the result is an empty list,
        /// not null, when the master has no line items.
        /// </summary>
        public static List<Guid> GetLineItemIDsFromLineItemMasterID(SqlClient.SqlConnection Connection, Guid LineItemMasterID, SqlClient.SqlTransaction trans = null)
        {
            var retVal = new List<Guid>();
            using (var selC = new SqlClient.SqlCommand("SELECT LineItemID FROM LineItems WHERE LineItemMasterID = @LineItemMasterID", Connection, trans))
            {
                selC.CommandTimeout = COMMAND_TIMEOUT;
                selC.CommandType = CommandType.Text;

                SqlClient.SqlParameter p1 = new SqlClient.SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                p1.Value = LineItemMasterID;
                selC.Parameters.Add(p1);

                using (SqlClient.SqlDataReader reader = selC.ExecuteReader())
                {
                    // Reads every row, so the list holds one Guid per line item in whatever order
                    // the server returns them, since the query has no ORDER BY; each value is
                    // fetched by column name and unboxed to Guid.
                    while (reader.Read())
                    {
                        retVal.Add((Guid)reader["LineItemID"]);
                    }
                }
            }
            return retVal;
        }
    }
}
