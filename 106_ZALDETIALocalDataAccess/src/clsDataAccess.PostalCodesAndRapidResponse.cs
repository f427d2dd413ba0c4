/*
 * Reads lookup and client data for the data-access class from two stores: the main database
 * reached through GetDBConnection and typed by m_eCenterpointDBType, and a separate "centerpoint2"
 * store built by clsDataAccessStatic.GetSQLToAccessDBConnection. Each public method gets its own
 * connection, runs one or a few SELECT statements, maps rows into a result list, object or
 * DataSet, and then releases the connection. Shared state is limited to m_oLockObject, which
 * serializes several methods, and m_oDataAccessCache, which holds tax codes under
 * m_oCacheLockObject. AddTextParameter and ResolveColumnName are private helpers used by the
 * postal-code and name/value queries. GetDealerCustomerPaymentTerms calls
 * GetDealerCustomerPaymentTerm once per row it reads.
 */
#region File header

using System;
using System.Data;
using System.Data.Common;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

#endregion
namespace ZALDETIA.LocalDataAccess
{
public partial class clsDataAccess : IDataAccess.IDataAccess
        {
        /// <summary>
        /// When m_bHaveNewUserNameFormat is set, the row's Salt column picks the comparison scheme:
        /// an unsalted row is checked against the encrypted text column, and a salted row is
        /// checked against a salted hash. The reader must already be positioned on a row that
        /// carries the Salt, userpasswordenc and HashedPassword columns.
        /// </summary>
        bool CheckPasswordValidity(Encryption oEncrypt, string password, DbDataReader reader)
        {
            if (!m_bHaveNewUserNameFormat)
            {
                return true;
            }

            // A DBNull salt means the row has no hash data, so the password is encrypted with
            // oEncrypt and compared as text with the stored userpasswordenc value.
            if (reader["Salt"] == DBNull.Value)
            {
                return (reader["userpasswordenc"].ToString().Equals(oEncrypt.Encrypt(password)));

            }
            else
            {
                // Both byte arrays are turned into Base64 strings before comparing, because Equals
                // on two arrays compares references and would fail even for identical bytes. The
                // stored Salt bytes are fed into HashCenterPointUserPassword together with the
                // typed password.
                return ((System.Convert.ToBase64String((byte[]) reader["HashedPassword"]))
                                .Equals(WeltaRia.WebCommon.Encryption.Hash.HashCenterPointUserPassword((byte[])reader["Salt"], password).Base64) );
            }
        }

        /// <summary>
        /// Builds one CPBrand per Brands row from its ID and display name. When ActiveBrandsOnly is
        /// set, rows whose BrandStatus is null or 1 count as active. The connection is released in
        /// a finally block, so a failing query or read still closes it.
        /// </summary>
        public CPBrandList GetCPBrands(bool ActiveBrandsOnly)
        {
            CPBrandList oResult = new CPBrandList();
            string sSQL;

            if (ActiveBrandsOnly)
            {
                // A null BrandStatus is treated as active, so brands whose status was never set
                // still appear in the filtered list.
                sSQL = "SELECT BrandID, DisplayName FROM Brands where (BrandStatus is null or BrandStatus = 1)";
            }
            else
            {
                sSQL = "SELECT BrandID, DisplayName FROM Brands";
            }

            var conn = GetDBConnection();
            try
            {
                DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn);
                oCmd.CommandType = CommandType.Text;

                using (var oReader = oCmd.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        CPBrand oCPBrand = new CPBrand();
                        // A null ID or name leaves that CPBrand property at its default value, but
                        // the brand is still added to the list.
                        if (!oReader.IsDBNull(0))
                        {
                            oCPBrand.BrandID = Convert.ToInt32(oReader[0]);
                        }

                        if (!oReader.IsDBNull(1))
                        {
                            oCPBrand.DisplayName = oReader.GetString(1);
                        }

                        oResult.Add(oCPBrand);
                    }

                }
            }
            finally
            {
                this.CloseDBConnection(conn);
            }

            return oResult;
        }

        /// <summary>
        /// Runs under m_oLockObject against the centerpoint2 store. The name of the searchField
        /// enum value becomes the column in the WHERE clause, and the same search text is bound to
        /// both an equality test and a LIKE test. The LIKE side therefore only widens the match
        /// when the caller puts pattern characters into searchString. A null search string becomes
        /// empty, which matches only rows whose column is empty.
        /// </summary>
        public PostalCodeList PostalCodeSearch(PostalCodeSearchField searchField, string searchString)
        {
            lock (m_oLockObject)
            {
                PostalCodeList oResult = new PostalCodeList();
                // Converting null to empty keeps both parameter values non-null.
                string sSearch = searchString ?? string.Empty;

				// Each call builds and opens a fresh centerpoint2 connection, and the using block
				// disposes it after the rows are read.
				using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
				{
					oConn.Open();

					// Only the column name is spliced into the SQL text, taken from the enum's
					// ToString. Enum member names must therefore match PostalCodeMaster column
					// names exactly. The search value goes in through parameters.
					using (DbCommand oCmd = DBFactory.GetCommand("SELECT PostalCode, City, County, StateProv, Country from PostalCodeMaster WHERE " + searchField.ToString() +
						" = @Search OR " + searchField.ToString() + " like @SearchPattern", oConn))
					{
						// The parameters are added in the same order they appear in the SQL. A
						// provider that binds by position, as OLE DB does, depends on this order
						// rather than on the names.
						AddTextParameter(oCmd, "@Search", sSearch);
						AddTextParameter(oCmd, "@SearchPattern", sSearch);

						using (DbDataReader oReader = oCmd.ExecuteReader())
						{
							while (oReader.Read())
							{
								PostalCode oCode = new PostalCode();

								// Each of the five columns is checked for null on its own. A null
								// column leaves that PostalCode property unset, and the row is
								// still returned.
								if (!oReader.IsDBNull(0))
								{
									oCode.Code = oReader.GetString(0);
								}

								if (!oReader.IsDBNull(1))
								{
									oCode.City = oReader.GetString(1);
								}

								if (!oReader.IsDBNull(2))
								{
									oCode.County = oReader.GetString(2);
								}

								if (!oReader.IsDBNull(3))
								{
									oCode.StateProv = oReader.GetString(3);
								}

								if (!oReader.IsDBNull(4))
								{
									oCode.Country = oReader.GetString(4);
								}

								oResult.Add(oCode);
							}
						}
					}
				}

                return oResult;
            }
        }

		/// <summary>
		/// Retrieves list of postal codes from centerpoint2 db based on PostalCode
		/// </summary>
		public DataSet GetPostalCodes(string PostalCode)
		{
			string sSQL;
			DbDataAdapter oAdapter;
			DbCommand oCmd;
			DataSet oResult;
		
			// Matches PostalCode exactly through a parameter and returns every column of
			// PostalCodeMaster for the matching rows.
			sSQL = "select * from PostalCodeMaster where PostalCode = @PostalCode";

		    using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
		    {
		        // Opening the connection happens outside the try below, so a failure to connect
		        // reaches the caller as an exception.
		        oConn.Open();

                using (oCmd = DBFactory.GetCommand(sSQL, oConn))
                {
                    oCmd.CommandType = CommandType.Text;
                    // A null argument is sent as an empty string, so the query matches only rows
                    // with an empty PostalCode.
                    AddTextParameter(oCmd, "@PostalCode", PostalCode ?? string.Empty);

                    oResult = new DataSet();

                    // If Fill throws before it has created the PostalCodeMaster table, the catch
                    // adds an empty table with that name. Callers that look the table up by name
                    // then get an empty table instead of an exception.
                    try
                    {
                        using (oAdapter = DBFactory.GetDataAdapter(oCmd))
                        {
                            oAdapter.Fill(oResult, "PostalCodeMaster");
                        }
                    }
                    catch
                    {
                        oResult.Tables.Add("PostalCodeMaster");
                    }
                }
		    }

            return oResult;
		}

        /// <summary>
        /// Creates the parameter through command.CreateParameter, so its type matches whatever
        /// provider built the command. The parameter is typed as String and its value is passed
        /// through unchanged. Every caller in this class replaces null with an empty string first.
        /// </summary>
        private static void AddTextParameter(DbCommand command, string name, string value)
        {
            DbParameter oParam = command.CreateParameter();
            oParam.ParameterName = name;
            oParam.DbType = DbType.String;
            oParam.Value = value;
            command.Parameters.Add(oParam);
        }

        /// <summary>
        /// Checks a requested column name against the real columns of tableName and returns the
        /// table's own spelling. CommandBehavior.SchemaOnly returns column metadata without reading
        /// any rows. For example, asking for "name" on a table whose column is "Name" returns
        /// "Name". A name that matches no column throws ArgumentException.
        /// GetCLSNameValuesFromSQLToAccessTables relies on this so that only real column names
        /// reach its SQL text.
        /// </summary>
        private static string ResolveColumnName(IDbConnection conn, string tableName, string columnName)
        {
            using (DbCommand oSchemaCmd = DBFactory.GetCommand("SELECT * FROM " + tableName, conn))
            {
                using (DbDataReader oReader = oSchemaCmd.ExecuteReader(CommandBehavior.SchemaOnly))
                {
                    // The scan is linear and case-insensitive, so when two columns differ only in
                    // case, the first one in schema order wins.
                    for (int i = 0; i < oReader.FieldCount; i++)
                    {
                        if (string.Equals(oReader.GetName(i), columnName, StringComparison.OrdinalIgnoreCase))
                        {
                            return oReader.GetName(i);
                        }
                    }
                }
            }

            // The exception is thrown after the schema reader and command have been disposed by
            // their using blocks.
            throw new ArgumentException("Unknown column: " + columnName, "columnName");
        }


        /// <summary>
        /// Fills a MessageQueue table under m_oLockObject, newest message first. It chooses one of
        /// four queries: all users or only gUserID, and either the encrypted or the plain username
        /// column. The LEFT OUTER JOIN keeps messages that have no processing-error row, while the
        /// INNER JOIN with users drops messages whose UserID has no users row. A message with
        /// several error rows appears once for each of them.
        /// </summary>
        public DataSet GetAllMessages(bool LimitByUser)
        {
            lock (m_oLockObject)
            {
                string sSQL;

                sSQL = string.Empty;
                DbCommand oCmd;
                DataSet oResult;
                DbDataAdapter oAdapter;

                DbConnection conn = this.GetDBConnection();

                // only get messages for this user
                if (LimitByUser)
                {
                    if (m_bHaveNewUserNameFormat)
                    {
                        // Selecting usernameenc with the alias username gives both username
                        // formats the same result column name for callers. The outer join is
                        // wrapped in parentheses because Access/Jet SQL requires nested
                        // parentheses around multiple joins, and SQL Server accepts the same form.
                        // SQLHelper.GetGuidSyntax writes gUserID as a GUID literal in the syntax
                        // the database type expects.
                        sSQL = "select MessageQueue.*, users.usernameenc as username,MessageQueueProcessingErrors.ErrorMessage from ((MessageQueue LEFT OUTER JOIN MessageQueueProcessingErrors on MessageQueue.MessageID=MessageQueueProcessingErrors.MessageID) INNER JOIN users ON Users.UserID = MessageQueue.UserID) WHERE MessageQueue.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + " order by MessageDate desc";

                    }
                    else
                    {
                        sSQL = "select MessageQueue.*, users.username,MessageQueueProcessingErrors.ErrorMessage from ((MessageQueue LEFT OUTER JOIN MessageQueueProcessingErrors on MessageQueue.MessageID=MessageQueueProcessingErrors.MessageID) INNER JOIN users ON Users.UserID = MessageQueue.UserID) WHERE MessageQueue.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + " order by MessageDate desc";
                    }
                }
                else
                {
                    // These two variants match the ones above except that they have no WHERE
                    // clause, so every user's messages are returned.
                    if (m_bHaveNewUserNameFormat)
                    {
                        sSQL = "select MessageQueue.*, users.usernameenc as username,MessageQueueProcessingErrors.ErrorMessage from ((MessageQueue LEFT OUTER JOIN MessageQueueProcessingErrors on MessageQueue.MessageID=MessageQueueProcessingErrors.MessageID) INNER JOIN users ON Users.UserID = MessageQueue.UserID) ORDER BY MessageDate desc";

                    }
                    else
                    {
                        sSQL = "select MessageQueue.*, users.username,MessageQueueProcessingErrors.ErrorMessage from ((MessageQueue LEFT OUTER JOIN MessageQueueProcessingErrors on MessageQueue.MessageID=MessageQueueProcessingErrors.MessageID) INNER JOIN users ON Users.UserID = MessageQueue.UserID) ORDER BY MessageDate desc";
                    }

                }

                oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn);
                oCmd.CommandType = CommandType.Text;

                using (oAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCmd))
                {
                    oResult = new DataSet();
                    // Fill opens the connection itself if needed and writes the rows into a table
                    // named MessageQueue inside the new DataSet.
                    oAdapter.Fill(oResult, "MessageQueue");
                }

                this.CloseDBConnection(conn);

                return oResult;
            }
        }

        /// <summary>
        /// Returns true when at least one clients row has this ID. The query selects only the
        /// constant 1, so no column data is read. The using block disposes the connection directly
        /// instead of passing it to CloseDBConnection.
        /// </summary>
        public bool DoesClientRecordExist(System.Guid clientID)
        {
            bool result = false;
            using (DbConnection oConn = this.GetDBConnection())
            {
                using (DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, @"select 1 from clients where clientid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, clientID), oConn))
                {
                    using (DbDataReader oReader = oCommand.ExecuteReader())
                    {
                        if (oReader.Read()) result = true;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Returns the MarkupType of the specified client from the database
        /// </summary>
        /// <param name="ClientID">ID of the client</param>
        /// <returns>0 if no markup type has been specified
        /// 1 for MarkupType.Cost
        /// 2 for MarkupType.Margin</returns>
        public MarkupTypes GetClientMarkupType(System.Guid ClientID)
        {
            MarkupTypes oResult = MarkupTypes.Neither;
            DbConnection oConn = this.GetDBConnection();
            // Here the GUID is written with ToString inside single quotes rather than through
            // SQLHelper.GetGuidSyntax, so the literal has the same form whatever the database type
            // is.
            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, "select markuptype from clients where clientid = '" + ClientID.ToString() + "'", oConn);
            DbDataReader oReader = oCommand.ExecuteReader();

            // No client row and a null markup type both leave MarkupTypes.Neither.
            if (oReader.Read())
            {
                if (oReader[0] != System.DBNull.Value)
                {
                    // GetInt32 requires the markuptype column to be stored as a 32-bit integer.
                    // The cast to MarkupTypes succeeds even for numbers that have no named enum
                    // member.
                    oResult = (MarkupTypes)oReader.GetInt32(0);
                }
                else
                {
                    oResult = MarkupTypes.Neither;
                }
            }

            // The reader is closed before the connection it runs on is released.
            oReader.Close();
            CloseDBConnection(oConn);
            return oResult;
        }

        /// <summary>
        /// ExecuteScalar returns the first column of the first row. It returns null when no client
        /// row exists and DBNull when the status is null. Both cases leave default(StatusTypes),
        /// which is the enum value 0.
        /// </summary>
        public StatusTypes GetClientStatus(System.Guid ClientID)
        {
            StatusTypes oResult = default(StatusTypes);

            string strSQL = "select clients.status from clients where clientid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ClientID);
            using (var oConn = this.GetDBConnection())
            {
                using (var oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, oConn))
                {
                    oCommand.CommandType = CommandType.Text;

                    object obj = oCommand.ExecuteScalar();

                    // Convert.ToInt32 also accepts smaller or wider numeric column types before
                    // the value is cast to StatusTypes.
                    if (obj != null && obj != DBNull.Value)
                        oResult = (StatusTypes)Convert.ToInt32(obj);
                }
            }

            return oResult;
        }

        /// <summary>
        /// Gets a list of customer's payment terms
        /// </summary>
        /// <param name="ClientID">client id to get payment terms for</param>
        /// <returns>List of payment terms. Empty list if not found</returns>
        public DealerCustomerPaymentTermList GetDealerCustomerPaymentTerms(System.Guid ClientID)
        {
            DealerCustomerPaymentTermList oResult = new DealerCustomerPaymentTermList();

            DbConnection oConn = this.GetDBConnection();
            string strSQL = "select DealerCustomerPaymentTerms.PaymentTermsID from DealerCustomerPaymentTerms ";
            strSQL += " inner join DealerCustomerPaymentTermsList on DealerCustomerPaymentTermsList.PaymentTermsID = DealerCustomerPaymentTerms.PaymentTermsID ";
            // Only terms linked to this client through DealerCustomerPaymentTermsList are
            // returned, ordered by PaymentTermCode, and the order of ids read here is the order of
            // the result list.
            strSQL += " where DealerCustomerPaymentTermsList.clientID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ClientID) + " ORDER BY DealerCustomerPaymentTerms.PaymentTermCode ASC";

            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, oConn);
            oCommand.CommandType = CommandType.Text;

            DbDataReader oReader = oCommand.ExecuteReader();
            while (oReader.Read())
            {
                // For each id, GetDealerCustomerPaymentTerm runs a second query through its own
                // GetDBConnection call while this reader is still open. N linked terms therefore
                // cost N+1 queries.
                oResult.Add(GetDealerCustomerPaymentTerm(oReader.GetInt32(0)));
            }
            oReader.Close();

            CloseDBConnection(oConn);

            return oResult;
        }

        /// <summary>
        /// Gets a specific payment term
        /// </summary>
        /// <param name="paymentTermID">payment term id to retrieve</param>
        /// <returns>DealerCustomerPaymentTerm object</returns>
        public DealerCustomerPaymentTerm GetDealerCustomerPaymentTerm(int paymentTermID)
        {
            string strSQL;

            DealerCustomerPaymentTerm oResult = new DealerCustomerPaymentTerm();

            DbConnection oConn = this.GetDBConnection();

            // The ID is an int, so its text form holds only digits and an optional minus sign.
            strSQL = "select DealerCustomerPaymentTerms.* from DealerCustomerPaymentTerms where PaymentTermsID = " + paymentTermID.ToString();

            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, oConn);
            oCommand.CommandType = CommandType.Text;

            DbDataReader oReader = oCommand.ExecuteReader();
            // When no row matches, the method returns a new DealerCustomerPaymentTerm with default
            // values, not null.
            if (oReader.Read())
            {
                // PaymentTermsID is read with a direct cast and no null check, so the column must
                // hold a non-null Int32.
                oResult.PaymentTermsID = (int)oReader["PaymentTermsID"];
                if (oReader["PaymentTermCode"] != System.DBNull.Value)
                {
                    // The string casts for the code, description and the two value columns require
                    // text columns, while the type and flag columns go through Convert so they
                    // accept any numeric storage.
                    oResult.PaymentTermCode = (string)oReader["PaymentTermCode"];
                }
                if (oReader["PaymentTermDesc"] != System.DBNull.Value)
                {
                    oResult.PaymentTermDesc = (string)oReader["PaymentTermDesc"];
                }
                if (oReader["StdFlag"] != System.DBNull.Value)
                {
                    // Convert.ToBoolean treats a bit or boolean value directly and any nonzero
                    // number as true.
                    oResult.StdFlag = Convert.ToBoolean(oReader["StdFlag"]);
                }
                if (oReader["DueType"] != System.DBNull.Value)
                {
                    // DueType, DiscountType and DiscountAmtType are stored as numbers and cast to
                    // their enums. DueValue and DiscountValue stay as raw strings.
                    oResult.DueType = (DueTypes)Convert.ToInt32(oReader["DueType"]);
                }
                if (oReader["DueValue"] != System.DBNull.Value)
                {
                    oResult.DueValue = (string)oReader["DueValue"];
                }
                if (oReader["DiscountType"] != System.DBNull.Value)
                {
                    oResult.DiscountType = (DiscountTypes)Convert.ToInt32(oReader["DiscountType"]);
                }
                if (oReader["DiscountValue"] != System.DBNull.Value)
                {
                    oResult.DiscountValue = (string)oReader["DiscountValue"];
                }
                if (oReader["DiscountAmtType"] != System.DBNull.Value)
                {
                    oResult.DiscountAmtType = (DiscountAmountTypes)Convert.ToInt32(oReader["DiscountAmtType"]);
                }
                if (oReader["DiscountAmtValue"] != System.DBNull.Value)
                {
                    oResult.DiscountAmtValue = Convert.ToDouble(oReader["DiscountAmtValue"]);
                }
                if (oReader["PrePaid"] != System.DBNull.Value)
                {
                    oResult.PrePaid = Convert.ToBoolean(oReader["PrePaid"]);
                }
            }
            oReader.Close();

            CloseDBConnection(oConn);

            return oResult;
        }

        /// <summary>
        /// Returns the ShipEMail of a contact row for the client, or an empty string when there is
        /// no contact or the value is null. With several contacts, only the first row returned by
        /// the unordered query is used.
        /// </summary>
        public string GetCustomerEmail(Guid clientID)
        {
            string oResult = "";

            string strSQL = " SELECT ShipEMail FROM Contacts WHERE ClientID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, clientID);
            using (var oConn = this.GetDBConnection())
            {
                using (var oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, oConn))
                {
                    oCommand.CommandType = CommandType.Text;

                    object obj = oCommand.ExecuteScalar();

                    if (obj != null && obj != DBNull.Value)
                        oResult = Convert.ToString(obj);
                }

                // The connection is closed explicitly and then disposed by the using block.
                // Dispose after Close is allowed on ADO.NET connections.
                oConn.Close();
            }

            return oResult;
        }

        /// <summary>
        /// Returns a ClientTaxCode object based on the TaxCode ID
        /// </summary>
        /// <param name="ID">The TaxCode ID</param>
        /// <returns>A ClientTaxCode object based on the TaxCode ID</returns>
        public ClientTaxCode GetClientTaxCode(int ID)
        {
            // The lookup is checked twice: first without a lock as a fast path, then again under
            // m_oLockObject. A thread that waited on the lock then finds the entry the previous
            // thread cached and skips the query.
            ClientTaxCode oReturn = new ClientTaxCode();
            if (m_oDataAccessCache != null)
            {
                if (m_oDataAccessCache.TaxCode.ContainsKey(ID))
                {
                    oReturn = m_oDataAccessCache.TaxCode[ID];
                    return oReturn;
                }
            }

            lock (m_oLockObject)
            {
                if (m_oDataAccessCache != null)
                {
                    if (m_oDataAccessCache.TaxCode.ContainsKey(ID))
                    {
                        oReturn = m_oDataAccessCache.TaxCode[ID];
                        return oReturn;
                    }
                }

                IDbConnection oTaxConn;
                // m_eTaxCodeLocation decides whether the ClientsTaxCodes table is read from the
                // centerpoint2 store or from the main database connection.
                if (m_eTaxCodeLocation != ClientTaxCodeLocations.ClientsDb)
                {
					oTaxConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath);
				}
                else
                {
                    IDbConnection oConn = this.GetDBConnection();
                    oTaxConn = oConn;
                }

                // The using block disposes whichever connection was chosen, including the one
                // returned by GetDBConnection.
                using (oTaxConn)
                {
                    // A null connection skips the query, and the method returns an empty
                    // ClientTaxCode that is not cached.
                    if (oTaxConn != null)
                    {
                        // The connection is opened only if it is not already open, since the main
                        // database connection may be handed back already open.
                        if (oTaxConn.State != ConnectionState.Open)
                        {
                            oTaxConn.Open();
                        }

                        // The integer ID is written into the SQL text. ConvertToClientTaxCode maps
                        // the selected columns, including group names and surtax fields, from the
                        // single matching row.
                        using (DbCommand oCommand = DBFactory.GetCommand(@"SELECT ID, Name, City, County, State, CityRate, StateRate, CountyRate, OtherRate, TaxExemptType, 
										CityGroup, StateGroup, CountyGroup, OtherGroup, ShippingTaxableDefault, HandlingTaxableDefault, MiscTaxableDefault, GroupOneName, 
										GroupTwoName, GroupTwoMultiplicative, 
										SurtaxRate, SurtaxLimit 
										FROM ClientsTaxCodes WHERE ID = " + ID.ToString(), oTaxConn))
                        {
                            oCommand.CommandType = CommandType.Text;

                            using (DbDataReader oReader = oCommand.ExecuteReader())
                            {
                                if (oReader.Read())
                                {
                                    oReturn = ConvertToClientTaxCode(oReader);
                                }
                                else
                                {
                                    // A missing ID produces an empty ClientTaxCode. This empty
                                    // object is cached below as well, so later calls for the same
                                    // ID return it without querying again.
                                    oReturn = new ClientTaxCode();
                                }
                            }

                            // Cache writes take m_oCacheLockObject, and the ContainsKey check
                            // keeps Add from being called twice for the same ID.
                            lock (m_oCacheLockObject)
                            {
                                if (m_oDataAccessCache != null)
                                {
                                    if (!m_oDataAccessCache.TaxCode.ContainsKey(ID))
                                    {
                                        m_oDataAccessCache.TaxCode.Add(ID, oReturn);
                                    }
                                }

                                return oReturn;
                            }
                        }
                    }

                    return oReturn;
                }
            }
        }

        /// <summary>
        /// Returns the client's ClientTaxCodeID, or -1 when no client row exists or the column is
        /// null. The direct int cast requires an Int32 column. The connection is closed with Close
        /// rather than CloseDBConnection.
        /// </summary>
        public int GetDefaultClientTaxCodeID(Guid ClientID)
        {
            int orderID = -1;
            string sSQL;
            var conn = GetDBConnection();

            sSQL = "SELECT ClientTaxCodeID FROM Clients WHERE ClientID = '" + ClientID.ToString() + "'";

            DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn);
            oCmd.CommandType = CommandType.Text;

            DbDataReader readData = oCmd.ExecuteReader();

            if (readData.Read())
            {
                if (readData[0] != DBNull.Value)
                {
                    orderID = (int)readData[0];
                }
            }
            readData.Close();
            conn.Close();

            return orderID;
        }

        /// <summary>
        /// Returns the client's CustomUpcharge as a float, or 0 when the client is missing or the
        /// value is null. Convert.ToSingle accepts decimal or double storage; for example, a
        /// decimal 12.5 becomes 12.5f, and digits beyond float precision are lost.
        /// </summary>
        public float GetCustomUpchargeForClient(Guid ClientID)
        {
            float dCustomUpcharge = 0;
            string sSQL;
            var conn = GetDBConnection();

            sSQL = "SELECT CustomUpcharge FROM Clients WHERE ClientID = '" + ClientID.ToString() + "'";

            DbCommand oCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn);
            oCmd.CommandType = CommandType.Text;

            DbDataReader readData = oCmd.ExecuteReader();

            if (readData.Read())
            {
                if (readData[0] != DBNull.Value)
                {
                    dCustomUpcharge = Convert.ToSingle(readData[0]);
                }
            }
            readData.Close();
            conn.Close();

            return dCustomUpcharge;
        }

        /// <summary>
        /// Reads the POHeaderStatusCodes table, ordered by name, into a POLineItemStatusCodeList,
        /// the same list type used for line-item codes. A null connection yields an empty list.
        /// Failing to open the connection reaches the caller.
        /// </summary>
        public POLineItemStatusCodeList GetPOHeaderStatusCodes()
        {
            DbCommand oCommand;
            POLineItemStatusCodeList oResult = new POLineItemStatusCodeList();

			using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
			{
				try
				{
					if (oConn != null)
					{
						oConn.Open();

						// Any exception while running or reading the query is caught, so the
						// caller gets the codes read before the failure, possibly none.
						try
						{
							using (oCommand = DBFactory.GetCommand("SELECT ID, Name FROM POHeaderStatusCodes order by name", oConn))
							{
								oCommand.CommandType = CommandType.Text;
								using (DbDataReader oReader = oCommand.ExecuteReader())
								{
									while (oReader.Read())
									{
										POLineItemStatusCode oCode = new POLineItemStatusCode();

										oCode.ID = oReader.GetInt32(0);
										// GetString needs a non-null text Name. A null Name
										// throws, and here that exception ends up in the empty
										// catch.
										oCode.Name = oReader.GetString(1);
										oResult.Add(oCode);
									}
								}
							}
						}
						catch
						{
						}
					}
				}
				finally
				{
					if (oConn != null)
					{
						oConn.Dispose();
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Has the same shape as GetPOHeaderStatusCodes but reads POLineItemStatusCodes and has no
        /// inner catch, so query and read errors reach the caller.
        /// </summary>
        public POLineItemStatusCodeList GetPOLineItemStatusCodes()
        {
            DbCommand oCommand;
            POLineItemStatusCodeList oResult = new POLineItemStatusCodeList();

			using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
			{
				try
				{
					if (oConn != null)
					{
						oConn.Open();

						using (oCommand = DBFactory.GetCommand("SELECT ID, Name FROM POLineItemStatusCodes order by name", oConn))
						{
							oCommand.CommandType = CommandType.Text;

							using (DbDataReader oReader = oCommand.ExecuteReader())
							{
								while (oReader.Read())
								{
									POLineItemStatusCode oCode = new POLineItemStatusCode();

									oCode.ID = oReader.GetInt32(0);
									oCode.Name = oReader.GetString(1);
									oResult.Add(oCode);
								}
							}
						}
					}
				}
				finally
				{
					if (oConn != null)
					{
						oConn.Dispose();
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Builds name/value pairs from the centerpoint2 table named by the tableToQuery enum
        /// value, ordered by the value column. For example, nameColumn "name" and valueColumn "id"
        /// on a table with columns ID and Name resolve to SELECT ID, Name FROM that table ORDER BY
        /// ID. An unknown column name throws ArgumentException before the main query runs.
        /// </summary>
        public clsNameValueList GetCLSNameValuesFromSQLToAccessTables(CLSNameValueSQLToAccessTables tableToQuery, string nameColumn, string valueColumn)
        {
            DbCommand oCommand;
            clsNameValueList oResult = new clsNameValueList();

			using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
			{
				try
				{
					if (oConn != null)
					{
						oConn.Open();

						// Each call to ResolveColumnName runs its own schema-only query on the
						// open connection, so every call to this method makes two extra round
						// trips before reading any data.
						valueColumn = ResolveColumnName(oConn, tableToQuery.ToString(), valueColumn);
						nameColumn = ResolveColumnName(oConn, tableToQuery.ToString(), nameColumn);

						using (oCommand = DBFactory.GetCommand("SELECT " + valueColumn + ", " + nameColumn + 
							" FROM " + tableToQuery.ToString() + " ORDER BY " + valueColumn, oConn))
						{
							oCommand.CommandType = CommandType.Text;

							using (DbDataReader oReader = oCommand.ExecuteReader())
							{
								while (oReader.Read())
								{
									clsNameValue oNameValue = new clsNameValue();

									// Both columns are read by their resolved names and turned
									// into text with ToString. Numbers become their string form,
									// and DBNull becomes an empty string.
									oNameValue.Value = oReader[valueColumn].ToString();
									oNameValue.Name = oReader[nameColumn].ToString();

									oResult.Add(oNameValue);
								}
							}
						}
					}
				}
				finally
				{
					if (oConn != null)
					{
						oConn.Dispose();
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Returns every RapidResponseCategories row as an ID and name pair, sorted by name.
        /// GetInt32 and GetString require a non-null integer ID and a non-null text Name.
        /// </summary>
        public RapidResponseCategoryList GetRapidResponseCategories()
        {
            DbCommand oCommand;
            RapidResponseCategoryList oResult = new RapidResponseCategoryList();

			using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
			{
				try
				{
					if (oConn != null)
					{
						oConn.Open();

						using (oCommand = DBFactory.GetCommand("SELECT ID, Name FROM RapidResponseCategories ORDER BY Name", oConn))
						{
							oCommand.CommandType = CommandType.Text;

							using (DbDataReader oReader = oCommand.ExecuteReader())
							{
								while (oReader.Read())
								{
									RapidResponseCategory oCategory = new RapidResponseCategory();

									oCategory.ID = oReader.GetInt32(0);
									oCategory.Name = oReader.GetString(1);
									oResult.Add(oCategory);
								}
							}
						}
					}
				}
				finally
				{
					if (oConn != null)
					{
						oConn.Dispose();
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Returns the distinct categories that share at least one RapidResponseHierarchy row with
        /// the given reason, sorted by name. A null reason returns an empty list without opening a
        /// connection.
        /// </summary>
        public RapidResponseCategoryList GetRapidResponseCategoriesByRapidResponseReason(RapidResponseReason RRReason)
        {
            RapidResponseCategoryList oResult = new RapidResponseCategoryList();

            if (RRReason != null)
            {
				string sSQL;
				RapidResponseCategory oCategory;

				using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
				{
					try
					{
						// The provider type is read from the connection so that the join shape
						// below can be chosen.
						DataProviderType dataProviderType = DBFactory.GetDataProviderTypeFromConnection(oConn);

						if (oConn != null)
						{
							oConn.Open();

							#region JET/MSSql SQL-Queries
							// The SQL Server form nests the reason join inside parentheses; the
							// other form wraps the first join in parentheses.
							if (dataProviderType == DataProviderType.SqlServer)
							{
								// Both SQL shapes return the same rows. DISTINCT collapses a
								// category that appears in several hierarchy rows for the same
								// reason. For example, a reason with ID 7 produces WHERE
								// RRReasons.ID = 7.
								sSQL = "SELECT DISTINCT RRCat.ID, RRCat.Name FROM " +
									"RapidResponseCategories AS RRCat INNER JOIN " +
									"(RapidResponseHierarchy AS RRHierarchy INNER JOIN RapidResponseReasons AS RRReasons ON RRReasons.ID = RRHierarchy.RapidResponseReasonID) " +
									"ON RRHierarchy.RapidResponseCategoryID = RRCat.ID " +
									"WHERE RRReasons.ID = " + RRReason.ID.ToString() +
									" ORDER BY RRCat.Name";
							}
							else
							{
								sSQL = "SELECT DISTINCT RRCat.ID, RRCat.Name FROM " +
									"(RapidResponseCategories AS RRCat INNER JOIN " +
									"RapidResponseHierarchy AS RRHierarchy ON RRHierarchy.RapidResponseCategoryID = RRCat.ID) " +
									"INNER JOIN RapidResponseReasons AS RRReasons ON RRReasons.ID = RRHierarchy.RapidResponseReasonID " +
									"WHERE RRReasons.ID = " + RRReason.ID.ToString() +
									" ORDER BY RRCat.Name";
							}
							#endregion

							using (DbCommand oCommand = DBFactory.GetCommand(sSQL, oConn))
							{
								oCommand.CommandType = CommandType.Text;
								using (DbDataReader oReader = oCommand.ExecuteReader())
								{
									while (oReader.Read())
									{
										oCategory = new RapidResponseCategory();
										oCategory.ID = oReader.GetInt32(0);
										oCategory.Name = oReader.GetString(1);
										oResult.Add(oCategory);
									}
								}
							}
						}
					}
					finally
					{
						if (oConn != null)
						{
							oConn.Dispose();
						}
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Returns every RapidResponseReasons row sorted by name. The using block alone disposes
        /// the connection, and a null connection gives an empty list.
        /// </summary>
        public RapidResponseReasonList GetRapidResponseReasons()
        {
            DbCommand oCommand;
            RapidResponseReasonList oResult = new RapidResponseReasonList();

			using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
			{
				// open the database
				if (oConn != null)
				{
					oConn.Open();

					using (oCommand = DBFactory.GetCommand("SELECT ID, Name FROM RapidResponseReasons ORDER BY Name", oConn))
					{
						oCommand.CommandType = CommandType.Text;

						using (DbDataReader oReader = oCommand.ExecuteReader())
						{
							while (oReader.Read())
							{
								RapidResponseReason oReason = new RapidResponseReason();

								oReason.ID = oReader.GetInt32(0);
								oReason.Name = oReader.GetString(1);
								oResult.Add(oReason);
							}
						}
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Returns every RapidResponseTypes row sorted by name, following the same pattern as
        /// GetRapidResponseReasons.
        /// </summary>
        public RapidResponseTypeList GetRapidResponseTypes()
        {
            DbCommand oCommand;
            RapidResponseTypeList oResult = new RapidResponseTypeList();

			using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
			{

				// open the database
				if (oConn != null)
				{
					oConn.Open();

					using (oCommand = DBFactory.GetCommand("SELECT ID, Name FROM RapidResponseTypes ORDER BY Name", oConn))
					{
						oCommand.CommandType = CommandType.Text;

						using (DbDataReader oReader = oCommand.ExecuteReader())
						{
							while (oReader.Read())
							{
								RapidResponseType oType = new RapidResponseType();
 
								oType.ID = oReader.GetInt32(0);
								oType.Name = oReader.GetString(1);
								oResult.Add(oType);
							}
						}
					}
				}
			}

            return oResult;
        }

        /// <summary>
        /// Returns the distinct types whose hierarchy rows link them to both the given reason and
        /// the given category. For example, reason 3 and category 5 return only types from rows
        /// that carry reason ID 3 and category ID 5. If either argument is null, the method returns
        /// an empty list without querying.
        /// </summary>
        public RapidResponseTypeList GetRapidResponseTypesByRapidResponseReasonAndRapidResponseCategory(
            RapidResponseReason RRReason, RapidResponseCategory RRCategory)
        {
            RapidResponseTypeList oResult = new RapidResponseTypeList();

            if (RRCategory != null && RRReason != null)
            {
                RapidResponseType oType;

				using (IDbConnection oConn = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
				{
					if (oConn != null)
					{
						oConn.Open();

						// Unlike the category query, this one uses the single parenthesized join
						// chain required by Access/Jet SQL for every provider. SQL Server also
						// accepts that form.
						using (DbCommand oCommand = DBFactory.GetCommand(
							"SELECT DISTINCT RRType.ID, RRType.Name " +
							"FROM ((RapidResponseTypes AS RRType INNER JOIN RapidResponseHierarchy AS RRHierarchy ON RRHierarchy.RapidResponseTypeID = RRType.ID) " +
							"INNER JOIN RapidResponseCategories AS RRCat ON RRCat.ID = RRHierarchy.RapidResponseCategoryID) " +
							"INNER JOIN RapidResponseReasons AS RRReasons ON RRReasons.ID = RRHierarchy.RapidResponseReasonID " +
							"WHERE RRReasons.ID = " + RRReason.ID.ToString() +
							" AND RRCat.ID = " + RRCategory.ID.ToString() +
							" ORDER BY RRType.Name", oConn))
						{
							oCommand.CommandType = CommandType.Text;
							using (DbDataReader oReader = oCommand.ExecuteReader())
							{
								while (oReader.Read())
								{
									oType = new RapidResponseType();
									oType.ID = oReader.GetInt32(0);
									oType.Name = oReader.GetString(1);
									oResult.Add(oType);
								}
							}
						}
					}
				}
			}

            return oResult;
        }
    }
}
