/*
 * Gives SQL Server data access for user-related quoting data. It looks up user names, e-mail
 * addresses, IDs and password salts, compares a user's territory with a quote's client territory,
 * loads and saves the current user's pricing preferences and discount codes, reconciles
 * upload-error log rows and sets a quote's status. Most public methods pass their query body to
 * m_oRetry.ExecuteWithRetry, which supplies the SqlConnection, plus a SqlTransaction in the
 * two-argument form used by writes. Private helpers take that same connection, so one call such as
 * GetUserPreferences runs all its queries on one connection. Methods with no user argument act on
 * the instance's UserID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Caching;
using System.Runtime.CompilerServices;
using System.Security;
using System.Security.Cryptography.X509Certificates;
using Newtonsoft.Json;

using ZALDETIA.IDataAccess;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.NameValue;


using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using System.Transactions;
using System.Windows.Forms;
using System.Xml.XPath;
using System.Xml.Xsl;

using WeltaRia;
using ZALDETIA.UpdatePKBusinessLogic;

using ZALDETIA.StockUnitDataAccess;
using System.Data.SqlTypes;
using FENMERO.ParadigmSqlRetry.SqlServer;

#region QUOTING

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		/// <summary>
		/// Returns true when the quote's client territory and the user's territory match after
		/// trimming and upper-casing. A missing row or a NULL column counts as an empty string, so
		/// a quote and a user that both have no territory also compare equal. Example: a client
		/// value " west " and a user value "West" both become "WEST", so the result is true.
		/// </summary>
		public override bool DoesUserTerritoryMatchQuoteTerritory(Guid QuoteID,
            string UserName, string ColumnNameInClientsTable,
            string ColumnNameInUsersTable)
		{
			return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
			{
				// Run two queries.  One to get the territory on the Client for this quote,
				// and one to return the Territory on the user.
				string strClientTerritory = "";
				string strUserTerritory = "";
				// Column names can't be passed as SQL parameters, so the caller-supplied column
				// name goes through QuoteColumnName and is spliced into the text, while the quote
				// ID stays a typed parameter.
				string strSQL = ("SELECT C." + QuoteColumnName(ColumnNameInClientsTable)
					+ " FROM Quotes Q INNER JOIN Clients C ON Q.ClientID = C.ClientID"
					+ " WHERE Q.QuoteID = @QuoteID");

				using (var cmd = new System.Data.SqlClient.SqlCommand(strSQL, conn))
				{
					cmd.CommandTimeout = CommandTimeOut;
					cmd.CommandType = CommandType.Text;
					cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = QuoteID;

					using (var dr = cmd.ExecuteReader())
					{
						// Only the first row is used; with no row or a NULL value the territory
						// stays "".
						if (dr.Read() && !dr.IsDBNull(0))
							strClientTerritory = dr.GetString(0);
					}
				}

				// The second query reuses the same connection, which works because the first
				// reader has already been disposed at the end of its using block.
				strSQL = "SELECT U." + QuoteColumnName(ColumnNameInUsersTable)
					+ " FROM Users U WHERE U.UserName = @UserName";

				using (var cmd = new System.Data.SqlClient.SqlCommand(strSQL, conn))
				{
					cmd.CommandTimeout = CommandTimeOut;
					cmd.CommandType = CommandType.Text;
					// The parameter's SQL type comes from DetermineI18NStatus.GetVarCharType for
					// this connection string, with a length of 50; a null UserName is sent as an
					// empty string, which matches no user, so the user territory stays "".
					cmd.Parameters.Add("@UserName", DetermineI18NStatus.GetVarCharType(this.ConnectionString), 50).Value = UserName ?? String.Empty;

					using (var dr = cmd.ExecuteReader())
					{
						if (dr.Read() && !dr.IsDBNull(0))
							strUserTerritory = dr.GetString(0);
					}
				}

				// We have both of the territories, so we can compare now.
				strUserTerritory = strUserTerritory.Trim().ToUpper();
				// Both sides are normalised the same way, so the comparison ignores case and
				// leading or trailing spaces but not spaces inside the value.
				strClientTerritory = strClientTerritory.Trim().ToUpper();

				return (strUserTerritory == strClientTerritory);
            });
		}

		//--------------------------------------------------------------------
		// This procedure will return the E-Mail of the person that created th
		// given quote.
		//--------------------------------------------------------------------
		public override String GetUserEmailForOriginalUserOnQuote(Guid QuoteID)
		{
            // Finds the creator through Quotes.UserID and returns that user's e-mail, or "" when
            // the quote is unknown, the e-mail is NULL, or the user's Status is anything other
            // than NULL or 0.
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                string StrReturnVal = "";

                string strSQL =
                    @"SELECT Users.eMail
                              FROM Users INNER JOIN Quotes ON Quotes.UserID = Users.UserID
                              WHERE Quotes.QuoteID = @QuoteID
                              AND ISNULL(Users.Status, 0) = 0";

                using (SqlCommand cmd = new System.Data.SqlClient.SqlCommand(strSQL, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = System.Data.CommandType.Text;

                    cmd.Parameters.AddWithValue("QuoteID", QuoteID);

                    using (System.Data.SqlClient.SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read() && !dr.IsDBNull(0))
                            StrReturnVal = dr.GetString(0);
                    }
                }

                return StrReturnVal;
            });
		}

        /// <summary>
        /// Returns the e-mail of the user with this ID, with the same Status filter (NULL or 0
        /// only); any other case yields "".
        /// </summary>
        public override String GetUserEmail(Guid UserID)
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                string email = "";

                string strSQL = "SELECT eMail FROM Users WHERE UserID = @UserID AND ISNULL(Status, 0) = 0";

                using (SqlCommand cmd = new System.Data.SqlClient.SqlCommand(strSQL, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = System.Data.CommandType.Text;

                    cmd.Parameters.AddWithValue("UserID", UserID);

                    using (System.Data.SqlClient.SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read() && !dr.IsDBNull(0))
                            email = dr.GetString(0);
                    }
                }

                return email;
            });
        }

        /// <summary>
        /// Looks a user up by name instead of ID, with the same Status filter and the same
        /// empty-string result when nothing matches.
        /// </summary>
        public override String GetUserEmail(string UserName)
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                string email = "";

                string strSQL = "SELECT eMail FROM Users WHERE UserName = @UserName AND ISNULL(Status,0) = 0";

                using (SqlCommand cmd = new SqlCommand(strSQL, conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.Add("@UserName", DetermineI18NStatus.GetVarCharType(ConnectionString), 50).Value = UserName ?? String.Empty;

                    using (var dr = cmd.ExecuteReader())
                    {
                        // Unlike the ID overload, every matching row is read, so if several active
                        // users share the name, the e-mail of the last non-NULL row read is
                        // returned.
                        while (dr.Read())
                        {
                            if (dr[0] != DBNull.Value)
                                email = dr.GetString(0);

                        }
                    }
                }
                return email;
            });
        }

        //--------------------------------------------------------------------
        // GetUserName Procedure
        // Returns the Username associated with the UserID
        //--------------------------------------------------------------------
        public override String GetUserName(Guid UserID)
        {
            // Runs the transactional overload inside a connection and transaction supplied by
            // m_oRetry.ExecuteWithRetry and returns its result.
            return m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
            {
                return GetUserName(UserID, conn, trans);
            });
		}

        //--------------------------------------------------------------------
        // GetUserName function
        // Returns the Username associated with the UserID.
        //--------------------------------------------------------------------
        public override String GetUserName(Guid UserID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Uses the caller's connection and transaction, so it can take part in a larger write.
            // No Status filter is applied here, and the result is "" when no user has this ID.
            string strReturnVal = "";

            // these are created in order to be used in the using statement to make sure they're disposed.
            SqlDataReader sqlDataReader;

            SqlCommand cmd = new SqlCommand("Select UserName from Users where UserID = @UserID", pplusConn, trans);
            
            SqlParameter sqlParameter = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
            sqlParameter.Value = UserID;
            cmd.Parameters.Add(sqlParameter);
            cmd.CommandTimeout = CommandTimeOut;
            cmd.CommandType = CommandType.Text;

            using (sqlDataReader = cmd.ExecuteReader())
            {
                if (sqlDataReader.Read())
                {
                    strReturnVal = sqlDataReader.GetString(0);
                }
            }

            return strReturnVal;
        }

        /// <summary>
        /// Returns the ID for a user name, or Guid.Empty when no row matches, because ExecuteScalar
        /// yields null when the query returns no rows. No Status filter is applied, and with
        /// duplicate names the first row's ID is taken.
        /// </summary>
        public override Guid GetUserID(string userName)
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                Guid userId = Guid.Empty;
            
                using (SqlCommand cmd = new SqlCommand("SELECT UserID FROM Users WHERE UserName = @UserName", conn))
                {
                    cmd.Parameters.AddWithValue("@UserName", userName);

                    object result = cmd.ExecuteScalar();

                    if (result != null)
                        userId = (Guid)result;
                }
                return userId;
            });
        }

        /// <summary>
        /// Builds a display name from first and last name. Example: "Ann" and "Lee" give "Lee, Ann"
        /// when lastNameFirst is true and "Ann Lee" otherwise; an unknown ID gives "".
        /// </summary>
        private string GetFullUserName(Guid UserID, bool lastNameFirst)
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                string strReturnVal = "";

                using (SqlCommand cmd = new SqlCommand("Select userFirstName, userLastName from Users where UserID = @UserID", conn))
                {
                    SqlParameter sqlParameter = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    sqlParameter.Value = UserID;
                    cmd.Parameters.Add(sqlParameter);
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            strReturnVal = dr.GetString(0);
                            string lastName = dr.GetString(1);

                            if (lastNameFirst)
                            {
                                strReturnVal = lastName + ", " + strReturnVal;
                            }
                            else
                            {
                                strReturnVal = strReturnVal + " " + lastName;
                            }
                        }
                    }
                }
                return strReturnVal;
            });
        }

        #region Password Management

        // stepped pulled from the following file, etc ParadigmCalc -> Source -> VbNetHandlers
        // [Pass.aspx.cs,  Pass.aspx.designer.cs, changepassword.aspx.cs] ==>  "GetSavedSaltForUser" and ComputeHash

        /// <summary>
        /// Gets the salt for the supplied user Id.
        /// </summary>
        /// <param name="UserID" />
        /// <param name="pplusConn" />
        /// <returns>Salt byte array if exists,
        ///     empty byte array if User has no Salt defined in ClientDB,
        ///     or null if UserID is not found in ClientDB.
        /// </returns>
        public static byte[] GetSavedSaltForUser(Guid UserID, SqlConnection pplusConn)
        {
            // it should be faster not to send back the password as there will be lesser network transfer
            using (var selectSaltCommand = new SqlCommand("SELECT Salt FROM Users WHERE userid = @UserId;", pplusConn))
            {
                // Static and outside the retry wrapper, so the caller owns the connection and must
                // pass it already open.
                selectSaltCommand.Parameters.Add(new SqlParameter("UserId", UserID));
                using (var reader = selectSaltCommand.ExecuteReader())
                {
                    // A NULL Salt is read as DBNull, which fails the byte[] test, so it also
                    // returns null; an empty array comes back only when the stored value is
                    // zero-length binary. The method returns null both for an unknown user and for
                    // a NULL salt.
                    if (reader.Read() && reader["Salt"] is byte[])
                    {
                        return (byte[])reader["Salt"];
                    }

                }
            }
            return null;
        }

        /// <summary>
        /// Gets the salt for the user by username.
        /// </summary>
        /// <param name="UserName">Name of the user.</param>
        /// <param name="pplusConn">The SQL connection.</param>
        /// <returns>Salt byte array if exists,
        ///     empty byte array if User has no Salt defined in ClientDB,
        ///     or null if UserName is not found in ClientDB.
        /// </returns>
        public static byte[] GetSavedSaltForUser(String UserName, SqlConnection pplusConn)
        {
            // it should be faster not to send back the password as there will be lesser network transfer
            using (var selectSaltCommand = new SqlCommand("SELECT Salt FROM Users WHERE UserName = @UserName;", pplusConn))
            {
                // Same lookup keyed by UserName; if several rows share the name, the salt of the
                // first row read is returned.
                selectSaltCommand.Parameters.Add(new SqlParameter("UserName", UserName));
                using (var reader = selectSaltCommand.ExecuteReader())
                {
                    // The is byte[] check treats a NULL Salt the same as a missing user, so both
                    // lead to the null return below.
                    if (reader.Read() && reader["Salt"] is byte[])
                    {
                        return (byte[])reader["Salt"];
                    }

                }
            }

            return null;

        }


        #endregion

        /// <summary>
        /// Saves the current user's pricing preferences through the SaveUserPricingPreferences
        /// stored procedure, keyed by the instance's UserID.
        /// </summary>
        public override void SaveQuotePrefs(float marginAmt, 
            float marginPct, 
            double tax1,
            double tax2, 
            float freightPct, 
            float freightAmt, 
            float laborAmt, 
            float laborPct, 
            bool freightTaxable,
            bool laborTaxable, 
            float cpcMarginAmt, 
            float cpcMarginPct, 
            MarkupTypes pricingType, 
            string disclaimer)
        {
            // The whole save runs under m_oLockObject, so two saves through this instance never
            // interleave; reads such as GetUserPreferences do not take this lock.
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand cmd = new SqlCommand("SaveUserPricingPreferences", conn, trans))
                    {

                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.AddWithValue("@UserID", UserID);
                        // Numbers are sent as invariant-culture strings, so 12.5f goes as "12.5"
                        // even on a machine whose culture writes "12,5". GetUserPreferencesPricing
                        // parses them back with the same culture.
                        cmd.Parameters.AddWithValue("@MarginAmount", marginAmt.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@MarginPercent", marginPct.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@Tax1", tax1.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@Tax2", tax2.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@FreightPercent", freightPct.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@FreightAmount", freightAmt.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@LaborAmount", laborAmt.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@LaborPercent", laborPct.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@FreightTaxable", freightTaxable);
                        cmd.Parameters.AddWithValue("@LaborTaxable", laborTaxable);
                        cmd.Parameters.AddWithValue("@CPCMarginAmount", cpcMarginAmt.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@CPCMarginPercent", cpcMarginPct.ToString(CultureInfo.InvariantCulture));
                        cmd.Parameters.AddWithValue("@PricingType", pricingType);
                        cmd.Parameters.AddWithValue("@Disclaimer", disclaimer);

                        cmd.ExecuteNonQuery();
                    }
                });
            }
        }
     
        /// <summary>
        /// Builds a QuotingPreferences for the current user from three sources on one connection:
        /// configurator preferences, the pricing row, and both discount-code lists.
        /// </summary>
        public override QuotingPreferences GetUserPreferences()
        {
            return m_oRetry.ExecuteWithRetry((SqlConnection conn) =>
            {
                QuotingPreferences prefs = new QuotingPreferences();
                // These defaults remain whenever the user has no UserPricingPreferences row or a
                // column is NULL: numbers 0, taxability false, pricing type CPC and an empty
                // disclaimer.
                float marginAmt = 0, marginPct = 0, freightPct = 0, freightAmt = 0, laborAmt = 0, laborPct = 0, cpcMarginAmt = 0, cpcMarginPct = 0;
                // Making this value initially be zero like all of the others -- so that
                // floor price users won't have to worry about always setting taxes to zero
                double tax1 = 0, tax2 = 0;
                bool freightTaxable = false, laborTaxable = false;
                string disclaimer = string.Empty;
                MarkupTypes pricingType = MarkupTypes.CPC;

                // The helpers below run one after another on the same connection; each disposes
                // its reader before the next command starts, as a SqlConnection without multiple
                // active result sets allows only one open reader at a time.
                prefs.ConfiguratorPreferences = this.GetUserPreferencesAll(conn);

                GetUserPreferencesPricing(ref marginAmt,
                    ref marginPct,
                    ref tax1,
                    ref tax2,
                    ref freightPct,
                    ref freightAmt,
                    ref laborAmt,
                    ref laborPct,
                    ref freightTaxable,
                    ref laborTaxable,
                    ref cpcMarginAmt,
                    ref cpcMarginPct,
                    ref pricingType,
                    ref disclaimer, conn);

                // The same helper fills both lists; the context argument only picks which link
                // table is read.
                prefs.DiscountCodes = GetUserDiscountCodes(DiscountCodesContext.Discount, conn);
                prefs.CustomerListPriceCodes = GetUserDiscountCodes(DiscountCodesContext.CustomerListPrice, conn);

                prefs.MarginAmt = marginAmt;
                prefs.MarginPct = marginPct;
                prefs.Tax1 = tax1;
                prefs.Tax2 = tax2;
                prefs.FreightPct = freightPct;
                prefs.FreightAmt = freightAmt;
                prefs.LaborAmt = laborAmt;
                prefs.LaborPct = laborPct;
                prefs.FreightTaxable = freightTaxable;
                prefs.LaborTaxable = laborTaxable;
                prefs.CPCMarkupAmt = cpcMarginAmt;
                prefs.CPCMarkupPct = cpcMarginPct;
                prefs.MarkupType = pricingType;
                prefs.Disclaimer = disclaimer;

                return prefs;
            });
        }

        private DiscountCodeList GetUserDiscountCodes(DiscountCodesContext DiscountCodesContext, SqlConnection pplusConn)
        {
            var returnVal = new DiscountCodeList();

            // Any context other than CustomerListPrice falls through to UsersToDiscountCodes. The
            // chosen name is one of these two fixed strings and is spliced into the SQL text
            // because table names can't be parameters.
            var TableName = DiscountCodesContext == DiscountCodesContext.CustomerListPrice
                ? "UsersToCustomerListPriceCodes" : "UsersToDiscountCodes";

            // Example for the Discount context: "SELECT
            // UsersToDiscountCodes.DiscountCodeID,UsersToDiscountCodes.Percentage,DiscountCodes.Name,...
            // FROM UsersToDiscountCodes INNER JOIN DiscountCodes ON
            // UsersToDiscountCodes.DiscountCodeID = DiscountCodes.DiscountCodeID where UserID =
            // @UserID".
            var strSQL = new StringBuilder();
            strSQL.Append("SELECT ");
            strSQL.Append(TableName);
            strSQL.Append(".DiscountCodeID,");
            strSQL.Append(TableName);
            strSQL.Append(".Percentage,DiscountCodes.Name,DiscountCodes.BrandID, DiscountCodes.AutoGenerated FROM ");
            strSQL.Append(TableName + " ");
            strSQL.Append(" INNER JOIN DiscountCodes ON ");
            strSQL.Append(TableName);
            strSQL.Append(".DiscountCodeID = DiscountCodes.DiscountCodeID where UserID = @UserID");

            using (var cmd = new System.Data.SqlClient.SqlCommand(strSQL.ToString(), pplusConn))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@UserID", UserID);

                using (var dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        var dc = new DiscountCode();
                        // ID and Name are cast directly, so a NULL in either column throws; the
                        // other three columns are optional and keep their DiscountCode defaults
                        // when NULL.
                        dc.ID = (Guid)dr["DiscountCodeID"];
                        dc.Name = (string)dr["Name"];

                        if (dr["Percentage"] != System.DBNull.Value)
                            dc.Percent = Convert.ToDouble(dr["Percentage"]);

                        // BrandID goes through its string form, so any integer column type parses
                        // the same way.
                        if (dr["BrandID"] != DBNull.Value)
                            dc.BrandID = int.Parse(dr["BrandID"].ToString());

                        if (dr["AutoGenerated"] != DBNull.Value)
                            dc.AutoGenerated = (DiscountCode.AutoGeneratedTypes)Enum.Parse(typeof(DiscountCode.AutoGeneratedTypes), dr["AutoGenerated"].ToString());

                        returnVal.Add(dc);
                    }
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Fills the caller's variables from the user's UserPricingPreferences row. Only the
        /// columns that are non-NULL overwrite a variable, so the caller's starting values act as
        /// defaults. With no row, nothing changes.
        /// </summary>
        private void GetUserPreferencesPricing(ref float marginAmt, 
            ref float marginPct, 
            ref double tax1, 
            ref double tax2,
            ref float freightPct, 
            ref float freightAmt, 
            ref float laborAmt, 
            ref float laborPct,
            ref bool freightTaxable, 
            ref bool laborTaxable,
            ref float cpcMarginAmt, 
            ref float cpcMarginPct,
            ref MarkupTypes pricingType,
            ref string disclaimer,
            SqlConnection centerpointConnection)
        {
            // SELECT * is read by column name, so column order doesn't matter, but each named
            // column must exist or the indexer throws.
            using (var cmd = new SqlCommand("SELECT * FROM UserPricingPreferences WHERE UserID = @UserID", centerpointConnection))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@UserID", UserID);

                using (var dr = cmd.ExecuteReader())
                {
                    // Only the first row is read, so duplicate rows for one UserID are ignored.
                    if (dr.Read())
                    {
                        // Values are parsed from their string form with the invariant culture,
                        // matching how SaveQuotePrefs writes them.
                        if (dr["MarginAmount"] != DBNull.Value)
                            marginAmt = float.Parse(dr["MarginAmount"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["MarginPercent"] != DBNull.Value)
                            marginPct = float.Parse(dr["MarginPercent"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["Tax1"] != DBNull.Value)
                            tax1 = double.Parse(dr["Tax1"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["Tax2"] != DBNull.Value)
                            tax2 = double.Parse(dr["Tax2"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["FreightPercent"] != DBNull.Value)
                            freightPct = float.Parse(dr["FreightPercent"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["FreightAmount"] != DBNull.Value)
                            freightAmt = float.Parse(dr["FreightAmount"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["LaborAmount"] != DBNull.Value)
                            laborAmt = float.Parse(dr["LaborAmount"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["LaborPercent"] != DBNull.Value)
                            laborPct = float.Parse(dr["LaborPercent"].ToString(), CultureInfo.InvariantCulture);

                        // A bit column's string form is "True" or "False", which Convert.ToBoolean
                        // accepts; "1" or "0" would throw.
                        if (dr["FreightTaxable"] != DBNull.Value)
                            freightTaxable = Convert.ToBoolean(dr["FreightTaxable"].ToString());

                        if (dr["LaborTaxable"] != DBNull.Value)
                            laborTaxable = Convert.ToBoolean(dr["LaborTaxable"].ToString());

                        if (dr["CPCMarginAmount"] != DBNull.Value)
                            cpcMarginAmt = float.Parse(dr["CPCMarginAmount"].ToString(), CultureInfo.InvariantCulture);

                        if (dr["CPCMarginPercent"] != DBNull.Value)
                            cpcMarginPct = float.Parse(dr["CPCMarginPercent"].ToString(), CultureInfo.InvariantCulture);

                        // The stored integer is cast straight to MarkupTypes, with no check that
                        // it names a defined member.
                        if (dr["PricingType"] != DBNull.Value)
                            pricingType = (MarkupTypes)Convert.ToInt32(dr["PricingType"].ToString());

                        if (dr["Disclaimer"] != DBNull.Value)
                            disclaimer = dr["Disclaimer"].ToString();
                    }

                }
            }
        }

        /// <summary>
        /// Replaces the current user's codes in the chosen link table: it deletes every existing
        /// row for UserID, then inserts one row per code in the list, inside the transaction
        /// supplied by m_oRetry.ExecuteWithRetry.
        /// </summary>
        public override void SaveUserDiscountCodes(DiscountCodeList discountCodes, DiscountCodesContext discountCodesContext)
        {
            // Same table choice as GetUserDiscountCodes, so a save and a later load in the same
            // context use the same table.
            string tableName = discountCodesContext == DiscountCodesContext.CustomerListPrice ? "UsersToCustomerListPriceCodes" : "UsersToDiscountCodes";

            m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
            {
                // remove the old values first...
                using (SqlCommand cmd = new SqlCommand("DELETE FROM " + tableName + " WHERE UserID = @UserID", conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserID", UserID);
                    // Passing a null or empty list stops after this delete, which clears all of
                    // the user's codes for this context.
                    cmd.ExecuteNonQuery();
                }

                // now add ours...
                // we'll create a dataadapter so we can use the sql builder to create the insert command.
                using (SqlCommand cmd = new SqlCommand("SELECT * FROM " + tableName + " WHERE UserID = @UserID", conn, trans))
                {
                    // The delete above has just run in this transaction, so this select returns no
                    // rows; it is run only to load the table's schema into the DataSet.
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserID", UserID);

                    using (var da = new System.Data.SqlClient.SqlDataAdapter(cmd))
                    {
                        // The builder attaches itself to the adapter when constructed and
                        // generates the INSERT that da.Update uses, so the object needs no
                        // variable.
                        new SqlCommandBuilder(da);

                        DataSet ds = new DataSet();
                        da.Fill(ds, tableName);

                        // Each new row sets only UserID, DiscountCodeID and Percentage; any other
                        // columns in the table take their database defaults or NULL.
                        if (discountCodes != null && discountCodes.Count > 0)
                        {
                            // add the new ones...
                            foreach (DiscountCode dc in discountCodes)
                            {
                                DataRow dr = ds.Tables[tableName].NewRow();
                                dr["UserID"] = UserID;
                                dr["DiscountCodeID"] = dc.ID;
                                dr["Percentage"] = dc.Percent;

                                ds.Tables[tableName].Rows.Add(dr);
                            }

                            // Sends every added row as an INSERT through the builder-generated
                            // command, inside the same transaction as the delete.
                            da.Update(ds, tableName);
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Syncs the server's active upload-error rows for one machine and user with the client's
        /// current list in info.QuoteInfo. Rows no longer reported become inactive, and newly
        /// reported errors are inserted. Example: the database has active (Q1,"x") and (Q2,"y") and
        /// the client sends (Q1,"x") and (Q3,"z"); Q2's row is deactivated, Q1 is left alone, and
        /// (Q3,"z") is inserted.
        /// </summary>
        public override void SendUploadQuoteLoggingInfo(UploadQuoteErrorLoggingInfo info)
        {
            m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    cmd.Connection = conn;
                    cmd.Transaction = trans;

                    // set the command and parameters
                    cmd.CommandText = "SELECT ErrorID, QuoteID, ErrorMessage FROM UploadQuoteErrorLogging WHERE ErrorStatus = 1 AND MachineID = @MachineID AND UserID = @UserID";
                    // These two parameter objects are kept in variables so the insert below can
                    // reuse them.
                    SqlParameter machineIdParameter = new SqlParameter("@MachineID", SqlDbType.UniqueIdentifier);
                    machineIdParameter.Value = info.MachineID;
                    cmd.Parameters.Add(machineIdParameter);
                    SqlParameter userIdParameter = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    userIdParameter.Value = info.UserID;
                    cmd.Parameters.Add(userIdParameter);

                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;

                    // create a list to hold the active IDs
                    List<Guid> activeErrorIDs = new List<Guid>();

                    // get the records with a status of active
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        // Each active row is matched against the client list by quote ID and
                        // message. A match is removed from info.QuoteInfo so it isn't inserted
                        // again, which changes the caller's list. A row with no match has its
                        // ErrorID kept for deactivation.
                        while (dr.Read())
                        {
                            Guid quoteID = (Guid)dr["QuoteID"];
                            string message = (string)dr["ErrorMessage"];
                            NameGuidValue ngv = info.QuoteInfo[quoteID, message];
                            if (ngv == null)
                                activeErrorIDs.Add((Guid)dr["ErrorID"]);
                            else
                                info.QuoteInfo.Remove(ngv);
                        }
                    }
                    // Clearing detaches the two saved parameters from this collection; a
                    // SqlParameter can belong to only one collection at a time, so this must
                    // happen before they are added again.
                    cmd.Parameters.Clear();

                    // set the ones that are active in the database, but no longer in the client list to inactive
                    if (activeErrorIDs.Count > 0)
                    {
                        // Builds an IN list from the GUID strings and then drops the trailing
                        // comma. Example: two IDs give "... WHERE ErrorID IN ('id1','id2')".
                        cmd.CommandText = "UPDATE UploadQuoteErrorLogging SET ErrorStatus = 0, LastUpdated = GETDATE() WHERE ErrorID IN (";
                        foreach (Guid errorID in activeErrorIDs)
                            cmd.CommandText += "'" + errorID.ToString() + "',";
                        cmd.CommandText = cmd.CommandText.Remove(cmd.CommandText.Length - 1) + ")";
                        cmd.ExecuteNonQuery();
                    }

                    // insert the remaining into the database
                    if (info.QuoteInfo.Count > 0)
                    {
                        // set up the insert command
                        cmd.CommandText = "INSERT INTO UploadQuoteErrorLogging (ErrorID, QuoteID, QuoteName, ErrorStatus, ErrorMessage, MachineID, UserID, ApplicationVersion, LastUpdated) "
                            + "VALUES (NEWID(), @QuoteID, @QuoteName, @ErrorStatus, @ErrorMessage, @MachineID, @UserID, @ApplicationVersion, GETDATE())";
                        // The parameters are declared once and only their values change per row.
                        // ErrorStatus 1 marks each new row active, and NEWID() gives each row its
                        // ErrorID.
                        cmd.Parameters.Add(new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier));
                        cmd.Parameters.Add(new SqlParameter("@QuoteName", SqlDbType.NVarChar));
                        cmd.Parameters.Add(new SqlParameter("@ErrorStatus", SqlDbType.TinyInt));
                        cmd.Parameters.Add(new SqlParameter("@ErrorMessage", SqlDbType.NVarChar));
                        cmd.Parameters.Add(machineIdParameter);
                        cmd.Parameters.Add(userIdParameter);
                        cmd.Parameters.Add(new SqlParameter("@ApplicationVersion", SqlDbType.NVarChar));
                        cmd.Parameters["@ErrorStatus"].Value = 1;
                        cmd.Parameters["@ApplicationVersion"].Value = info.ApplicationVersion;
                        // Whatever is left in info.QuoteInfo after the matching loop is what gets
                        // inserted, with the entry's ID, Name and Value as the quote ID, quote
                        // name and error message.
                        foreach (NameGuidValue ngv in info.QuoteInfo)
                        {
                            cmd.Parameters["@QuoteID"].Value = ngv.ID;
                            cmd.Parameters["@QuoteName"].Value = ngv.Name;
                            cmd.Parameters["@ErrorMessage"].Value = ngv.Value;
                            cmd.ExecuteNonQuery();
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Writes the status and stamps the quote's update time, both in the same transaction, so
        /// the two steps are committed together.
        /// </summary>
        public override void SetQuoteStatus(Guid QuoteID, QuoteStatus status)
        {
            m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
            {
                // The enum's integer value is written into the SQL text; example: a status whose
                // value is 3 gives "update quotes set status = 3 where quoteid = @QuoteID".
                string cmdString = "update quotes set status = " + Convert.ToInt32(status).ToString() +
                    " where quoteid = @QuoteID";

                using (System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(cmdString, conn, trans))
                {
                    SqlParameter sqlParameter = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    sqlParameter.Value = QuoteID;
                    cmd.Parameters.Add(sqlParameter);
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.ExecuteNonQuery();
                }

                // Uses GetServerTime on the same connection and transaction, with "SetQuoteStatus"
                // passed to SetLastUpdateTime as its last argument.
                SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "SetQuoteStatus");
            });
        }
    }
}
#endregion
