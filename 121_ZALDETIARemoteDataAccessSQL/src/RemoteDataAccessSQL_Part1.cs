/*
 * Builds the list of child quotes linked to a parent quote from the LoadChildQuotes stored
 * procedure, then adds each child's line-group count and discounts. All queries run on the
 * caller's connection, which these methods never open or close. The reader is read to the end and
 * closed before the follow-up queries start, because a connection without multiple active result
 * sets allows only one open reader at a time.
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
		#region Quotation Methods
		private QuoteRelationShipList LoadChildQuotes(Guid QuoteID, Guid? singleChild, SqlConnection pplusConn)
		{
			QuoteRelationShipList childQuotes = new QuoteRelationShipList();
			using (SqlCommand mySqlCommand = new SqlCommand("LoadChildQuotes",
				pplusConn))
			{
				mySqlCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
				// The parameter is sent only when a specific child is asked for; when null it is
				// left out rather than passed as DBNull, so the procedure must cope with its
				// absence.
				if (singleChild.HasValue)
				{
					mySqlCommand.Parameters.AddWithValue("@SpecificQuoteID", singleChild.Value);
				}
				mySqlCommand.CommandType = CommandType.StoredProcedure;
				mySqlCommand.CommandTimeout = CommandTimeOut;
				using (SqlDataReader ChildQuoteReader = mySqlCommand.ExecuteReader())
				{
					while (ChildQuoteReader.Read())
					{
						QuoteRelationShip ChildQuote = new QuoteRelationShip();
						ChildQuote.ChildID = (Guid)ChildQuoteReader["ChildQuoteID"];
						// ParentID comes from the argument, not from the row.
						ChildQuote.ParentID = QuoteID;
						if (ChildQuoteReader["comment"] != System.DBNull.Value)
						{
							ChildQuote.Comment = (string)ChildQuoteReader["comment"];
						}
						if (ChildQuoteReader["Parentquotenumber"] != System.DBNull.Value)
						{
							ChildQuote.ParentQuoteNumber = (string)ChildQuoteReader["Parentquotenumber"];
						}
						if (ChildQuoteReader["Childquotenumber"] != System.DBNull.Value)
						{
							ChildQuote.ChildQuoteNumber = (string)ChildQuoteReader["Childquotenumber"];
						}
						if (ChildQuoteReader["ChildType"] != System.DBNull.Value)
						{
							// The stored integer is cast straight to the enum, so a stored 7
							// becomes (ChildQuoteTypes)7 even if no named member has that value.
							ChildQuote.ChildType = (ChildQuoteTypes)Convert.ToInt32(ChildQuoteReader["ChildType"]);
						}
						if (ChildQuoteReader["QuoteName"] != System.DBNull.Value)
						{
							ChildQuote.ChildQuoteName = (string)ChildQuoteReader["QuoteName"];
						}
						// Totals reset to zero so that a null column reads as zero; the list price
						// and subtotal below have no such reset and keep the object's own initial
						// value.
						ChildQuote.TotalCustomerPrice = decimal.Zero;
						if (ChildQuoteReader["TotalCustomerPrice"] != System.DBNull.Value)
						{
							ChildQuote.TotalCustomerPrice = Convert.ToDecimal(ChildQuoteReader["TotalCustomerPrice"]);
						}
						// Status has no DBNull check, so the column must never be null.
						ChildQuote.Status = (QuoteStatus)Convert.ToInt32(ChildQuoteReader["Status"]);
						ChildQuote.TotalCustomerDiscountAmount = decimal.Zero;
						if (ChildQuoteReader["TotalCustomerQuoteDiscount"] != System.DBNull.Value)
						{
							ChildQuote.TotalCustomerDiscountAmount = Convert.ToDecimal(ChildQuoteReader["TotalCustomerQuoteDiscount"]);
						}
						ChildQuote.SortOrderPosition = 0;
						if (ChildQuoteReader["SortOrder"] != System.DBNull.Value)
						{
							ChildQuote.SortOrderPosition = Convert.ToInt32(ChildQuoteReader["SortOrder"]);
						}
						if (ChildQuoteReader["IntegrationStatus"] != System.DBNull.Value)
						{
							// ToString accepts any column type, unlike the string casts above.
							ChildQuote.IntegrationStatus = ChildQuoteReader["IntegrationStatus"].ToString();
						}
						if (ChildQuoteReader["TotalCustomerListPrice"] != System.DBNull.Value)
						{
							ChildQuote.TotalCustomerListPrice = Convert.ToDecimal(ChildQuoteReader["TotalCustomerListPrice"]);
						}
						if (ChildQuoteReader["TotalCustomerSubTotal"] != System.DBNull.Value)
						{
							ChildQuote.TotalCustomerSubTotal = Convert.ToDecimal(ChildQuoteReader["TotalCustomerSubTotal"]);
						}
						childQuotes.Add(ChildQuote);
					}
					ChildQuoteReader.Close();
				}
			}
			// These queries run only after the reader is closed, and each child costs two more
			// round trips: three children mean seven queries in all.
			foreach (QuoteRelationShip ChildQuote in childQuotes)
			{
				ChildQuote.NumberOfPackages = GetQuoteLineGroupsCount(ChildQuote.ChildID, pplusConn);
			}
			foreach (QuoteRelationShip ChildQuote in childQuotes)
			{
				ChildQuote.Discounts = LoadQuoteDiscounts(ChildQuote.ChildID, pplusConn);
			}
			return childQuotes;
		}

		/// <summary>
		/// COUNT(*) returns one row even when the quote has no groups, giving 0. No timeout is set
		/// here, so SqlCommand's 30-second default applies instead of CommandTimeOut.
		/// </summary>
		private int GetQuoteLineGroupsCount(Guid quoteID, SqlConnection pplusConn)
		{
			int linegroupCount = 0;
			using (SqlCommand sqlCommand = new SqlCommand("SELECT COUNT(*) FROM QuoteLineGroups WHERE QuoteID = @QuoteID",
				pplusConn))
			{
				sqlCommand.Parameters.AddWithValue("@QuoteID", quoteID);
				sqlCommand.CommandType = CommandType.Text;
				using (SqlDataReader reader = sqlCommand.ExecuteReader())
				{
					if (reader.Read())
					{
						linegroupCount = Convert.ToInt32(reader[0]);
					}
				}
			}
			return linegroupCount;
		}
		#endregion
	}
}
