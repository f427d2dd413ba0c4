/*
 * Saves and loads two-step companies with their discounts, and line-item reorder details with
 * their reorder lines. It also reads a client's install and warranty flags and a quote's product
 * group names. Private helpers take the caller's connection, and the save helpers also take its
 * transaction, so their writes commit or roll back together with the caller's work. The public
 * overrides instead hand their work to m_oRetry, which supplies the connection. Saving reorder
 * details writes the header first and uses the ID it returns to replace the header's lines.
 * Loading goes the other way: the header is read, then its lines.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		#region TSA

		private void SaveCompanies(Guid ClientID, TwoStepCompanyDataList companies, SqlConnection conn, SqlTransaction trans)
		{
			// Deleted companies are removed first, one statement per company, reusing one command
			// whose single parameter is cleared and added again for each row.
			if (companies.Any(x => x.WasDeleted))
			{
				using (SqlCommand cmd = new SqlCommand("DELETE FROM TwoStepCompany WHERE CompanyID = @CompanyId", conn, trans))
				{
					foreach (var company in companies.Where(x => x.WasDeleted))
					{
						cmd.Parameters.Clear();
						cmd.Parameters.AddWithValue("CompanyId", company.CompanyID);
						cmd.ExecuteNonQuery();
					}
				}
			}

			// A company flagged both altered and deleted counts only as deleted, so it is never
			// saved again after its DELETE.
			if (companies.Any(x => x.WasAltered && !x.WasDeleted))
			{
				// The text parameter type depends on the connection string and is looked up once
				// per call; CompanyEmail is the one text parameter that is always VarChar.
				var varCharType = ParadigmPlus.DetermineI18NStatus.GetVarCharType(ConnectionString);

				using (SqlCommand cmd = new SqlCommand("dbo.SaveCompanies", conn, trans))
				{
					cmd.CommandType = CommandType.StoredProcedure;

					// The parameter set is built once, and the loop below only reassigns values,
					// so every parameter listed here must get a value for each company.
					cmd.Parameters.AddRange(
						new[]
						{
							new SqlParameter("@CompanyID", SqlDbType.UniqueIdentifier, 8),
							new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier, 8),
							new SqlParameter("@CompanyName", varCharType, 100),
							new SqlParameter("@CompanyAddress1", varCharType, 100),
							new SqlParameter("@CompanyAddress2", varCharType, 100),
							new SqlParameter("@CompanyAddress3", varCharType, 100),
							new SqlParameter("@CompanyCity", varCharType, 50),
							new SqlParameter("@CompanyState", varCharType, 50),
							new SqlParameter("@CompanyFax", varCharType, 50),
							new SqlParameter("@CompanyPhone", varCharType, 50),
							new SqlParameter("@CompanyZip", varCharType, 50),
							new SqlParameter("@CompanyCountry", varCharType, 50),
							new SqlParameter("@CompanyEmail", SqlDbType.VarChar, 100),
							new SqlParameter("@IntegrationID", varCharType, 50),
							new SqlParameter("@OrderAckType", SqlDbType.Int, 4),
							new SqlParameter("@PresetMarkupAmount", SqlDbType.Money, 8),
							new SqlParameter("@PresetMarkupPercentage", SqlDbType.Decimal, 18),
							new SqlParameter("@MinMarkupAmount", SqlDbType.Money, 8),
							new SqlParameter("@MinMarkupPercentage", SqlDbType.Decimal, 18),
							new SqlParameter("@MaxMarkupAmount", SqlDbType.Money, 8),
							new SqlParameter("@MaxMarkupPercentage", SqlDbType.Decimal, 18),
							new SqlParameter("@MarkupType", SqlDbType.TinyInt, 1),
							new SqlParameter("@MarkupPriceType", SqlDbType.TinyInt, 1),
							new SqlParameter("@IntegrationID2", varCharType, 50),
							new SqlParameter("@TwoStepMarkupAmt", SqlDbType.Money, 8),
							new SqlParameter("@TwoStepMarkupPct", SqlDbType.Decimal, 9),
						});

					foreach (var company in companies.Where(x => x.WasAltered && !x.WasDeleted))
					{
						cmd.Parameters["@CompanyID"].Value = company.CompanyID;
						cmd.Parameters["@ClientID"].Value = company.ClientID;
						cmd.Parameters["@CompanyName"].Value = company.CompanyName;

						// Null and empty strings are both sent as DBNull, so a blank address line
						// is stored as NULL rather than as an empty string; the same rule applies
						// to each optional text field below.
						if (!String.IsNullOrEmpty(company.CompanyAddress1))
						{
							cmd.Parameters["@CompanyAddress1"].Value = company.CompanyAddress1;
						} else
						{
							cmd.Parameters["@CompanyAddress1"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyAddress2))
						{
							cmd.Parameters["@CompanyAddress2"].Value = company.CompanyAddress2;
						} else
						{
							cmd.Parameters["@CompanyAddress2"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyAddress3))
						{
							cmd.Parameters["@CompanyAddress3"].Value = company.CompanyAddress3;
						} else
						{
							cmd.Parameters["@CompanyAddress3"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyCity))
						{
							cmd.Parameters["@CompanyCity"].Value = company.CompanyCity;
						} else
						{
							cmd.Parameters["@CompanyCity"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyState))
						{
							cmd.Parameters["@CompanyState"].Value = company.CompanyState;
						} else
						{
							cmd.Parameters["@CompanyState"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyFax))
						{
							cmd.Parameters["@CompanyFax"].Value = company.CompanyFax;
						} else
						{
							cmd.Parameters["@CompanyFax"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyPhone))
						{
							cmd.Parameters["@CompanyPhone"].Value = company.CompanyPhone;
						} else
						{
							cmd.Parameters["@CompanyPhone"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyZip))
						{
							cmd.Parameters["@CompanyZip"].Value = company.CompanyZip;
						} else
						{
							cmd.Parameters["@CompanyZip"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyCountry))
						{
							cmd.Parameters["@CompanyCountry"].Value = company.CompanyCountry;
						} else
						{
							cmd.Parameters["@CompanyCountry"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyEmail))
						{
							cmd.Parameters["@CompanyEmail"].Value = company.CompanyEmail;
						} else
						{
							cmd.Parameters["@CompanyEmail"].Value = DBNull.Value;
						}

						if (!String.IsNullOrEmpty(company.CompanyIntegrationID))
						{
							cmd.Parameters["@IntegrationID"].Value = company.CompanyIntegrationID;
						} else
						{
							cmd.Parameters["@IntegrationID"].Value = DBNull.Value;
						}

						// Negative values are stored as NULL, so a value of -1 means "not set",
						// while 0 is stored as 0.
						if (company.OrderAckType >= 0)
						{
							cmd.Parameters["@OrderAckType"].Value = company.OrderAckType;
						} else
						{
							cmd.Parameters["@OrderAckType"].Value = DBNull.Value;
						}

						// The markup values are sent exactly as they are, with no NULL mapping, so
						// a zero here is stored as zero.
						cmd.Parameters["@PresetMarkupAmount"].Value = company.PresetMarkupAmount;
						cmd.Parameters["@PresetMarkupPercentage"].Value = company.PresetMarkupPercentage;
						cmd.Parameters["@MinMarkupAmount"].Value = company.MinMarkupAmount;
						cmd.Parameters["@MinMarkupPercentage"].Value = company.MinMarkupPercentage;
						cmd.Parameters["@MaxMarkupAmount"].Value = company.MaxMarkupAmount;
						cmd.Parameters["@MaxMarkupPercentage"].Value = company.MaxMarkupPercentage;
						cmd.Parameters["@MarkupType"].Value = company.MarkupType;
						cmd.Parameters["@MarkupPriceType"].Value = company.MarkupPriceType;

						if (!String.IsNullOrEmpty(company.CompanyIntegrationID2))
						{
							cmd.Parameters["@IntegrationID2"].Value = company.CompanyIntegrationID2;
						} else
						{
							cmd.Parameters["@IntegrationID2"].Value = DBNull.Value;
						}

						// Both null and zero become NULL in the database: for example 0 is stored
						// as NULL and 2.5 as 2.5. A zero two-step markup therefore cannot be told
						// apart from an unset one after saving.
						if (company.TwoStepMarkupAmt != null && company.TwoStepMarkupAmt != 0)
						{
							cmd.Parameters["@TwoStepMarkupAmt"].Value = company.TwoStepMarkupAmt;
						} else
						{
							cmd.Parameters["@TwoStepMarkupAmt"].Value = DBNull.Value;
						}

						if (company.TwoStepMarkupPct != null && company.TwoStepMarkupPct != 0)
						{
							cmd.Parameters["@TwoStepMarkupPct"].Value = company.TwoStepMarkupPct;
						} else
						{
							cmd.Parameters["@TwoStepMarkupPct"].Value = DBNull.Value;
						}

						cmd.ExecuteNonQuery();
					}
				}
			}

			// Discounts are saved for every company in the list, whatever the company's own flags,
			// and always after the company rows are written.
			SaveTwoStepCompanyDiscounts(companies, conn, trans);
		}

		private void SaveTwoStepCompanyDiscounts(TwoStepCompanyDataList companies, SqlConnection conn, SqlTransaction trans)
		{
			// Within each company, deleted discounts are removed before altered ones are added,
			// and both use that company's CompanyID as the parent key.
			foreach (TwoStepCompanyData d in companies)
			{
				// Delete
				if (d.Discounts.Any(x => x.WasDeleted))
				{
					using (SqlCommand cmd = new SqlCommand("DELETE FROM dbo.TwoStepCompanyDiscounts WHERE TwoStepCompanyID = @TwoStepCompanyID AND DiscountID = @DiscountID", conn, trans))
					{
						foreach (TwoStepCompanyDiscount delD in d.Discounts.Where(x => x.WasDeleted))
						{
							cmd.Parameters.Clear();
							cmd.Parameters.AddWithValue("@TwoStepCompanyID", d.CompanyID);
							cmd.Parameters.AddWithValue("@DiscountID", delD.DiscountID);
							cmd.ExecuteNonQuery();
						}
					}
				}

				// Insert
				if (d.Discounts.Any(x => x.WasAltered && !x.WasDeleted))
				{
					// A new stored-procedure command is created for each altered discount, rather
					// than reusing one command with fresh values.
					foreach (TwoStepCompanyDiscount insD in d.Discounts.Where(x => x.WasAltered && !x.WasDeleted))
					{
						using (SqlCommand cmd = new SqlCommand("dbo.AddTwoStepCompanyDiscount", conn, trans))
						{
							cmd.CommandType = CommandType.StoredProcedure;

							cmd.Parameters.AddWithValue("@TwoStepCompanyID", d.CompanyID);
							cmd.Parameters.AddWithValue("@DiscountID", insD.DiscountID);
							cmd.Parameters.AddWithValue("@DiscountPercentage", insD.DiscountPercentage);

							cmd.ExecuteNonQuery();
						}
					}
				}
			}
		}

		#endregion TSA

		/// <summary>
		/// If the procedure returns no row, or a column is NULL, the caller gets the defaults of -1
		/// and false.
		/// </summary>
		public override void GetClientInstallWarrantyInfo(Guid clientID, out int fulfillmentType, out bool isEligibleForWarranty)
		{
			int fulfillmentTypetemp = -1;
			bool isEligibleForWarrantytemp = false;
			// The out parameters cannot be assigned inside the lambda, so the results go through
			// local variables and are copied out after the lambda returns.
			this.m_oRetry.ExecuteWithRetry(conn =>
			{
				// These values are reset at the start of each run of the lambda, so if it runs
				// more than once, values from an earlier run do not carry over.
				fulfillmentTypetemp = -1;
				isEligibleForWarrantytemp = false;
				using (var command = new SqlCommand("GetClientInstallWarrantyInfo", conn))
				{
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@ClientID", clientID);
					using (var reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							if (!reader.IsDBNull(0))
								fulfillmentTypetemp = reader.GetInt32(0);
							if (!reader.IsDBNull(1))
								isEligibleForWarrantytemp = reader.GetBoolean(1);
						}
					}
				}
			});
			fulfillmentType = fulfillmentTypetemp;
			isEligibleForWarranty = isEligibleForWarrantytemp;

		}

		/// <summary>
		/// Loads reorder data for every line of a quote using two queries. Headers are collected as
		/// (LineItemMasterID, details) pairs, lines are attached to the matching pair, and then
		/// each header is set on its line object from lineMapping. Headers whose line is not in
		/// lineMapping are dropped.
		/// </summary>
		private void LoadQuoteLineItemMasterReorderDetails(SqlConnection conn, Guid quoteId, Dictionary<Guid, clsLineItemMaster> lineMapping)
		{
			var reorderDetailsPairs = new List<Tuple<Guid, LineItemMasterReorderDetails>>();

			using (SqlCommand cmd = conn.CreateCommand())
			{
				// Line Master reorder details
				cmd.CommandText = "SELECT " + string.Format(LINE_ITEM_MASTER_REORDER_DETAILS_COLUMNS, "LIMRD.") + ",LIMRD.LineItemMasterID FROM [dbo].[LineItemMasterReorderDetails] LIMRD INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMRD.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
				// The column list is formatted with the "LIMRD." prefix, and LineItemMasterID is
				// appended after it, so the reader's first columns match the positions that
				// ReadLineItemMasterReorderDetails expects.
				cmd.CommandTimeout = CommandTimeOut;
				cmd.Parameters.AddWithValue("@QuoteID", quoteId);

				using (SqlDataReader dataReader = cmd.ExecuteReader())
				{
					while (dataReader.Read())
					{
						Guid lineItemMasterId = (Guid)dataReader["LineItemMasterID"];

						reorderDetailsPairs.Add(new Tuple<Guid, LineItemMasterReorderDetails>(lineItemMasterId, ReadLineItemMasterReorderDetails(dataReader)));
					}
				}

				// The lines query runs only when at least one header was found, and it reuses the
				// same command together with its @QuoteID parameter.
				if (reorderDetailsPairs.Count > 0)
				{
					// Reorder details lines
					cmd.CommandText = "SELECT " + string.Format(LINE_ITEM_MASTER_REORDER_LINES_COLUMNS, "LIMRL.") + ",LIMRL.LineItemMasterReorderDetailsID,LIM.LineItemMasterID FROM [dbo].[LineItemMasterReorderLines] LIMRL INNER JOIN dbo.LineItemMasterReorderDetails LIMRD ON LIMRL.LineItemMasterReorderDetailsID = LIMRD.ID INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMRD.LineItemMasterID WHERE LIM.QuoteID = @QuoteID ORDER BY LIMRL.PreviousMajorLineNumber, LIMRL.PreviousMinorLineNumber";

					// Rows come back sorted by previous major and minor line number, so each
					// header's list is filled in that order.
					using (SqlDataReader dataReader = cmd.ExecuteReader())
					{
						while (dataReader.Read())
						{
							Guid lineItemMasterId = (Guid)dataReader["LineItemMasterID"];
							int repordDetailsId = (int)dataReader["LineItemMasterReorderDetailsID"];

							// Each line is matched by a linear scan on both LineItemMasterID and
							// ReorderDetailsID, so the cost grows with the number of headers times
							// the number of lines.
							foreach (Tuple<Guid, LineItemMasterReorderDetails> pair in reorderDetailsPairs)
							{
								if (pair.Item1 == lineItemMasterId && pair.Item2.ReorderDetailsID == repordDetailsId)
								{
									// The list is created only when a first line arrives, so a
									// header with no lines keeps a null ReorderLines here.
									// LineItemMasterReorderDetailsLoad, by contrast, always
									// assigns a list, possibly empty.
									if (pair.Item2.ReorderLines == null)
									{
										pair.Item2.ReorderLines = new LineItemMasterReorderLineList();
									}

									pair.Item2.ReorderLines.Add(ReadLineItemMasterReorderLine(dataReader));
									break;
								}
							}
						}
					}
				}
			}

			foreach (Tuple<Guid, LineItemMasterReorderDetails> pair in reorderDetailsPairs)
			{
				clsLineItemMaster line;

				if (lineMapping.TryGetValue(pair.Item1, out line))
				{
					line.ReorderDetails = pair.Item2;
				}
			}
		}

		/// <summary>
		/// Returns null when the line has no reorder header; when there is more than one row, only
		/// the first is read.
		/// </summary>
		private LineItemMasterReorderDetails LineItemMasterReorderDetailsLoad(Guid lineItemMasterID, SqlConnection conn)
		{
			LineItemMasterReorderDetails reorderDetails = null;

			using (SqlCommand cmd = conn.CreateCommand())
			{
				cmd.CommandText = "SELECT " + string.Format(LINE_ITEM_MASTER_REORDER_DETAILS_COLUMNS, string.Empty) + " FROM [dbo].[LineItemMasterReorderDetails] WHERE LineItemMasterID = @LineItemMasterID";
				cmd.CommandTimeout = CommandTimeOut;
				cmd.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);

				using (SqlDataReader dataReader = cmd.ExecuteReader())
				{
					if (dataReader.Read())
					{
						reorderDetails = ReadLineItemMasterReorderDetails(dataReader);
					}
				}
			}

			// The lines query runs after the header reader has been disposed, so the two readers
			// are never open on this connection at the same time.
			if (reorderDetails != null)
			{
				reorderDetails.ReorderLines = LineItemMasterReorderLinesLoad(reorderDetails.ReorderDetailsID, conn);
			}

			return reorderDetails;
		}

		/// <summary>
		/// Reads by position, using the column order of LINE_ITEM_MASTER_REORDER_DETAILS_COLUMNS.
		/// Columns 2, 4, 6 and 7 may be NULL and are then left unset; the others are read with
		/// GetInt32 or GetString, which throw on NULL.
		/// </summary>
		private LineItemMasterReorderDetails ReadLineItemMasterReorderDetails(SqlDataReader oReader)
		{
			var lineItemMasterReorderDetails = new LineItemMasterReorderDetails();

			lineItemMasterReorderDetails.ReorderDetailsID = oReader.GetInt32(0);
			lineItemMasterReorderDetails.PreviousOrderNumber = oReader.GetString(1);
			if (!oReader.IsDBNull(2))
			{
				lineItemMasterReorderDetails.SerialNumber = oReader.GetString(2);
			}
			lineItemMasterReorderDetails.DefectDescription = oReader.GetString(3);
			if (!oReader.IsDBNull(4))
			{
				lineItemMasterReorderDetails.AdditionalComments = oReader.GetString(4);
			}
			lineItemMasterReorderDetails.ContactPerson = oReader.GetString(5);
			if (!oReader.IsDBNull(6))
			{
				lineItemMasterReorderDetails.OfficePhone = oReader.GetString(6);
			}
			if (!oReader.IsDBNull(7))
			{
				lineItemMasterReorderDetails.CellPhone = oReader.GetString(7);
			}
			lineItemMasterReorderDetails.Email = oReader.GetString(8);

			return lineItemMasterReorderDetails;
		}

		/// <summary>
		/// Saves the header and then replaces its lines, all inside the caller's transaction.
		/// </summary>
		private void LineItemMasterReorderDetailsSave(LineItemMasterReorderDetails reorderDetails, Guid lineItemMasterID, SqlConnection conn, SqlTransaction trans)
		{
			using (var cmd = new SqlCommand("LineItemMasterReorderDetailsSave", conn, trans))
			{
				cmd.CommandType = CommandType.StoredProcedure;

				// Save the header
				cmd.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);
				cmd.Parameters.AddWithValue("@PreviousOrderNumber", reorderDetails.PreviousOrderNumber);
				cmd.Parameters.AddWithValue("@DefectDescription", reorderDetails.DefectDescription);
				cmd.Parameters.AddWithValue("@ContactPerson", reorderDetails.ContactPerson);
				cmd.Parameters.AddWithValue("@Email", reorderDetails.Email);
				// Optional fields that are null or empty are not sent as parameters at all, rather
				// than being sent as DBNull.
				if (!string.IsNullOrEmpty(reorderDetails.SerialNumber))
				{
					cmd.Parameters.AddWithValue("@SerialNumber", reorderDetails.SerialNumber);
				}
				if (!string.IsNullOrEmpty(reorderDetails.AdditionalComments))
				{
					cmd.Parameters.AddWithValue("@AdditionalComments", reorderDetails.AdditionalComments);
				}
				if (!string.IsNullOrEmpty(reorderDetails.OfficePhone))
				{
					cmd.Parameters.AddWithValue("@OfficePhone", reorderDetails.OfficePhone);
				}
				if (!string.IsNullOrEmpty(reorderDetails.CellPhone))
				{
					cmd.Parameters.AddWithValue("@CellPhone", reorderDetails.CellPhone);
				}

				// The procedure's first result value is taken as the header ID. If it is null or
				// DBNull, the lines are not saved.
				var response = cmd.ExecuteScalar();

				if (response != null && response != DBNull.Value)
				{
					int reorderDetailsID = Convert.ToInt32(response);

					LineItemMasterReorderLinesSave(reorderDetailsID, reorderDetails.ReorderLines, conn, trans);
				}
			}
		}

		/// <summary>
		/// Runs without a transaction and returns an empty list, not null, when the header has no
		/// lines.
		/// </summary>
		private LineItemMasterReorderLineList LineItemMasterReorderLinesLoad(int lineItemMasterReorderDetailsID, SqlConnection connection)
		{
			var reorderLineList = new LineItemMasterReorderLineList();

			using (var command = new SqlCommand("SELECT " + string.Format(LINE_ITEM_MASTER_REORDER_LINES_COLUMNS, string.Empty) + " FROM LineItemMasterReorderLines WHERE LineItemMasterReorderDetailsID = @LineItemMasterReorderDetailsID ORDER BY PreviousMajorLineNumber,PreviousMinorLineNumber", connection))
			{
				command.Parameters.AddWithValue("@LineItemMasterReorderDetailsID", lineItemMasterReorderDetailsID);
				using (var reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						reorderLineList.Add(ReadLineItemMasterReorderLine(reader));
					}
				}
			}

			return reorderLineList;
		}

		/// <summary>
		/// Reads by position, using the column order of LINE_ITEM_MASTER_REORDER_LINES_COLUMNS.
		/// Only column 0 is checked for NULL; if it is NULL, PreviousLineItemMasterID is not
		/// assigned.
		/// </summary>
		private LineItemMasterReorderLine ReadLineItemMasterReorderLine(SqlDataReader oReader)
		{
			var reorderLine = new LineItemMasterReorderLine();

			if (!oReader.IsDBNull(0))
			{
				reorderLine.PreviousLineItemMasterID = oReader.GetGuid(0);
			}
			reorderLine.PreviousMajorLineNumber = oReader.GetInt32(1);
			reorderLine.PreviousMinorLineNumber = oReader.GetInt32(2);
			reorderLine.PreviousLineDescription = oReader.GetString(3);

			return reorderLine;
		}

		/// <summary>
		/// Replaces the full set of lines: every existing line of the header is deleted, then each
		/// line in the list is inserted. Passing an empty list therefore clears the header's lines.
		/// </summary>
		private void LineItemMasterReorderLinesSave(int lineItemMasterReorderDetailsID, LineItemMasterReorderLineList reorderLines, SqlConnection connection, SqlTransaction trans)
		{
			// First delete the existing reorder lines if any..

			using (var deleteCommand = new SqlCommand("LineItemMasterReorderLinesDelete", connection, trans))
			{
				deleteCommand.CommandType = CommandType.StoredProcedure;

				deleteCommand.Parameters.AddWithValue("@LineItemMasterReorderDetailsID", lineItemMasterReorderDetailsID);

				deleteCommand.ExecuteNonQuery();
			}

			// Now save the reorder lines it any...

			using (var command = new SqlCommand("LineItemMasterReorderLinesSave", connection, trans))
			{
				command.CommandType = CommandType.StoredProcedure;

				command.Parameters.AddWithValue("@LineItemMasterReorderDetailsID", lineItemMasterReorderDetailsID);

				// The parameters are created once, and their values are overwritten for each line
				// before the command runs again.
				SqlParameter lineItemMasterIDParam = new SqlParameter("@PreviousLineItemMasterID", SqlDbType.UniqueIdentifier);
				command.Parameters.Add(lineItemMasterIDParam);

				SqlParameter previousMajorLineNumberParam = new SqlParameter("@PreviousMajorLineNumber", SqlDbType.Int);
				command.Parameters.Add(previousMajorLineNumberParam);

				SqlParameter previousMinorLineNumberParam = new SqlParameter("@PreviousMinorLineNumber", SqlDbType.Int);
				command.Parameters.Add(previousMinorLineNumberParam);

				// The description parameter is typed VarChar with size 512, whatever the text type
				// used for the company fields above.
				SqlParameter previousLineDescriptionParam = new SqlParameter("@PreviousLineDescription", SqlDbType.VarChar, 512);
				command.Parameters.Add(previousLineDescriptionParam);

				// A null reorderLines is treated as an empty list.
				foreach (var reorderLine in reorderLines ?? new LineItemMasterReorderLineList())
				{
					// Be careful to insert null for it the previous line item master id is Guid.Empty.  This can happen
					// if the line item was hand-edited (two-step scenario), and Guid.Empty is used as a placeholder in that case.

					if (reorderLine.PreviousLineItemMasterID != Guid.Empty)
					{
						lineItemMasterIDParam.Value = reorderLine.PreviousLineItemMasterID;
					}
					else
					{
						lineItemMasterIDParam.Value = DBNull.Value;
					}

					previousMajorLineNumberParam.Value = reorderLine.PreviousMajorLineNumber;
					previousMinorLineNumberParam.Value = reorderLine.PreviousMinorLineNumber;
					previousLineDescriptionParam.Value = reorderLine.PreviousLineDescription;

					command.ExecuteNonQuery();
				}
			}
		}

		/// <summary>
		/// Runs the procedure once for each ID and appends the results in the order of the IDs,
		/// without removing duplicates; an empty ID list gives an empty result. Only the previous
		/// order number and the major and minor line numbers are filled in.
		/// </summary>
		public override LineItemMasterReorderLineList GetAllOtherReorderLinesForLineItemMaster(List<Guid> lineItemMasterIDs)
		{
			return this.m_oRetry.ExecuteWithRetry(conn =>
			{
				var reorderLineList = new LineItemMasterReorderLineList();

				using (SqlCommand command = new SqlCommand("GetAllOtherReorderLinesForLineItemMaster", conn))
				{
					command.CommandType = CommandType.StoredProcedure;

					// Parameters

					SqlParameter lineItemMasterID = new SqlParameter("@LineItemMasterID", SqlDbType.UniqueIdentifier);
					command.Parameters.Add(lineItemMasterID);

					// One command and one parameter serve every ID; each reader is disposed before
					// the next ID runs.
					foreach (var x in lineItemMasterIDs)
					{
						lineItemMasterID.Value = x;

						using (SqlDataReader reader = command.ExecuteReader())
						{
							while (reader.Read())
							{
								var reorderLine = new LineItemMasterReorderLine();

								reorderLine.PreviousOrderNumber = reader.GetString(0);
								reorderLine.PreviousMajorLineNumber = reader.GetInt32(1);
								reorderLine.PreviousMinorLineNumber = reader.GetInt32(2);

								reorderLineList.Add(reorderLine);
							}
						}
					}
				}

				return reorderLineList;
			});
		}

		/// <summary>
		/// Returns the quote's product group names sorted by Priority, or an empty list when the
		/// quote has none.
		/// </summary>
		private List<string> GetAssociatedProductGroups(Guid quoteID, SqlConnection conn)
		{
			List<string> arrProductGroupNames = new List<string>();

			using (var command = new SqlCommand("SELECT ProductGroupName FROM QuoteProductGroups WHERE QuoteID = @QuoteID ORDER BY Priority", conn))
			{
				command.Parameters.AddWithValue("QuoteID", quoteID);

				using (SqlDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						// The direct cast to string assumes ProductGroupName is never NULL; a NULL
						// value would make this cast throw.
						string productGroupName = (string)reader["ProductGroupName"];
						arrProductGroupNames.Add(productGroupName);
					}
				}
			}

			return arrProductGroupNames;
		}
	}
}
