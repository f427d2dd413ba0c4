/*
 * Loads lookup lists (purchase order status codes, rapid response categories, reasons and types,
 * client tax codes, dealer payment terms and a client's custom upcharge) and saves or deletes pay
 * terms, sales territories, order types, business segments and client tax codes. Every database
 * step runs inside a delegate handed to m_oRetry.ExecuteWithRetry. Reads receive only a
 * connection; writes receive a connection and a transaction, and several of them call
 * UpdateUsersLastServerUpdate inside that same delegate. After the delegate returns, a write
 * checks a flag in AppConfig.DataSyncConfiguration and, if it is set, passes the saved object or
 * deleted ID to a matching Send method. Single and list tax code reads share
 * ConvertToClientTaxCode to map a reader row.
 */
using System;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Reads every row of POLineItemStatusCodes with no ORDER BY, so the list follows whatever
        /// order the server returns. Column 0 is read as an int and column 1 with GetString, which
        /// throws on a NULL Name. An empty table yields an empty list, not null.
        /// </summary>
        public override POLineItemStatusCodeList GetPOLineItemStatusCodes()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                POLineItemStatusCodeList poStatusCodes = new POLineItemStatusCodeList();

                using (SqlCommand cmd = new SqlCommand(@"SELECT ID, Name FROM POLineItemStatusCodes", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            POLineItemStatusCode poStatusCode = new POLineItemStatusCode();
                            poStatusCode.ID = reader.GetInt32(0);
                            poStatusCode.Name = reader.GetString(1);
                            poStatusCodes.Add(poStatusCode);
                        }
                    }
                }

                return poStatusCodes;
            });
        }

        /// <summary>
        /// Same read as GetPOLineItemStatusCodes but against POHeaderStatusCodes; header codes come
        /// back in the same POLineItemStatusCodeList and POLineItemStatusCode types.
        /// </summary>
        public override POLineItemStatusCodeList GetPOHeaderStatusCodes()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                POLineItemStatusCodeList poStatusCodes = new POLineItemStatusCodeList();

                using (SqlCommand cmd = new SqlCommand(@"SELECT ID, Name FROM POHeaderStatusCodes", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            POLineItemStatusCode poStatusCode = new POLineItemStatusCode();
                            poStatusCode.ID = reader.GetInt32(0);
                            poStatusCode.Name = reader.GetString(1);
                            poStatusCodes.Add(poStatusCode);
                        }
                    }
                }

                return poStatusCodes;
            });
        }

		/// <summary>
		/// Upserts one pay term through a DataSet: the row for PayTermsID is loaded, edited or
		/// created, and the adapter's Update then writes it as an UPDATE or an INSERT.
		/// </summary>
		public override void SavePayTerm(PayTerms payTerm)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				DataSet payTermDS = null;
				DataRow payTermDR;
				bool UpdateRow = false;

				using (SqlCommand sqlQuery = new SqlCommand("SELECT PayTerms.* FROM PayTerms where PayTermsID = '" + payTerm.PayTermsID.ToString() + "'", conn, trans))
				{
					sqlQuery.CommandType = CommandType.Text;
					sqlQuery.CommandTimeout = CommandTimeOut;

					SqlDataAdapter payTermDA = new SqlDataAdapter(sqlQuery);
					// The command builder derives the INSERT and UPDATE statements from the
					// SELECT. AddWithKey loads the table's key into the schema, which the builder
					// needs before it can generate an UPDATE for the existing row.
					SqlCommandBuilder payTermBuilder = new SqlCommandBuilder(payTermDA);
					payTermDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;

					payTermDS = new DataSet();
                    payTermDA.Fill(payTermDS, "PayTerms");


                    // A found row is edited in place. Otherwise NewRow creates a detached row that
                    // only joins the table when Rows.Add runs below.
                    if (payTermDS.Tables[0].Rows.Count > 0)
                    {
                        payTermDR = payTermDS.Tables[0].Rows[0];
                        UpdateRow = true;
                    }
                    else
                    {
                        payTermDR = payTermDS.Tables[0].NewRow();
                        UpdateRow = false;
                    }

                    payTermDR["PayTermsID"] = payTerm.PayTermsID;
                    payTermDR["PayTermsCode"] = payTerm.PayTermsCode;
                    // The bool is stored as an int: true becomes 1 and false becomes 0.
                    payTermDR["AlwaysVisible"] = Convert.ToInt32(payTerm.AlwaysVisible);

                    // Abbrev, Terms and Notes must not be null because Trim is called on them.
                    // Blank or whitespace-only text is stored as NULL. Other text is stored
                    // untrimmed, so " Net 30 " keeps its spaces.
                    if (payTerm.Abbrev.Trim().Length > 0)
                    {
                        payTermDR["Abbrev"] = payTerm.Abbrev;
                    }
                    else
                    {
                        payTermDR["Abbrev"] = DBNull.Value;
                    }

                    if (payTerm.Terms.Trim().Length > 0)
                    {
                        payTermDR["Terms"] = payTerm.Terms;
                    }
                    else
                    {
                        payTermDR["Terms"] = DBNull.Value;
                    }

                    if (payTerm.Notes.Trim().Length > 0)
                    {
                        payTermDR["Notes"] = payTerm.Notes;
                    }
                    else
                    {
                        payTermDR["Notes"] = DBNull.Value;
                    }

					payTermDR["DiscountPct"] = payTerm.DiscountPct;
					payTermDR["DiscountDay"] = payTerm.DiscountDay;
                    payTermDR["InvoiceDay"] = payTerm.InvoiceDay;

					// A new row must be added to the table before Update runs. Without this step a
					// new pay term would not be written, because Update only sends rows that
					// belong to the table.
					if (!UpdateRow)
						payTermDS.Tables[0].Rows.Add(payTermDR);

					payTermDA.Update(payTermDS, "PayTerms");

					// Runs inside the same transaction delegate, after the pay term row has been
					// written.
					UpdateUsersLastServerUpdate(conn, false, trans);
				}
			});

                // The ERP notification runs after the database delegate and outside its
                // transaction. It is sent only when SyncQuoteHeaderFieldDataToERP is set.
                if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP)
                {
		        SendPayTermsUpdate(payTerm);
                }
		}

		public override void SaveSalesTerritory(SalesTerritory salesTerritory)
		{
			// One batch does the upsert. If a row with @ID exists, its Name is updated and @ID is
			// selected back. Otherwise a row is inserted, @ID is ignored, and SCOPE_IDENTITY()
			// returns the identity value the table assigned.
			const string sQuery = @"  IF EXISTS (SELECT TOP 1 ID FROM SalesTerritories WHERE ID = @ID)
                                BEGIN
	                                UPDATE SalesTerritories SET Name = @Name WHERE ID = @ID
	                                SELECT @ID
                                END
                                ELSE
                                BEGIN
	                                INSERT INTO SalesTerritories (Name) VALUES (@Name)
	                                SELECT SCOPE_IDENTITY()
                                END";

			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand command = new SqlCommand(sQuery, conn, trans))
				{
					command.CommandTimeout = CommandTimeOut;
					command.Parameters.AddWithValue("ID", salesTerritory.ID);
					// The name is trimmed, and a blank or whitespace-only name is sent as NULL.
					// Name itself must not be null.
					command.Parameters.AddWithValue("Name", salesTerritory.Name.Trim().Length > 0 ? salesTerritory.Name.Trim() : (object)DBNull.Value);

					// ExecuteScalar returns the single value the batch selects. Convert.ToInt32
					// also handles the numeric type that SCOPE_IDENTITY() returns. For example, an
					// ID with no matching row and the name "West" inserts a row; if the table
					// assigns 12, salesTerritory.ID becomes 12.
					object objReturnID = command.ExecuteScalar();

					if (objReturnID != null)
						salesTerritory.ID = Convert.ToInt32(objReturnID);

					UpdateUsersLastServerUpdate(conn, false, trans);
				}
			});
			// Runs after the ID has been written back, so the sync receives the database identity
			// for a newly inserted territory.
			if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP) {
			    SendSalesTerritoryUpdate(salesTerritory);
            }
		}

		/// <summary>
		/// Deletes the territory and then sets SalesTerritoryID to NULL in Clients and SalesRep.
		/// All three statements share one transaction, so these references are cleared in the same
		/// unit of work as the delete.
		/// </summary>
		public override void DeleteSalesTerritory(int salesTerritoryID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand command = new SqlCommand("DELETE FROM SalesTerritories WHERE ID = " + salesTerritoryID.ToString(), conn, trans))
					command.ExecuteNonQuery();

				using (SqlCommand command = new SqlCommand("UPDATE Clients SET SalesTerritoryID = NULL WHERE SalesTerritoryID = " + salesTerritoryID.ToString(), conn, trans))
					command.ExecuteNonQuery();

				using (SqlCommand command = new SqlCommand("UPDATE SalesRep SET SalesTerritoryID = NULL WHERE SalesTerritoryID = " + salesTerritoryID.ToString(), conn, trans))
					command.ExecuteNonQuery();

				UpdateUsersLastServerUpdate(conn, false, trans);
			});
			if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP) {
			    SendSalesTerritoryDelete(salesTerritoryID);
            }
		}

		/// <summary>
		/// Saves through the AddEditOrderTypes stored procedure. An ID of -1 marks a new order
		/// type, and only in that case is the scalar result taken as the new ID. RequiresRetention
		/// is always sent as NULL. No CommandTimeout is set, so the SqlCommand default applies
		/// rather than CommandTimeOut.
		/// </summary>
		public override void SaveOrderType(OrderType orderType)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand command = new SqlCommand("AddEditOrderTypes", conn, trans))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ID", orderType.ID);
					// DisplayName is trimmed before it is sent as @Name, and it must not be null.
					command.Parameters.AddWithValue("@Name", orderType.DisplayName.Trim());
					command.Parameters.AddWithValue("@IsDefault", orderType.IsDefault);
					command.Parameters.AddWithValue("@HardcodedType", orderType.HardcodedType);
					command.Parameters.AddWithValue("@RequiresRetention", DBNull.Value);
					command.Parameters.AddWithValue("@SecuritySetting", orderType.SecuritySetting);

					object objType = command.ExecuteScalar();

					// Existing order types keep their ID whatever the procedure returns. A DBNull
					// result also leaves a -1 ID unchanged.
					if (orderType.ID == -1 && objType != DBNull.Value)
						orderType.ID = Convert.ToInt32(objType.ToString());
				}
			});
			if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP) {
			    SendOrderTypeUpdate(orderType);
            }
		}

		/// <summary>
		/// Deletes through the DeleteOrderTypes stored procedure. No UpdateUsersLastServerUpdate
		/// call is made here, unlike the sales territory delete.
		/// </summary>
		public override void DeleteOrderType(int orderTypeID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand command = new SqlCommand("DeleteOrderTypes", conn, trans))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ID", orderTypeID);

					command.ExecuteNonQuery();
				}
			});
			if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP) {
			    SendOrderTypeDelete(orderTypeID);
            }
		}

		/// <summary>
		/// Same pattern as SaveOrderType, using AddEditBusinessSegments. An ID of -1 marks a new
		/// segment whose ID is taken from the scalar result. Name is trimmed, but Code is sent
		/// exactly as given.
		/// </summary>
		public override void SaveBusinessSegment(BusinessSegment businessSegment)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand command = new SqlCommand("AddEditBusinessSegments", conn, trans))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ID", businessSegment.ID);
					command.Parameters.AddWithValue("@Name", businessSegment.Name.Trim());
					command.Parameters.AddWithValue("@Code", businessSegment.Code);
					command.Parameters.AddWithValue("@IsDefault", businessSegment.IsDefault);
                    command.Parameters.AddWithValue("@SecuritySetting", businessSegment.SecuritySetting);

					object objID = command.ExecuteScalar();

					if (businessSegment.ID == -1 && objID != DBNull.Value)
						businessSegment.ID = Convert.ToInt32(objID.ToString());
				}
			});
			if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP) {
			    SendBusinessSegmentUpdate(businessSegment);
            }
		}

		/// <summary>
		/// Deletes through DeleteBusinessSegments and then sends the delete to the ERP when
		/// SyncQuoteHeaderFieldDataToERP is set.
		/// </summary>
		public override void DeleteBusinessSegment(int businessSegmentID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand command = new SqlCommand("DeleteBusinessSegments", conn, trans))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ID", businessSegmentID);
					command.ExecuteNonQuery();
				}
			});
			if (AppConfig.DataSyncConfiguration.SyncQuoteHeaderFieldDataToERP) {
			    SendBusinessSegmentDelete(businessSegmentID);
            }
		}

		/// <summary>
		/// Unlike the status code reads, the rapid response lists are sorted by Name in SQL. Column
		/// 0 is read as an int and column 1 as a non-null string.
		/// </summary>
		public override RapidResponseCategoryList GetRapidResponseCategories()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                RapidResponseCategoryList rapidResponseCategories = new RapidResponseCategoryList();

                using (SqlCommand command = new SqlCommand(@"SELECT ID, Name FROM RapidResponseCategories ORDER BY Name", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            RapidResponseCategory category = new RapidResponseCategory();
                            category.ID = reader.GetInt32(0);
                            category.Name = reader.GetString(1);
                            rapidResponseCategories.Add(category);
                        }
                    }
                }

                return rapidResponseCategories;
            });
        }

        /// <summary>
        /// Same shape as GetRapidResponseCategories, reading RapidResponseReasons sorted by Name.
        /// </summary>
        public override RapidResponseReasonList GetRapidResponseReasons()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                RapidResponseReasonList rapidResponseReasons = new RapidResponseReasonList();

                using (SqlCommand command = new SqlCommand(@"SELECT ID, Name FROM RapidResponseReasons ORDER BY Name", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            RapidResponseReason reason = new RapidResponseReason();
                            reason.ID = reader.GetInt32(0);
                            reason.Name = reader.GetString(1);
                            rapidResponseReasons.Add(reason);
                        }
                    }
                }

                return rapidResponseReasons;
            });
        }
        /// <summary>
        /// Same shape again, reading RapidResponseTypes sorted by Name.
        /// </summary>
        public override RapidResponseTypeList GetRapidResponseTypes()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                RapidResponseTypeList rapidResponseTypes = new RapidResponseTypeList();

                using (SqlCommand command = new SqlCommand(@"SELECT ID, Name FROM RapidResponseTypes ORDER BY Name", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            RapidResponseType type = new RapidResponseType();
                            type.ID = reader.GetInt32(0);
                            type.Name = reader.GetString(1);
                            rapidResponseTypes.Add(type);
                        }
                    }
                }

                return rapidResponseTypes;
            });
        }

        /// <summary>
        /// Removes one tax code row by ID; an ID with no matching row deletes nothing and still
        /// runs UpdateUsersLastServerUpdate. The ERP notification is gated by SyncClientDataToERP,
        /// not the quote header flag the other writes use.
        /// </summary>
        public override void DeleteClientTaxCode(int ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand sqlQuery = new SqlCommand("delete FROM ClientsTaxCodes where ID = " + ID.ToString(), conn, trans))
                    sqlQuery.ExecuteNonQuery();

                UpdateUsersLastServerUpdate(conn, false, trans);
            });
            if (AppConfig.DataSyncConfiguration.SyncClientDataToERP) {
                SendClientTaxCodeDelete(ID);
            }
        }

        /// <summary>
        /// The result depends on the ID. An ID of 0 or less returns a new, empty ClientTaxCode
        /// without a query. A positive ID with a matching row returns that row mapped. A positive
        /// ID with no row returns null, because ConvertToClientTaxCode returns null when the reader
        /// has no rows.
        /// </summary>
        public override ClientTaxCode GetClientTaxCode(int ID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                ClientTaxCode clientTaxCode = new ClientTaxCode();

                if (ID > 0)
                {
                    using (SqlCommand command = new SqlCommand("SELECT ID, Name, City, County, State, CityRate, StateRate, CountyRate, OtherRate, TaxExemptType, CityGroup, StateGroup, CountyGroup, OtherGroup, ShippingTaxableDefault, HandlingTaxableDefault, MiscTaxableDefault, VendorID, GroupOneName, GroupTwoName, GroupTwoMultiplicative, SurTaxRate, SurTaxLimit " +
                                                        " FROM ClientsTaxCodes WHERE ID = " + ID.ToString(), conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandTimeout = CommandTimeOut;

                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            // The result of Read is not checked. ConvertToClientTaxCode relies on
                            // HasRows to tell the missing-row case apart.
                            reader.Read();
                            clientTaxCode = ConvertToClientTaxCode(reader);
                        }
                    }
                }

                return clientTaxCode;
            });
        }

        /// <summary>
        /// Maps the reader's current row to a ClientTaxCode, or returns null when the reader is
        /// null or has no rows. Columns 0 to 9 are read by position, so both SELECT lists must keep
        /// that column order. The remaining columns are read by name.
        /// </summary>
        private ClientTaxCode ConvertToClientTaxCode(SqlDataReader reader)
        {
            ClientTaxCode taxCode = new ClientTaxCode();

            if (reader != null && reader.HasRows)
            {
                taxCode.ID = reader.GetInt32(0);
                taxCode.Name = reader.GetString(1);
                if (!reader.IsDBNull(2))
                {
                    taxCode.City = reader.GetString(2);
                }
                if (!reader.IsDBNull(3))
                {
                    taxCode.County = reader.GetString(3);
                }
                if (!reader.IsDBNull(4))
                {
                    taxCode.State = reader.GetString(4);
                }
                taxCode.CityRate = Convert.ToDouble(reader[5]);
                taxCode.StateRate = Convert.ToDouble(reader[6]);
                taxCode.CountyRate = Convert.ToDouble(reader[7]);
                if (!reader.IsDBNull(8))
                {
                    taxCode.OtherRate = Convert.ToDouble(reader[8]);
                }
                if (!reader.IsDBNull(9))
                {
                    taxCode.TaxExemptType = reader.GetString(9);
                }                
                if (reader["CityGroup"] != DBNull.Value)
                {
                    // The stored int is cast to the enum without a range check; a number with no
                    // named member still becomes an enum value.
                    taxCode.CityGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["CityGroup"]);
                }
                if (reader["CountyGroup"] != DBNull.Value)
                {
                    taxCode.CountyGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["CountyGroup"]);
                }
                if (reader["StateGroup"] != DBNull.Value)
                {
                    taxCode.StateGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["StateGroup"]);
                }
                if (reader["OtherGroup"] != DBNull.Value)
                {
                    taxCode.OtherGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["OtherGroup"]);
                }
                if (reader["ShippingTaxableDefault"] != DBNull.Value)
                {
                    taxCode.ShippingTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(reader["ShippingTaxableDefault"]);
                }
                if (reader["HandlingTaxableDefault"] != DBNull.Value)
                {
                    taxCode.HandlingTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(reader["HandlingTaxableDefault"]);
                }
                if (reader["MiscTaxableDefault"] != DBNull.Value)
                {
                    taxCode.MiscTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(reader["MiscTaxableDefault"]);
                }
                if (reader["VendorID"] != DBNull.Value)
                {
                    taxCode.VendorID = reader["VendorID"].ToString();
                }
                if (reader["GroupOneName"] != DBNull.Value)
                {
                    taxCode.GroupOneName = reader["GroupOneName"].ToString();
                }
                if (reader["GroupTwoName"] != DBNull.Value)
                {
                    taxCode.GroupTwoName = reader["GroupTwoName"].ToString();
                }
                if (reader["GroupTwoMultiplicative"] != DBNull.Value)
                {
                    // GetBoolean requires GroupTwoMultiplicative to be a bit column; another type
                    // throws an InvalidCastException.
                    taxCode.GroupTwoMultiplicative = reader.GetBoolean(reader.GetOrdinal("GroupTwoMultiplicative"));
                }
                if (reader["SurtaxRate"] != DBNull.Value)
                {
                    // The SQL text spells this column SurTaxRate while the lookup uses SurtaxRate.
                    // SqlDataReader falls back to a case-insensitive name match, so the lookup
                    // still finds it.
                    taxCode.SurTaxRate = Convert.ToDecimal(reader["SurtaxRate"]);
                }
                if (reader["SurtaxLimit"] != DBNull.Value)
                {
                    taxCode.SurTaxLimit = Convert.ToDecimal(reader["SurtaxLimit"]);
                }
                                                          
            }
            else
            {
                taxCode = null;
            }
            return taxCode;
        }

        /// <summary>
        /// Returns -1 when no Clients row matches or when its ClientTaxCodeID is NULL. The (int)
        /// cast requires the column to be a SQL int, because unboxing a different numeric type
        /// throws.
        /// </summary>
        public override int GetDefaultClientTaxCodeID(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                int ID = -1;
                using (SqlCommand command = new SqlCommand("SELECT ClientTaxCodeID FROM Clients WHERE ClientID = '" + ClientID.ToString() + "'", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read() && reader[0] != DBNull.Value)
                            ID = (int)reader[0];
                    }
                }

                return ID;
            });
        }

        /// <summary>
        /// The parameterless overload passes null, which the filtered version treats as no county
        /// filter.
        /// </summary>
        public override ClientTaxCodeList GetClientTaxCodes() { return GetClientTaxCodes(null); }

        public override ClientTaxCodeList GetClientTaxCodes(string County)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                string strCommand = "SELECT ID, Name, City, County, State, CityRate, StateRate, CountyRate, OtherRate, TaxExemptType ,CityGroup, StateGroup, CountyGroup, OtherGroup, ShippingTaxableDefault, HandlingTaxableDefault, MiscTaxableDefault, VendorID, GroupOneName, GroupTwoName, GroupTwoMultiplicative, SurtaxRate, SurtaxLimit FROM ClientsTaxCodes ";

                // A county that is null, empty or only whitespace means no WHERE clause, so every
                // tax code is returned. Otherwise the untrimmed value is bound to @County.
                bool bHasCounty = (County != null && County.Trim().Length > 0);

                if (bHasCounty)
                    strCommand += " where county = @County";

                strCommand += " order by name";

                ClientTaxCodeList clientTaxCodes = new ClientTaxCodeList();

                using (SqlCommand command = new SqlCommand(strCommand, conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;

                    if (bHasCounty)
                        command.Parameters.Add("@County", ParadigmPlus.DetermineI18NStatus.GetVarCharType(ConnectionString), 50).Value = County;

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // The mapper cannot return null here, because Read has just succeeded
                            // and the reader therefore has rows.
                            clientTaxCodes.Add(ConvertToClientTaxCode(reader));
                        }
                    }
                }

                return clientTaxCodes;
            });
        }
		/// <summary>
		/// Calls the GetCustomUpchargeForClient procedure with the client Guid passed as a string.
		/// It returns 0 when no row comes back or the first column is NULL. Any other value is
		/// converted to float, so a decimal upcharge may lose precision.
		/// </summary>
		public override float GetCustomUpchargeForClient(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                float CustomUpcharge = 0;
                using (SqlCommand command = new SqlCommand("GetCustomUpchargeForClient", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandTimeout = CommandTimeOut;
                    command.Parameters.AddWithValue("@ClientID", ClientID.ToString());

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read() && reader[0] != DBNull.Value)
                            CustomUpcharge = Convert.ToSingle(reader[0]);
                    }
                }

                return CustomUpcharge;
            });
        }

		/// <summary>
		/// Collects the IDs of payment terms marked Active = 1 for the client, ordered by
		/// PaymentTermCode, and loads each full term through GetDealerCustomerPaymentTerm.
		/// </summary>
		public override DealerCustomerPaymentTermList GetDealerCustomerPaymentTerms(Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				DealerCustomerPaymentTermList payTerms = new DealerCustomerPaymentTermList();
				using (SqlCommand cmd = new SqlCommand("select DealerCustomerPaymentTerms.PaymentTermsID from DealerCustomerPaymentTerms " +
					" inner join DealerCustomerPaymentTermsList on DealerCustomerPaymentTermsList.PaymentTermsID = DealerCustomerPaymentTerms.PaymentTermsID " +
					" where DealerCustomerPaymentTermsList.clientID = '" + ClientID.ToString() + "' and DealerCustomerPaymentTermsList.Active = 1  ORDER BY DealerCustomerPaymentTerms.PaymentTermCode ASC", conn))
				{
					cmd.CommandType = CommandType.Text;
					cmd.CommandTimeout = CommandTimeOut;

					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							// GetDealerCustomerPaymentTerm is called once per row while this
							// reader is still open, so a client with n active terms triggers n
							// further lookups.
							payTerms.Add(GetDealerCustomerPaymentTerm(reader.GetInt32(0)));
						}
					}
				}
				return payTerms;
			});
		}
	}
}
