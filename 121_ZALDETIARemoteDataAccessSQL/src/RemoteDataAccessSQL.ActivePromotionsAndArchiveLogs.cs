/*
 * Reads and writes promotions, client lists, pricing-update flags, delayed screen releases,
 * support files, queued e-mails and archived application errors for the remote data-access layer.
 * Every public method runs its SQL inside a retry wrapper. Most use m_oRetry: the (conn, trans)
 * overload for writes and the conn-only overload for reads. The archive readers build their own
 * wrapper over the connection chosen by the view source. The two private promotion loaders take
 * the caller's connection and do no retrying of their own. Both depend on ExecuteReader and
 * SqlCommand running against that connection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.History;
using WeltaRia.WebCommon;
using Newtonsoft.Json;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		/// <summary>
		/// Runs the DeletePromotion procedure and UpdateUsersLastServerUpdate in one retried
		/// transaction. It then sends an ERP update message, but only when the sync setting asks
		/// for it. It returns true whenever nothing throws; the procedure's row count is not looked
		/// at.
		/// </summary>
		public override bool DeletePromotion(int promotionID)
		{
			// Both commands are given the same trans, so the delete and the users'
			// last-server-update stamp happen in one unit of work. If the wrapper retries, both
			// are run again.
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
			    using (SqlCommand c = new SqlCommand("DeletePromotion", conn, trans))
			    {
			        c.CommandType = CommandType.StoredProcedure;
			        c.CommandTimeout = CommandTimeOut;
			        c.Parameters.Add(new SqlParameter("@PromotionID", promotionID));
			        c.ExecuteNonQuery();			// probably should control the NonQuery
			    }
			    // Runs after the delete on the same connection and transaction, so it is retried
			    // along with the delete.
			    UpdateUsersLastServerUpdate(conn, false, trans);
			});
			// This step is outside the retried block. An exception from GetPromotion or
			// SendUpdateMessage comes after the delete has already run. A null AppConfig skips the
			// message.
			if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
			{
				// Send update message to backend
				Promotion promotion = GetPromotion(promotionID);
				// The anonymous type picks these nine promotion fields, and their property names
				// become the JSON keys of the message body.
				var promotionData = new
				{
					promotion.ID,
					promotion.Name,
					promotion.StartDate,
					promotion.StopDate,
					promotion.Description,
					promotion.LastUpdated,
					promotion.BackendName,
					promotion.SelectedOnQuoteHeader,
					promotion.Deleted
				};
				string json = JsonConvert.SerializeObject(promotionData, new JsonSerializerSettings { Formatting = Newtonsoft.Json.Formatting.Indented });
				// The message is keyed by the promotion's ID, written as text, under the
				// PromotionID key type, and posted to the promotion route with the indented JSON
				// as its body.
				SendUpdateMessage(CommonLibrary.SeparationMode.ApiMessageKeyType.PromotionID, promotion.ID.ToString(), "fenmero/v1/promotion", json);
			}
			return true;
		}
		
		/// <summary>
		/// Returns every client's ID, name and integration ID, sorted by name. WhereClause is
		/// pasted after WHERE exactly as given, so it must be valid SQL over the Clients columns;
		/// null or empty means no filter.
		/// </summary>
		public override ClientDataLimitedList GetClientsNamesAndIntegrationIDs(string WhereClause)
		{
			return m_oRetry.ExecuteWithRetry<ClientDataLimitedList>(conn =>
			{
			    ClientDataLimitedList retClients = new WeltaRia.WebCommon.ClientDataLimitedList();

			    string strSql = @"SELECT Clients.ClientID, Clients.ClientName, Clients.IntegrationID FROM Clients";
			    if (!string.IsNullOrEmpty(WhereClause))
			    {
			        strSql = strSql + " WHERE " + WhereClause;
			    }
			    strSql = strSql + " ORDER BY ClientName";

			    using (SqlCommand c = new SqlCommand(strSql, conn))
			    {
			        c.CommandType = CommandType.Text;
			        c.CommandTimeout = CommandTimeOut;
			        using (SqlDataReader r = c.ExecuteReader())
			        {
			            while (r.Read())
			            {
			                ClientDataLimited client = new ClientDataLimited
			                {
			                    ClientID = (Guid)r["ClientID"]
			                };

			                // A null IntegrationID becomes the literal text "None", so callers
			                // cannot tell it apart from a stored value of "None".
			                if (r["IntegrationID"] != DBNull.Value)
			                {
			                    client.IntegrationID = r["IntegrationID"].ToString();
			                }
			                else
			                {
			                    client.IntegrationID = "None";
			                }

			                // The same substitution applies to a null ClientName.
			                if (r["ClientName"] != DBNull.Value)
			                {
			                    client.ClientName = r["ClientName"].ToString();
			                }
			                else
			                {
			                    client.ClientName = "None";
			                }
			                retClients.Add(client);
			            }
			        }
			    }

			    return retClients;
			});
		}

		/// <summary>
		/// Updates the time status in flags at the client table
		/// </summary>
		public override void UpdateClientLastPricingUpdate(int PromotionID, List<Guid> SpecifiedClients)
		{
			// Sends a promotion ID and a client-ID list to ClientSetLastPricingUpdateForPromotion
			// in one retried transaction. The list is built only when PromotionID is zero or less;
			// otherwise @ClientIDs is an empty string and SpecifiedClients is never read.
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
			    string ClientIDs = "";
			    // With PromotionID <= 0, each GUID is followed by a comma, so two clients give
			    // "guidA,guidB,". An empty list gives "". A null list throws at the foreach.
			    if (PromotionID <= 0)
			    {
			        StringBuilder clientIDListSB = new StringBuilder();
			        foreach (Guid clientID in SpecifiedClients)
			        {
			            clientIDListSB.Append(clientID.ToString());
			            clientIDListSB.Append(",");
			        }
			        ClientIDs = clientIDListSB.ToString();
			    }

			    using (SqlCommand c = new SqlCommand("ClientSetLastPricingUpdateForPromotion", conn, trans))
			    {
			        c.CommandType = CommandType.StoredProcedure;
			        c.CommandTimeout = CommandTimeOut;
			        c.Parameters.Add(new SqlParameter("@PromotionID", PromotionID));
			        c.Parameters.Add(new SqlParameter("@ClientIDs", ClientIDs));
			        c.ExecuteNonQuery();			// probably should control the NonQuery
			    }
			});
		}

		/// <summary>
		/// Returns true as soon as one of the client's non-deleted promotions that is not selected
		/// on the quote header has started or ended inside the window between LastCheckedDate and
		/// CurrentDate. Worked through with last check at day 10 and current day 20: a stop on day
		/// 10 counts (&gt;=), a stop on day 20 does not (&lt;), a start on day 10 does not (&gt;),
		/// and a start on day 20 does (&lt;=).
		/// </summary>
		public override bool PromotionsOutOfDate(System.Guid ClientID, DateTime LastCheckedDate, System.DateTime CurrentDate)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
			    bool isOutOfDate = false;
			    using (SqlCommand c = new SqlCommand("SELECT Promotions.StartDate, Promotions.StopDate FROM Promotions INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID " +
			        "WHERE Promotions.Deleted=0 AND PromotionsToClients.ClientID = @ClientID and Promotions.SelectedOnQuoteHeader <> 1", conn))
			    {
			        c.CommandType = CommandType.Text;
			        c.CommandTimeout = CommandTimeOut;
			        c.Parameters.AddWithValue("@ClientID", ClientID);
			        using (SqlDataReader r = c.ExecuteReader())
			        {
			            while (r.Read())
			            {
			                // These comparisons use the full DateTime including its time of day,
			                // unlike the loaders below, which compare a date-only value. A null
			                // StopDate or StartDate makes the cast throw.
			                DateTime promotionEndDate = (DateTime)r["StopDate"];
			                //If the promotion ended after the last check, early out (Guarenteed out of date)
			                if ((promotionEndDate >= LastCheckedDate) && (promotionEndDate < CurrentDate))
			                {
			                    isOutOfDate = true;
			                    break;
			                }
			                DateTime promotionStartDate = (DateTime)r["StartDate"];
			                //If the promotion started after the last check, early out (Guarenteed out of date)
			                if ((promotionStartDate > LastCheckedDate) && (promotionStartDate <= CurrentDate))
			                {
			                    isOutOfDate = true;
			                    break;
			                }
			            }
			        }
			    }

			    return isOutOfDate;
			});
		}

		/// <summary>
		/// Loads the client's non-deleted promotions that are selectable on the quote header, plus
		/// the quote's own promotion. It keeps those whose date range covers the effective date,
		/// and it always keeps QuotePromotionID. It uses the caller's connection and loads no
		/// discounts.
		/// </summary>
		private PromotionList GetActivePromotionsFromDatabaseForQuoteHeader(Guid ClientID, DateTime EffectiveDate, int QuotePromotionID, SqlConnection pplusConn)
		{
			// Truncating to the date makes the window inclusive by day. With a StopDate of day 5
			// at 00:00 and an effective time of day 5 at 14:00, compareDate is day 5 at 00:00,
			// which is <= the stop, so the promotion is active.
			System.DateTime compareDate = EffectiveDate.Date;
			PromotionList promotions = new PromotionList();
			System.Collections.SortedList knownPromotions = new System.Collections.SortedList();

			SqlCommand command = new SqlCommand("SELECT Promotions.* FROM Promotions " +
				   "INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID " +
				   "WHERE Promotions.Deleted=0 AND PromotionsToClients.ClientID = @ClientID and (Promotions.SelectedOnQuoteHeader = 1 or Promotions.ID = @QuotePromotionID)", pplusConn);

			SqlParameter parameter = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
			parameter.Value = ClientID;
			command.Parameters.Add(parameter);
			SqlParameter parameter1 = new SqlParameter("@QuotePromotionID", SqlDbType.Int);
			parameter1.Value = QuotePromotionID;
			command.Parameters.Add(parameter1);
			command.CommandType = CommandType.Text;
			command.CommandTimeout = CommandTimeOut;
			using (SqlDataReader reader = command.ExecuteReader())
			{
			    while (reader.Read())
			    {
			        System.DateTime currentStart = (System.DateTime)reader["StartDate"];
			        System.DateTime currentStop = (System.DateTime)reader["StopDate"];
			        int currentPromotionId = Convert.ToInt32(reader["ID"]);
			        // A promotion whose ID equals QuotePromotionID is returned even outside its
			        // dates; every other row must pass the date test.
			        if ((compareDate >= currentStart && compareDate <= currentStop) || QuotePromotionID == currentPromotionId)
			        {
			            Promotion promotion = new Promotion();
			            promotion.ID = currentPromotionId;
			            promotion.Name = reader["Name"].ToString();
			            promotion.StartDate = currentStart;
			            promotion.StopDate = currentStop;
			            promotion.Description = reader["Description"].ToString();
			            promotion.LastUpdated = (System.DateTime)reader["LastUpdated"];
			            // BackendName and SelectedOnQuoteHeader keep the Promotion defaults when
			            // their columns are null.
			            if (reader["Backendname"] != DBNull.Value)
			            {
			                promotion.BackendName = reader["Backendname"].ToString();
			            }
			            if (reader["SelectedOnQuoteHeader"] != DBNull.Value)
			            {
			                promotion.SelectedOnQuoteHeader = Convert.ToBoolean(reader["SelectedOnQuoteHeader"]);
			            }

			            promotions.Add(promotion);
			            knownPromotions[currentPromotionId] = null; // this places null at the index in the sorted list, essentually creating an index
			        }
			    }
			}

			return promotions;
		}

		/// <summary>
		/// Fills Promotions and Discounts for a client on an effective date by running three
		/// queries through one command on the caller's connection. The first query loads the
		/// promotions, the second their discounts, and the third the client-specific percentage
		/// overrides that replace discount values. Both outputs are always assigned, and they are
		/// empty when no promotion applies.
		/// </summary>
		private void GetActivePromotions(Guid ClientID, DateTime EffectiveDate, out PromotionList Promotions, out DiscountInfoList Discounts, List<int> forcedPromotions, SqlConnection pplusConn)
		{
			// we will just grab the entire dataset and do all our queries aginst it, this will be faster than thousands of individual db lookups later.
			System.DateTime compareDate = EffectiveDate.Date;
			Promotions = new PromotionList();
			Discounts = new DiscountInfoList();
			// Promotion IDs kept by the first pass are stored as keys with null values. The list
			// works as a lookup set for the discount and override passes.
			System.Collections.SortedList knownPromotions = new System.Collections.SortedList();

			string strForcedPromotions = string.Empty;
			// Forced IDs are added to the WHERE clause as an OR ... IN list. This lets them past
			// the SelectedOnQuoteHeader <> 1 filter, but they still have to be linked to the
			// client and not deleted. A null or empty list adds nothing.
			if (forcedPromotions != null && forcedPromotions.Count > 0)
			{
				 strForcedPromotions = " OR Promotions.ID IN (" + ZALDETIA.IDataAccess.HelperFunctions.ConvertIntListToCommaDelimitedList(forcedPromotions) + ")";
			}

			SqlCommand command = new SqlCommand("SELECT Promotions.* FROM Promotions " +
				   "INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID " +
				   "WHERE Promotions.Deleted=0 AND PromotionsToClients.ClientID = @ClientID and (Promotions.SelectedOnQuoteHeader <> 1" + strForcedPromotions +")", pplusConn);
			SqlParameter parameter = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
			parameter.Value = ClientID;
			command.Parameters.Add(parameter);
			command.CommandType = CommandType.Text;
			command.CommandTimeout = CommandTimeOut;
			using (SqlDataReader reader = command.ExecuteReader())
			{
			    while (reader.Read())
			    {
			        System.DateTime currentStart = (System.DateTime)reader["StartDate"];
			        System.DateTime currentStop = (System.DateTime)reader["StopDate"];
			        int currentPromotionId = Convert.ToInt32(reader["ID"]);
			        // The forced check is repeated here because the SQL only brings forced rows
			        // back; this test is what lets them bypass the date window.
			        if ((compareDate >= currentStart && compareDate <= currentStop) || (forcedPromotions != null && forcedPromotions.Contains(currentPromotionId)))
			        {
			            Promotion promotion = new Promotion();
			            promotion.ID = currentPromotionId;
			            promotion.Name = reader["Name"].ToString();
			            promotion.StartDate = currentStart;
			            promotion.StopDate = currentStop;
			            promotion.Description = reader["Description"].ToString();
			            promotion.LastUpdated = (System.DateTime)reader["LastUpdated"];
			            if (reader["Backendname"] != DBNull.Value)
			            {
			                promotion.BackendName = reader["Backendname"].ToString();
			            }
			            if (reader["SelectedOnQuoteHeader"] != DBNull.Value)
			            {
			                promotion.SelectedOnQuoteHeader = Convert.ToBoolean(reader["SelectedOnQuoteHeader"]);
			            }

			            Promotions.Add(promotion);
			            knownPromotions[currentPromotionId] = null; // this places null at the index in the sorted list, essentually creating an index
			        }
			    }
			}

			// With no active promotions, Discounts stays empty and the two discount queries are
			// not run at all.
			if (Promotions.Count == 0)
			{
			    return;		// if we have no prmotions, we have no real indicator anyhow...
			}

			// if we have 1 or more promotions.  Get the list of discounts, only add the ones that are in our active promotions list
			command.CommandText = "SELECT PromotionsToDiscounts.*, Discounts.DiscountName FROM PromotionsToDiscounts " +
				   "INNER JOIN Promotions ON Promotions.ID = PromotionsToDiscounts.PromotionID " +
				   "INNER JOIN PromotionsToClients ON Promotions.ID = PromotionsToClients.PromotionID " +
				   "INNER JOIN Discounts ON Discounts.DiscountID = PromotionsToDiscounts.DiscountID " +
				   "WHERE Promotions.Deleted=0 AND PromotionsToClients.ClientID = @ClientID";

			// The command is reused with the discount text and keeps its @ClientID parameter. The
			// query returns discounts for every promotion linked to the client, and only rows
			// whose PromotionID is in knownPromotions are kept.
			using (SqlDataReader reader = command.ExecuteReader())
			{
			    while (reader.Read())
			    {
			        Int32 currentPromotion = Convert.ToInt32(reader["PromotionID"]);
			        if (knownPromotions.ContainsKey(currentPromotion))		// is this an active promotion ?
			        {
			            // build the object for active discount
			            DiscountInfo discount = new DiscountInfo();
			            discount.Source = DiscountInfo.DiscountSourceEnum.PromotionDiscount;
			            discount.PromotionID = currentPromotion;
			            discount.Name = reader["DiscountName"].ToString();
			            discount.ID = (System.Guid)reader["DiscountID"];
			            // The stored value is a percentage, so it is turned into a fraction: 15
			            // becomes 0.15f.
			            discount.Value = Convert.ToSingle(reader["DiscountPercentage"]) / 100.0f;
			            Discounts.Add(discount);
			        }
			    }
			}

			//
			// get an overridden promotions
			//
			command.CommandText = "SELECT PromotionClientDiscountOverrides.PromotionID, PromotionClientDiscountOverrides.DiscountID, PromotionClientDiscountOverrides.DiscountPercentage FROM Promotions INNER JOIN PromotionsToClients ON " +
				  "PromotionsToClients.PromotionID = Promotions.ID INNER JOIN PromotionClientDiscountOverrides ON " +
				  "PromotionClientDiscountOverrides.PromotionID = Promotions.ID AND PromotionsToClients.ClientID = PromotionClientDiscountOverrides.ClientID WHERE Promotions.Deleted=0 AND PromotionsToClients.ClientID = @ClientID";

			// Each override row for a kept promotion looks for the discount with the same
			// DiscountID and PromotionID and replaces its Value. A value of 12.5 becomes 0.125f.
			// Rows with no matching discount change nothing, and the break stops after the first
			// match.
			using (SqlDataReader reader = command.ExecuteReader())
			{
			    while (reader.Read())
			    {
			        Int32 currentPromotion = Convert.ToInt32(reader["PromotionID"]);
			        if (knownPromotions.ContainsKey(currentPromotion))
			        {
			            System.Guid currentDiscountId = (System.Guid)reader["DiscountID"];
			            foreach (DiscountInfo discount in Discounts)
			            {
			                if (discount.ID == currentDiscountId && discount.PromotionID == currentPromotion)
			                {
			                    discount.Value = Convert.ToSingle(reader["DiscountPercentage"]) / 100.0f;
			                    break;
			                }
			            }
			        }
			    }
			}
		}

		/// <summary>
		/// Passes the option to RetrieveDelayedReleaseScreens and maps each row. A null Lot or
		/// Address1 becomes "", a null PlanShipDate becomes DateTime.MinValue, and a null
		/// ReleaseScreensOption is treated as Never.
		/// </summary>
		public override ZALDETIA.CommonLibrary.QuoteWithReleasableScreensList GetQuotesWithReleasableScreens(int ReleaseScreensOption)
		{
			return m_oRetry.ExecuteWithRetry<CommonLibrary.QuoteWithReleasableScreensList>(conn =>
			{
			    ZALDETIA.CommonLibrary.QuoteWithReleasableScreensList list = new ZALDETIA.CommonLibrary.QuoteWithReleasableScreensList();
			    using (SqlCommand c = new SqlCommand("RetrieveDelayedReleaseScreens", conn))
			    {
			        c.Parameters.Add(new SqlParameter("@Option", ReleaseScreensOption));
			        c.CommandType = CommandType.StoredProcedure;
			        c.CommandTimeout = CommandTimeOut;
			        using (SqlDataReader r = c.ExecuteReader())
			        {
			            while (r.Read())
			            {
			                ZALDETIA.CommonLibrary.QuoteWithReleasableScreens element = new ZALDETIA.CommonLibrary.QuoteWithReleasableScreens();
			                element.QuoteID = (System.Guid)r["QuoteID"];
			                if (r["Lot"] == System.DBNull.Value)
			                {
			                    element.Lot = "";
			                }
			                else
			                {
			                    element.Lot = r["Lot"].ToString();
			                }
			                if (r["Address1"] == System.DBNull.Value)
			                {
			                    element.Address1 = "";
			                }
			                else
			                {
			                    element.Address1 = r["Address1"].ToString();
			                }
			                element.ClientID = (System.Guid)r["ClientID"];
			                element.ClientName = r["ClientName"].ToString();

			                ZALDETIA.CommonLibrary.ReleaseScreensOption releaseScreensOption = r["ReleaseScreensOption"] == System.DBNull.Value ? ZALDETIA.CommonLibrary.ReleaseScreensOption.Never : (ZALDETIA.CommonLibrary.ReleaseScreensOption)Convert.ToInt32(r["ReleaseScreensOption"]);

			                // True only when every bit of the RequireReleaseAllScreensSecurity
			                // value is set in the stored option, whatever other bits it also
			                // carries.
			                element.RequireReleaseAllScreensSecurity = (((int)releaseScreensOption & (int)ZALDETIA.CommonLibrary.ReleaseScreensOption.RequireReleaseAllScreensSecurity) == (int)ZALDETIA.CommonLibrary.ReleaseScreensOption.RequireReleaseAllScreensSecurity);

			                if (r["PlanShipDate"] == System.DBNull.Value)
			                {
			                    element.ShipDate = System.DateTime.MinValue;
			                }
			                else
			                {
			                    element.ShipDate = Convert.ToDateTime(r["PlanShipDate"]);
			                }
			                list.Add(element);
			            }
			        }
			    }
			    return list;
			});
		}

		/// <summary>
		/// Builds a comma-terminated list of quote IDs; two quotes give "idA,idB,". When
		/// MarkAsReadyForRelease is set, it also saves one history entry per quote. All of this,
		/// plus the release procedure call, shares one retried transaction, so a retry writes the
		/// history again. It returns true when nothing throws.
		/// </summary>
		public override bool ReleaseDelayedReleaseScreenLinesForQuotes(System.Collections.Generic.List<Guid> QuoteIDs, bool MarkAsReadyForRelease, DateTime ShipDate, Guid UserID, string ShippingInstructions)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
			    string quoteIds;

			    StringBuilder quoteIDListSB = new StringBuilder();
			    foreach (Guid currentQuoteId in QuoteIDs)
			    {
			        quoteIDListSB.Append(currentQuoteId.ToString());
			        quoteIDListSB.Append(",");

			        if (MarkAsReadyForRelease)
			        {
			            //Add a history entry for each screen being release to indicate who marked it ready for release

			            ZALDETIA.CommonLibrary.Quotation.HistoryEntry he = new CommonLibrary.Quotation.HistoryEntry(currentQuoteId);
			            he.ID = System.Guid.NewGuid();
			            he.MachineID = gMachineID;
			            he.HistoryAction = ZALDETIA.CommonLibrary.Quotation.HistoryAction.ScreenLineReadyForRelease;
			            he.Status = ZALDETIA.CommonLibrary.Quotation.QuoteStatus.ScreenReleaseInProcess;

			            ZALDETIA.CommonLibrary.Quotation.HistoryEntryDetailHeaderList headerList = new CommonLibrary.Quotation.HistoryEntryDetailHeaderList();
			            // The detail records DateTime.MinValue as the old ship date and ShipDate
			            // as the new one. The new date is formatted yyyy-MM-dd with the invariant
			            // culture, so the text does not depend on the server's locale.
			            headerList.AddHistoryEntryDetail("Quote Information",
			                ZALDETIA.CommonLibrary.Quotation.HistoryDetailHandling.ValueSetWithNewItem,
			                "Requested Screen Ship Date",
			                string.Format("{0:yyyy-MM-dd}", DateTime.MinValue),
			                ShipDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));
			            he.HistoryEntryDetailHeaderList = headerList;

			            // The history is saved with this instance's UserID and MachineID, not the
			            // UserID parameter, and it uses the same conn and trans as the release
			            // procedure.
			            _historyService.SaveQuoteHistory(he, this.UserID, this.MachineID, DateTime.MinValue, conn, trans);
			        }
			    }
			    quoteIds = quoteIDListSB.ToString();

			    using (SqlCommand c = new SqlCommand("ReleaseDelayedReleaseScreenLinesForQuotes", conn, trans))
			    {
			        c.CommandType = CommandType.StoredProcedure;
			        c.CommandTimeout = CommandTimeOut;
			        c.Parameters.Add(new SqlParameter("@QuoteIDs", quoteIds));
			        c.Parameters.Add(new SqlParameter("@MarkAsReadyForRelease", MarkAsReadyForRelease));
			        c.Parameters.Add(new SqlParameter("@ShipDate", ShipDate));
			        c.Parameters.Add(new SqlParameter("@UserID", UserID));
			        // The configured notes-field setting is sent as its ToString() text, and this
			        // line reads AppConfig directly.
			        c.Parameters.AddWithValue("@LineItemNotesField",
			            AppConfig.LineItemNotesFieldForReleaseScreensShippingInstructions.ToString());
			        c.Parameters.AddWithValue("@ShippingInstructions",
			            ShippingInstructions);
			        // probably should control the NonQuery
			        c.ExecuteNonQuery();
			    }
			    return (true);
			});
		}

		/// <summary>
		/// Opens a retried transaction and hands it to the overload that takes a connection and
		/// transaction, so that overload's work is retried as a unit.
		/// </summary>
		public override void UpdateLastQuoteHeaderChange(Guid QuoteID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
			    UpdateLastQuoteHeaderChange(QuoteID, conn, trans);
			});
		}

		/// <summary>
		/// Downloads each support-file row returned for tableID into a file under appPath +
		/// "TempUploads\", and returns the last file name read, or "" when there are no rows.
		/// appPath is joined without a separator, so it must end in one.
		/// </summary>
		public override string LoadSupportData(string appPath, Guid tableID)
		{
			return m_oRetry.ExecuteWithRetry<string>(conn =>
			{
			    string retFileName = "";
			    // Get path and zipfilename to store file.
			    StringBuilder path = new StringBuilder(String.Format("{0}TempUploads\\",
			        appPath));

			    StringBuilder zipFileNameAndPath = new StringBuilder(String.Format("{0}{1}.zip",
			        path.ToString(),
			        tableID));


			    using (SqlCommand c = new SqlCommand("RetreiveSupportFiles", conn))
			    {
			        c.CommandType = CommandType.StoredProcedure;
			        c.CommandTimeout = CommandTimeOut;
			        c.Parameters.AddWithValue("@TableID", tableID);
			        using (SqlDataReader reader = c.ExecuteReader())
			            while (reader.Read())
			            {
			                // Columns are checked by name. Column 0 must be Filename for a name to
			                // be read, and column 1 must be Contents for a file to be written;
			                // otherwise that step is skipped for the row.
			                if (reader.GetName(0).Trim().Equals("Filename",
			                    StringComparison.OrdinalIgnoreCase))
			                {
			                    retFileName = reader.GetString(0);
			                    zipFileNameAndPath.Append(retFileName);
			                }

			                if (reader.GetName(1).Trim().Equals("Contents",
			                    StringComparison.OrdinalIgnoreCase))
			                {
			                    using (FileStream fs = new FileStream(zipFileNameAndPath.ToString(),
			                        FileMode.Create, FileAccess.Write))
			                    {
			                        byte[] byteBuffer = new byte[1024];
			                        long bufferIndex = 0;
			                        // The blob is copied in 1024-byte chunks, and bufferIndex is
			                        // the offset into the field. A 2500-byte value reads 1024,
			                        // 1024 and then 452 bytes, and the next call returns 0, which
			                        // ends the loop.
			                        long bytesRead = reader.GetBytes(1, 0, byteBuffer, 0, byteBuffer.Length);
			                        while (bytesRead > 0)
			                        {
			                            fs.Write(byteBuffer,
			                                     0,
			                                     (int)bytesRead);
			                            bufferIndex = bufferIndex +
			                                          bytesRead;
			                            bytesRead = reader.GetBytes(1, bufferIndex, byteBuffer, 0, byteBuffer.Length);
			                        }

			                        fs.Flush();
			                        fs.Close();
			                    }
			                }
			            }
			    }

			    return (retFileName);
			});
		}

		/// <summary>
		/// Returns the first column of each row from RetreiveUserSupportFiles as a string; a null
		/// value makes GetString throw.
		/// </summary>
		public override System.Collections.Generic.List<string> RetreiveSupportFileList(Guid userID)
		{
			return m_oRetry.ExecuteWithRetry<System.Collections.Generic.List<String>>(conn =>
			{
			    System.Collections.Generic.List<string> supportFileList = new System.Collections.Generic.List<string>();

			    using (SqlCommand c = new SqlCommand("RetreiveUserSupportFiles", conn))
			    {
			        c.CommandType = CommandType.StoredProcedure;
			        c.CommandTimeout = CommandTimeOut;
			        c.Parameters.AddWithValue("@UserID", userID);

			        using (SqlDataReader r = c.ExecuteReader())
			        {
			            while (r.Read())
			            {
			                supportFileList.Add(r.GetString(0));
			            }
			        }
			    }

			    return supportFileList;
			});
		}

		/// <summary>
		/// Queues a message tied to a quote by inserting it through SendReportEmail in a retried
		/// transaction. It gets a new row ID, LineItemID Guid.Empty, normal priority and null
		/// report fields. No CommandTimeout is set, so the command's default applies.
		/// </summary>
		public override bool SendEmailMessage(System.Guid quoteID, string subject, string emailAddress, string fromEmail, string emailMessage)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand("SendReportEmail", conn, trans))
				{
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@ID", System.Guid.NewGuid());
					c.Parameters.AddWithValue("@QuoteID", quoteID);
					c.Parameters.AddWithValue("@LineItemID", System.Guid.Empty);
					c.Parameters.AddWithValue("@MessageFrom", fromEmail);
					c.Parameters.AddWithValue("@MailPriority", Convert.ToInt32(ZALDETIA.CommonLibrary.EmailPriority.Normal));
					c.Parameters.AddWithValue("@Message", emailMessage);
					c.Parameters.AddWithValue("@MessageSubject", subject);
					c.Parameters.AddWithValue("@MessageTo", emailAddress);
					c.Parameters.AddWithValue("@Report", DBNull.Value);
					c.Parameters.AddWithValue("@ReportOptionXML", DBNull.Value);
					c.Parameters.AddWithValue("@NonQuoteReportType", DBNull.Value);
					// The parameter is typed Image explicitly, so the null value is sent with that
					// SQL type.
					c.Parameters.Add("@NonQuoteReportDataSourceXMLComp", SqlDbType.Image).Value = DBNull.Value;
					c.ExecuteNonQuery();
				}
				return true;
			});
		}

		public override bool SendEmailMessage(string emailTo, string emailFrom, string emailSubject, string emailMessage)
		{
			return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand("SendReportEmail", conn, trans))
				{
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@ID", System.Guid.NewGuid());
					c.Parameters.AddWithValue("@QuoteID", DBNull.Value);
					c.Parameters.AddWithValue("@LineItemID", System.Guid.Empty);
					c.Parameters.AddWithValue("@MessageFrom", emailFrom);
					c.Parameters.AddWithValue("@MailPriority", Convert.ToInt32(ZALDETIA.CommonLibrary.EmailPriority.Normal));
					c.Parameters.AddWithValue("@Message", emailMessage);
					c.Parameters.AddWithValue("@MessageSubject", emailSubject);
					c.Parameters.AddWithValue("@MessageTo", emailTo);
					c.Parameters.AddWithValue("@Report", DBNull.Value);
					c.Parameters.AddWithValue("@ReportOptionXML", DBNull.Value);
					c.Parameters.AddWithValue("@NonQuoteReportType", DBNull.Value);
					c.Parameters.Add("@NonQuoteReportDataSourceXMLComp", SqlDbType.Image).Value = DBNull.Value;
					c.ExecuteNonQuery();
				}
				return true;
			});
		}

		/// <summary>
		/// Returns true only when the first row for the client has a non-null, non-empty
		/// POMSBranch. Later rows are ignored, and a value made only of spaces still counts as
		/// present.
		/// </summary>
		public override bool GetClientGroupsIntegration(System.Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
			    using (SqlCommand c = new SqlCommand("select POMSBranch from ClientsGroups where clientid = @ClientID", conn))
			    {
			        c.Parameters.AddWithValue("@ClientID", ClientID);
			        using (SqlDataReader sqlReader = c.ExecuteReader())
			        {
			            if (sqlReader.Read())
			            {
			                if (!sqlReader.IsDBNull(0))
			                {
			                    if (sqlReader.GetString(0).Length > 0)
			                        return (true);	//  we got a valid group, is not a blank string, return true
			                }
			            }
			        }
			    }

			    return false;
			});
		}

		#region GetArchiveXXX

		/// <summary>
		/// Opens a retry wrapper over the connection chosen for the view source and returns the
		/// distinct user names in ApplicationErrors, sorted, with nulls left out.
		/// </summary>
		public override List<string> GetArchiveUsers(CommonLibrary.ArchiveLogViewSource source)
		{
			return CreateSqlServerRetry(GetSqlConnection(source)).ExecuteWithRetry<List<string>>(conn =>
			{
				List<string> users = new List<string>();
				using (SqlCommand c = new SqlCommand("select distinct UserName from ApplicationErrors order by username", conn))
				{
					c.CommandType = CommandType.Text;
					using (SqlDataReader sqlReader = c.ExecuteReader())
					{
						while (sqlReader.Read())
						{
							if (!sqlReader.IsDBNull(0))
							{
								users.Add(sqlReader.GetString(0));
							}
						}
					}
				}
				return users;
			});
		}

		/// <summary>
		/// Rejects a search whose start or stop date is DateTime.MinValue before any connection is
		/// made. It then reads up to MaxRecords errors, newest first, from the source's database.
		/// </summary>
		public override CommonLibrary.ArchiveApplicationErrorList GetArchiveApplicationErrors(
			CommonLibrary.ArchiveLogSearch search,
			CommonLibrary.ArchiveLogViewSource source)
		{
			if (search.StartDate == DateTime.MinValue || search.StopDate == DateTime.MinValue)
			{
				throw new Exception("ERROR - start/stop dates must be specified");
			}

			return CreateSqlServerRetry(GetSqlConnection(source)).ExecuteWithRetry<CommonLibrary.ArchiveApplicationErrorList>(conn =>
			{
				ZALDETIA.CommonLibrary.ArchiveApplicationErrorList errors = new CommonLibrary.ArchiveApplicationErrorList();
				string strSql = "select top (@MaxRecords)  WareHouseID, UserName, ErrorNumber, ErrorSeverity, ErrorState, ErrorMessage, OccurrenceTime, Notes from ApplicationErrors";
				// Style 101 turns OccurrenceTime into date-only text, which is compared with the
				// two date parameters. Both ends are therefore inclusive by whole day.
				strSql = strSql + " Where Convert(varchar(10),OccurrenceTime,101) Between @StartDate AND @StopDate ";
				// The user-name filter and its parameter are added only for a non-empty name; null
				// or "" searches all users.
				bool bHasUserName = search.UserName != null && search.UserName.Length > 0;
				if (bHasUserName)
				{
					strSql += " and UserName = @UserName";
				}

				strSql += " order by OccurrenceTime DESC ";

				using (SqlCommand c = new SqlCommand(strSql, conn))
				{
					c.CommandType = CommandType.Text;
					// TOP (@MaxRecords) caps the rows after the DESC sort, so the newest errors
					// are kept.
					c.Parameters.AddWithValue("@MaxRecords", search.MaxRecords);
					c.Parameters.AddWithValue("@StartDate", search.StartDate.Date);
					c.Parameters.AddWithValue("@StopDate", search.StopDate.Date);
					if (bHasUserName)
					{
						c.Parameters.AddWithValue("@UserName", search.UserName);
					}

					using (SqlDataReader sqlReader = c.ExecuteReader())
					{
						while (sqlReader.Read())
						{
							CommonLibrary.ArchiveApplicationError error = new CommonLibrary.ArchiveApplicationError();
							// WareHouseID and UserName are read without a null check, so a null
							// there throws. Columns 2 to 7 keep the object's defaults when null.
							error.WarehouseID = sqlReader.GetInt32(0);
							error.UserName = sqlReader.GetString(1);
							if (!sqlReader.IsDBNull(2))
							{
								error.ErrorNumber = sqlReader.GetInt32(2);
							}

							if (!sqlReader.IsDBNull(3))
							{
								error.ErrorSeverity = sqlReader.GetInt32(3);
							}

							if (!sqlReader.IsDBNull(4))
							{
								error.ErrorState = sqlReader.GetInt32(4);
							}

							if (!sqlReader.IsDBNull(5))
							{
								error.ErrorMessage = sqlReader.GetString(5);
							}

							if (!sqlReader.IsDBNull(6))
							{
								error.OccurenceTime = sqlReader.GetDateTime(6);
							}

							if (!sqlReader.IsDBNull(7))
							{
								error.Notes = sqlReader.GetString(7);
							}
							errors.Add(error);
						}
					}
				}
				return errors;
			});
		}

		#endregion GetArchiveXXX
	}
}
