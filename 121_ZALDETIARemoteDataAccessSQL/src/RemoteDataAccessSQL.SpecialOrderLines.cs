/*
 * Reads sold special-order line items into a SpecialOrderDisplayList. Each method runs inside
 * m_oRetry.ExecuteWithRetry, which supplies the connection. Each method builds its SQL text in one
 * fixed order: a column list chosen by SwitchToLatestDBSchemaVersion and HaveDescriptionColumn,
 * then joins, a WHERE on sold status and special-order flags, the caller's SearchCriteria, and
 * ordering. Date filters arrive in DateParameters as named parameters, and SearchCriteria is the
 * only appended text that can name them. The two methods differ in how they filter status, but
 * they map rows onto SpecialOrderDisplay in almost the same way.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{

		#region Public Methods
		/// <summary>
		/// Filters on the SpecialOrderStatus enum column and always excludes Finished. If no rows
		/// match, the list comes back empty.
		/// </summary>
		public override SpecialOrderDisplayList GetSpecialOrderLines(int SpecialUnitStatus, string SearchCriteria, DateTime[] DateParameters)
		{
			return m_oRetry.ExecuteWithRetry<SpecialOrderDisplayList>(conn =>
			{
				string selectstmt;
				var oSpecialOrderDisplayList = new SpecialOrderDisplayList();
				// Read once and used both to build the column list and to read each row, so the
				// two always agree; reading Description without selecting it would throw.
				bool HaveDescriptionColumn = this.HaveDescriptionColumn();

				// The fixed part ends with a comma and the description columns close the list
				// without one, so any column added in between must keep that punctuation.
				selectstmt = "select Lineitems.lineitemid, quotes.quotenumber, quotes.ClientID, lineitems.LineNumber, lineitemmaster.linenumber as masternumber, lineitemmaster.ItemID, SpecialOrderStatus, quotes.quoteid, lineitemmaster.lineitemmasterid, quotes.userid, " +
					" Quotes.EngineeringDate, Quotes.SpecialOrderAssignedToUserID, Quotes.SpecialOrderOwnerUserID, Quotes.Token, Quotes.OrderDate, Quotes.FirstSentToEngineeringDate, ";
				// The latest schema reads approval, work status and compressed comments from
				// LineItemsSpecialOrderUnit. The older schema reads approval and plain-text
				// comments from lineitems.
				if (SwitchToLatestDBSchemaVersion)
				{
					selectstmt += " LineItemsSpecialOrderUnit.SpecialOrderApproval, LineItemsSpecialOrderUnit.SpecialOrderWorkStatus, LineItemsSpecialOrderUnit.SpecialOrderChangesDocumentComp, ";
				}
				else
				{
					selectstmt += " Lineitems.SpecialOrderApproval, Lineitems.SpecialOrderChangesDocument, ";
				}
				if (HaveDescriptionColumn)
					selectstmt += "lineitems.Description, lineitems.DescriptionComp ";
				else
					selectstmt += "lineitems.DescriptionComp ";

				// With this setting on, the outer query returns every line of any master that has
				// at least one matching special-order line. The WHERE built below goes into this
				// subquery, which is closed after SearchCriteria is appended.
				if (AppConfig.ShowAllLinesForSpecialOrderLIMsInCustomProcess)
				{
					selectstmt += " from lineitems inner join lineitemmaster on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid inner join quotes on quotes.quoteid = lineitemmaster.quoteid ";
					selectstmt += " LEFT OUTER JOIN Clients ON Clients.ClientID = Quotes.ClientID ";
					if (SwitchToLatestDBSchemaVersion)
					{
						// The outer query uses a left join, so lines of the same master without a
						// unit row still appear.
						selectstmt += " left JOIN LineItemsSpecialOrderUnit ON LineItemsSpecialOrderUnit.LineItemID = lineitems.lineitemid ";
					}
					selectstmt += "where lineitems.lineitemmasterid in (select lineitems.lineitemmasterid " +
						" from lineitems inner join lineitemmaster on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid inner join quotes on quotes.quoteid = lineitemmaster.quoteid ";
				}
				else
				{
					selectstmt += " FROM LineItems INNER JOIN LineItemMaster on LineItemMaster.LineItemMasterID = LineItems.LineItemMasterID INNER JOIN Quotes ON Quotes.QuoteID = LineItemMaster.QuoteID ";
				}
				// With the subquery setting on, this join lands inside the subquery, so only lines
				// with a unit row decide which masters match.
				if (SwitchToLatestDBSchemaVersion)
				{
					selectstmt += " INNER JOIN LineItemsSpecialOrderUnit ON LineItemsSpecialOrderUnit.LineItemID = LineItems.LineItemID ";
				}
				// -1 means any status except Finished. For example, 3 adds "SpecialOrderStatus =
				// 3" next to the Finished exclusion, so passing Finished's own value returns
				// nothing.
				if (SpecialUnitStatus == -1)
				{
					selectstmt = selectstmt + " where status = " + Convert.ToInt32(Quotation.QuoteStatus.Sold).ToString();
					if (!SwitchToLatestDBSchemaVersion)
					{
						// The older schema accepts either flag column, while the latest schema
						// checks only the tiny flag.
						selectstmt += " and (lineitems.SpecialOrderUnit = 1 or lineitems.SpecialOrderUnitTiny = 1) ";
					}
					else
					{
						selectstmt += " and (lineitems.SpecialOrderUnitTiny = 1) ";
					}
					selectstmt = selectstmt + " and SpecialOrderStatus <> " + Convert.ToInt32(Quotation.SpecialOrderStatus.Finished).ToString() + "";

				}
				else
				{
					selectstmt = selectstmt + " where status = " + Convert.ToInt32(Quotation.QuoteStatus.Sold).ToString();
					if (!SwitchToLatestDBSchemaVersion)
					{
						selectstmt += " and (lineitems.SpecialOrderUnit = 1 or lineitems.SpecialOrderUnitTiny = 1) ";
					}
					else
					{
						selectstmt += " and (lineitems.SpecialOrderUnitTiny = 1) ";
					}

					selectstmt = selectstmt + " and SpecialOrderStatus = " + Convert.ToInt32(SpecialUnitStatus).ToString() + " and SpecialOrderStatus <> " + Convert.ToInt32(Quotation.SpecialOrderStatus.Finished).ToString() + "";
				}

				// Appended verbatim right after the status filter, so it must start with its own "
				// and ..." to continue the WHERE. Null or empty adds nothing.
				selectstmt += SearchCriteria;

				if (AppConfig.ShowAllLinesForSpecialOrderLIMsInCustomProcess)
				{
					// Closes the subquery opened above. Both places read the same setting, so the
					// parentheses stay balanced.
					selectstmt += ") ";
				}
				selectstmt += " order by quotes.quotenumber, lineitemmaster.linenumber, lineitems.linenumber";

				using (var command = new SqlCommand(selectstmt, conn))
				{
					command.CommandTimeout = CommandTimeOut;
					command.CommandType = CommandType.Text;
					// The array is read at six fixed positions: creation start/end, engineering
					// start/end and first-engineering start/end. A shorter array throws.
					// DateTime.MinValue marks an unset bound, and no parameter is added for it.
					if (DateParameters != null)
					{
						if (DateParameters[0] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@StartCreationDate", DateParameters[0]));
						if (DateParameters[1] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@EndCreationDate", DateParameters[1]));
						if (DateParameters[2] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@StartEngineeringDate", DateParameters[2]));
						if (DateParameters[3] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@EndEngineeringDate", DateParameters[3]));
						if (DateParameters[4] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@StartFirstEngineeringDate", DateParameters[4]));
						if (DateParameters[5] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@EndFirstEngineeringDate", DateParameters[5]));
					}
					using (var dr = command.ExecuteReader())
					{
						while (dr.Read())
						{
							var oSpecialOrderDisplay = new SpecialOrderDisplay();
							// These columns are cast directly, so a null in any of them throws an
							// InvalidCastException.
							oSpecialOrderDisplay.ClientID = (Guid)dr["Clientid"];
							oSpecialOrderDisplay.LineItemID = (Guid)dr["LineItemID"];
							oSpecialOrderDisplay.LineItemMasterID = (Guid)dr["LineItemMasterID"];
							oSpecialOrderDisplay.LineNumber = (int)dr["LineNumber"];
							oSpecialOrderDisplay.MasterNumber = (int)dr["MasterNumber"];
							oSpecialOrderDisplay.QuoteID = (Guid)dr["QuoteID"];
							oSpecialOrderDisplay.QuoteNumber = (string)dr["QuoteNumber"];
							// Convert.ToInt32 accepts any integer column type before the enum
							// cast.
							oSpecialOrderDisplay.SpecialOrderStatus = (Quotation.SpecialOrderStatus)Convert.ToInt32(dr["SpecialOrderStatus"]);
							oSpecialOrderDisplay.UserID = (Guid)dr["UserID"];
							if (dr["ItemID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.ItemID = (int)dr["ItemID"];
							}

							if (dr["FirstSentToEngineeringDate"] != DBNull.Value)
							{
								oSpecialOrderDisplay.FirstSentToEngineeringDate = Convert.ToDateTime(dr["FirstSentToEngineeringDate"]);
							}
							if (dr["EngineeringDate"] != DBNull.Value)
							{
								oSpecialOrderDisplay.EngineeringDate = Convert.ToDateTime(dr["EngineeringDate"]);
							}

							if (dr["OrderDate"] != DBNull.Value)
							{
								oSpecialOrderDisplay.OrderDate = Convert.ToDateTime(dr["OrderDate"]);
							}

							if (dr["SpecialOrderAssignedToUserID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.AssignedToUserID = (Guid)dr["SpecialOrderAssignedToUserID"];
							}
							if (dr["SpecialOrderOwnerUserID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.OwnerUserID = (Guid)dr["SpecialOrderOwnerUserID"];
							}

							// A null token becomes an empty string rather than null.
							if (dr["Token"] != DBNull.Value)
							{
								oSpecialOrderDisplay.Token = dr["Token"].ToString();
							}
							else
							{
								oSpecialOrderDisplay.Token = string.Empty;
							}

							// In the older schema this column is not selected. The flag check
							// comes first and short-circuits, so the missing column is never
							// looked up, and work status is always Inactive there.
							if (SwitchToLatestDBSchemaVersion && dr["SpecialOrderWorkStatus"] != DBNull.Value)
							{
								oSpecialOrderDisplay.SpecialOrderWorkStatus = (Quotation.SpecialOrderWorkStatuses)int.Parse(dr["SpecialOrderWorkStatus"].ToString());
							}
							else
							{
								oSpecialOrderDisplay.SpecialOrderWorkStatus = Quotation.SpecialOrderWorkStatuses.Inactive;
							}

							// The older column is converted as Int32 and the latest as Int16. A
							// null value leaves Approval at its default.
							if (dr["SpecialOrderApproval"] != DBNull.Value)
							{
								if (!SwitchToLatestDBSchemaVersion)
								{
									oSpecialOrderDisplay.Approval = Convert.ToInt32(dr["SpecialOrderApproval"]);
								}
								else
								{
									oSpecialOrderDisplay.Approval = Convert.ToInt16(dr["SpecialOrderApproval"]);
								}
							}

							// The compressed description wins over the plain one. Without the
							// plain column, only the compressed value is read.
							if (HaveDescriptionColumn)
							{
								if (dr["DescriptionComp"] != DBNull.Value)
								{
									oSpecialOrderDisplay.Description = Zip.UnZipData((byte[])dr["DescriptionComp"]);
								}
								else if (dr["Description"] != DBNull.Value)
								{
									oSpecialOrderDisplay.Description = (string)dr["Description"];
								}
							}
							else if (dr["DescriptionComp"] != DBNull.Value)
							{
								oSpecialOrderDisplay.Description = Zip.UnZipData((byte[])dr["DescriptionComp"]);
							}

							// The latest schema stores comments compressed and unzips them here;
							// the older schema stores plain text.
							if (SwitchToLatestDBSchemaVersion)
							{
								if (dr["SpecialOrderChangesDocumentComp"] != DBNull.Value)
								{
									oSpecialOrderDisplay.UserComments = Zip.UnZipData((byte[])dr["SpecialOrderChangesDocumentComp"]);
								}
							}
							else if (dr["SpecialOrderChangesDocument"] != DBNull.Value)
							{
								oSpecialOrderDisplay.UserComments = dr["SpecialOrderChangesDocument"].ToString();
							}

							oSpecialOrderDisplayList.Add(oSpecialOrderDisplay);
						}
						return oSpecialOrderDisplayList;
					}
				}
			});
		}

		/// <summary>
		/// Here SpecialUnitStatus is a SpecialOrderStatusID value rather than the enum. QuoteNumber
		/// adds an optional LIKE filter, and there is no config-driven subquery, so only matching
		/// lines are returned.
		/// </summary>
		public override SpecialOrderDisplayList GetSpecialOrderLinesDynamic(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, DateTime[] DateParameters)
		{
			return m_oRetry.ExecuteWithRetry<SpecialOrderDisplayList>(conn =>
			{
				string selectstmt;
				var oSpecialOrderDisplayList = new SpecialOrderDisplayList();
				// The ID of the status named "Error" is looked up on every call, and lines with
				// that ID are always excluded.
				int ErrorID = GetSpecialOrderStatuses().FindSpecialOrderID("Error");
				bool HaveDescriptionColumn = this.HaveDescriptionColumn();

				// This list selects SpecialOrderStatusID and SpecialOrderEngineerOnOrder instead
				// of the SpecialOrderStatus enum column.
				selectstmt = "select Lineitems.lineitemid, quotes.quotenumber, quotes.ClientID, lineitems.LineNumber, lineitemmaster.linenumber as masternumber, lineitemmaster.ItemID, lineitems.SpecialOrderStatusID, lineitemmaster.lineitemmasterid, quotes.quoteid, quotes.userid, quotes.SpecialOrderEngineerOnOrder, " +
					"Quotes.EngineeringDate, Quotes.SpecialOrderAssignedToUserID, Quotes.SpecialOrderOwnerUserID, Quotes.Token, Quotes.OrderDate, Quotes.FirstSentToEngineeringDate, ";
				if (SwitchToLatestDBSchemaVersion)
				{
					selectstmt += " LineItemsSpecialOrderUnit.SpecialOrderApproval, LineItemsSpecialOrderUnit.SpecialOrderWorkStatus, LineItemsSpecialOrderUnit.SpecialOrderChangesDocumentComp, ";
				}
				else
				{
					selectstmt += " Lineitems.SpecialOrderApproval, Lineitems.SpecialOrderChangesDocument, ";
				}
				if (HaveDescriptionColumn)
					selectstmt += "lineitems.Description, lineitems.DescriptionComp ";
				else
					selectstmt += "lineitems.DescriptionComp ";
				selectstmt += " from lineitems inner join lineitemmaster on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid inner join quotes on quotes.quoteid = lineitemmaster.quoteid ";
				if (SwitchToLatestDBSchemaVersion)
				{
					selectstmt += " INNER JOIN LineItemsSpecialOrderUnit ON LineItemsSpecialOrderUnit.LineItemID = lineitems.lineitemid ";
				}
				// -1 means any status ID except the Error ID. Any other value must match exactly
				// and still must not be the Error ID.
				if (SpecialUnitStatus == -1)
				{
					selectstmt = selectstmt + " where status = " + Convert.ToInt32(Quotation.QuoteStatus.Sold).ToString();
					if (!SwitchToLatestDBSchemaVersion)
					{
						selectstmt += " and (lineitems.SpecialOrderUnit = 1 or lineitems.SpecialOrderUnitTiny = 1) ";
					}
					else
					{
						selectstmt += " and (lineitems.SpecialOrderUnitTiny = 1) ";
					}
					selectstmt = selectstmt + " and lineitems.SpecialOrderStatusID <> " + ErrorID.ToString() + "";
				}
				else
				{
					selectstmt = selectstmt + " where status = " + Convert.ToInt32(Quotation.QuoteStatus.Sold).ToString();
					if (!SwitchToLatestDBSchemaVersion)
					{
						selectstmt += " and (lineitems.SpecialOrderUnit = 1 or lineitems.SpecialOrderUnitTiny = 1) ";
					}
					else
					{
						selectstmt += " and (lineitems.SpecialOrderUnitTiny = 1) ";
					}

					selectstmt = selectstmt + " and lineitems.SpecialOrderStatusID = " + SpecialUnitStatus.ToString() + " and lineitems.SpecialOrderStatusID <> " + ErrorID.ToString() + "";
				}
				// A null or empty QuoteNumber skips this filter. Otherwise the value goes through
				// both SQLHelper calls and is placed in single quotes as a LIKE pattern.
				if (QuoteNumber != null && QuoteNumber.Length > 0)
				{
					selectstmt = selectstmt + " AND quotes.quotenumber like " + "'" + SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeNoQuotes(QuoteNumber)) + "'";
				}

				// Comes after the quote-number filter, so it too must begin with its own " and
				// ...".
				selectstmt += SearchCriteria;

				selectstmt += " order by quotes.quotenumber, lineitemmaster.linenumber, lineitems.linenumber";

				using (var command = new SqlCommand(selectstmt, conn))
				{
					command.CommandTimeout = CommandTimeOut;
					command.CommandType = CommandType.Text;
					if (DateParameters != null)
					{
						if (DateParameters[0] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@StartCreationDate", DateParameters[0]));
						if (DateParameters[1] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@EndCreationDate", DateParameters[1]));
						if (DateParameters[2] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@StartEngineeringDate", DateParameters[2]));
						if (DateParameters[3] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@EndEngineeringDate", DateParameters[3]));
						if (DateParameters[4] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@StartFirstEngineeringDate", DateParameters[4]));
						if (DateParameters[5] != DateTime.MinValue)
							command.Parameters.Add(new SqlParameter("@EndFirstEngineeringDate", DateParameters[5]));
					}

					// Rows are mapped the same way as in GetSpecialOrderLines, except that the
					// status comes from SpecialOrderStatusID and OrderPending is also read.
					using (var dr = command.ExecuteReader())
					{
						while (dr.Read())
						{
							var oSpecialOrderDisplay = new SpecialOrderDisplay();
							// A null value in any directly cast column throws an
							// InvalidCastException.
							oSpecialOrderDisplay.ClientID = (Guid)dr["Clientid"];
							oSpecialOrderDisplay.LineItemID = (Guid)dr["LineItemID"];
							oSpecialOrderDisplay.LineItemMasterID = (Guid)dr["LineItemMasterID"];
							oSpecialOrderDisplay.LineNumber = (int)dr["LineNumber"];
							oSpecialOrderDisplay.MasterNumber = (int)dr["MasterNumber"];
							oSpecialOrderDisplay.QuoteID = (Guid)dr["QuoteID"];
							oSpecialOrderDisplay.QuoteNumber = (string)dr["QuoteNumber"];
							oSpecialOrderDisplay.UserID = (Guid)dr["UserID"];
							if (dr["ItemID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.ItemID = (int)dr["ItemID"];
							}

							if (dr["FirstSentToEngineeringDate"] != DBNull.Value)
							{
								oSpecialOrderDisplay.FirstSentToEngineeringDate = Convert.ToDateTime(dr["FirstSentToEngineeringDate"]);
							}
							if (dr["EngineeringDate"] != DBNull.Value)
							{
								oSpecialOrderDisplay.EngineeringDate = Convert.ToDateTime(dr["EngineeringDate"]);
							}

							if (dr["OrderDate"] != DBNull.Value)
							{
								oSpecialOrderDisplay.OrderDate = Convert.ToDateTime(dr["OrderDate"]);
							}
							if (dr["SpecialOrderAssignedToUserID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.AssignedToUserID = (Guid)dr["SpecialOrderAssignedToUserID"];
							}
							if (dr["SpecialOrderOwnerUserID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.OwnerUserID = (Guid)dr["SpecialOrderOwnerUserID"];
							}

							if (dr["Token"] != DBNull.Value)
							{
								oSpecialOrderDisplay.Token = dr["Token"].ToString();
							}
							else
							{
								oSpecialOrderDisplay.Token = string.Empty;
							}

							// A null SpecialOrderEngineerOnOrder is treated as false.
							if (dr["SpecialOrderEngineerOnOrder"] != DBNull.Value)
							{
								oSpecialOrderDisplay.OrderPending = Convert.ToBoolean(dr["SpecialOrderEngineerOnOrder"]);
							}
							else
							{
								oSpecialOrderDisplay.OrderPending = false;
							}
							// A null status ID leaves SpecialOrderStatusID at its default.
							if (dr["SpecialOrderStatusID"] != DBNull.Value)
							{
								oSpecialOrderDisplay.SpecialOrderStatusID = (int)dr["SpecialOrderStatusID"];
							}

							// As in the first method, the older schema never selects this column
							// and always yields Inactive.
							if (SwitchToLatestDBSchemaVersion && dr["SpecialOrderWorkStatus"] != DBNull.Value)
							{
								oSpecialOrderDisplay.SpecialOrderWorkStatus = (Quotation.SpecialOrderWorkStatuses)int.Parse(dr["SpecialOrderWorkStatus"].ToString());
							}
							else
							{
								oSpecialOrderDisplay.SpecialOrderWorkStatus = Quotation.SpecialOrderWorkStatuses.Inactive;
							}

							if (dr["SpecialOrderApproval"] != DBNull.Value)
							{
								if (!SwitchToLatestDBSchemaVersion)
								{
									oSpecialOrderDisplay.Approval = Convert.ToInt32(dr["SpecialOrderApproval"]);
								}
								else
								{
									oSpecialOrderDisplay.Approval = Convert.ToInt16(dr["SpecialOrderApproval"]);
								}
							}
							// The compressed description takes precedence; the plain column is
							// read only when it was selected.
							if (HaveDescriptionColumn)
							{
								if (dr["DescriptionComp"] != DBNull.Value)
								{
									oSpecialOrderDisplay.Description = Zip.UnZipData((byte[])dr["DescriptionComp"]);
								}
								else if (dr["Description"] != DBNull.Value)
								{
									oSpecialOrderDisplay.Description = (string)dr["Description"];
								}
							}
							else if (dr["DescriptionComp"] != DBNull.Value)
							{
								oSpecialOrderDisplay.Description = Zip.UnZipData((byte[])dr["DescriptionComp"]);
							}

							if (SwitchToLatestDBSchemaVersion)
							{
								if (dr["SpecialOrderChangesDocumentComp"] != DBNull.Value)
								{
									oSpecialOrderDisplay.UserComments = Zip.UnZipData((byte[])dr["SpecialOrderChangesDocumentComp"]);
								}
							}
							else if (dr["SpecialOrderChangesDocument"] != DBNull.Value)
							{
								oSpecialOrderDisplay.UserComments = dr["SpecialOrderChangesDocument"].ToString();
							}

							oSpecialOrderDisplayList.Add(oSpecialOrderDisplay);
						}
						return oSpecialOrderDisplayList;
					}
				}
			});
		}
		#endregion
	}
}
