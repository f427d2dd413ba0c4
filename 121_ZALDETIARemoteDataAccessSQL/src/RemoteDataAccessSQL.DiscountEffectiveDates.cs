/*
 * Reads and writes the lock timestamp and the changed flag on quote rows, and loads a client's or
 * shipping address's discount percentages together with their date-ranged overrides.
 * GetDiscountsForClient reads base percentages and preset links, attaches buckets, then hands the
 * date-matched override rows to ModifyDiscountValuesOnEffectiveDate, which replaces values first
 * from client overrides and then from preset overrides. Other readers return the raw
 * effective-date rows for a client or a shipping address, and one writer replaces a shipping
 * address's rows for a discount by deleting and re-inserting them. Public overrides pass their
 * work as a delegate to m_oRetry.ExecuteWithRetry, which supplies the connection, plus a
 * transaction for the writes.
 */
#region Using Declarations
using ZALDETIA.History;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using System.Globalization;
using System.Net.Sockets;
using System.Web;
using Microsoft.VisualBasic;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Text;
using ZALDETIA.CommonLibrary.Quotation;
using System.Transactions;
using FENMERO.ParadigmSqlRetry;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Security.Cryptography.X509Certificates;
using System.IO.Compression;
using System.Net.Http;
using Newtonsoft.Json.Linq;
using System.Runtime.Caching;
using ZALDETIA.StockUnitDataAccess;
using System.Reflection.Emit;
#endregion Using Declarations

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		/// <summary>
		/// Sets the last update time for the lock of the quote
		/// </summary>
		/// <param name="QuoteID"></param>
		private bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, SqlConnection conn, SqlTransaction trans, string source = "Source not set")
		{
			string sSql;
			bool bHasValue = true;

			DateTime oLastServerUpdate = DateTime.MinValue;

			// MinValue and MaxValue act as sentinels: MinValue clears the column to NULL, MaxValue
			// stores the current server time, and any other value is stored as given.
			if (LastServerUpdate == DateTime.MinValue)
			{
				sSql = "update quotes set lastserverupdate = null where quoteid = @QuoteID";
				bHasValue = false;
			}
			else if (LastServerUpdate == DateTime.MaxValue)
			{
				// Formatting and re-parsing with the same pattern drops fractional seconds, so a
				// server time of 10:15:30.789 is stored as 10:15:30.
				oLastServerUpdate = DateTime.ParseExact(GetServerTime().ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
				sSql = "update quotes set lastserverupdate = @LastServerUpdate where quoteid = @QuoteID";

			}
			else
			{
				oLastServerUpdate = DateTime.ParseExact(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
				sSql = "update quotes set lastserverupdate = @LastServerUpdate where quoteid = @QuoteID";
			}

			using (SqlCommand mySqlCommand = new SqlCommand(sSql, conn, trans))
			{
				SqlParameter oParam1 = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
				oParam1.Value = QuoteID;
				mySqlCommand.Parameters.Add(oParam1);

				// Only the two branches that store a value reference @LastServerUpdate; the NULL
				// branch's SQL has no such placeholder, so the parameter is added only then.
				if (bHasValue)
				{
					SqlParameter oParam2 = new SqlParameter("@LastServerUpdate", SqlDbType.DateTime);
					oParam2.Value = oLastServerUpdate;
					mySqlCommand.Parameters.Add(oParam2);
				}

				mySqlCommand.CommandTimeout = CommandTimeOut;
				mySqlCommand.ExecuteNonQuery();
			}

			// The history entry is saved on the same connection and transaction as the update, so
			// both belong to one unit of work. When clearing, oLastServerUpdate is still MinValue,
			// so the note carries MinValue's formatted text rather than a real time.
			var oHistoryEntry = new HistoryEntry();
			oHistoryEntry.QuoteID = QuoteID;
			oHistoryEntry.Sequence = 0;
			oHistoryEntry.ID = Guid.NewGuid();
			oHistoryEntry.HistoryAction = HistoryAction.UpdateLock;
			oHistoryEntry.Note = "Update LastServerUpdate: " + oLastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss");
			// A null or empty source leaves AdditionalDetail at its default rather than storing an
			// empty string.
			if(!String.IsNullOrEmpty(source))
			{
				oHistoryEntry.AdditionalDetail = source;
			}

			_historyService.SaveQuoteHistory(oHistoryEntry, UserID, MachineID, DateTime.MinValue, conn, trans);

			// Every path that completes returns true; failures surface only as exceptions.
			return true;
		}

		#region tested?
		/// <summary>
		/// Runs the private overload inside a transactional delegate, so the update and its
		/// UpdateLock history entry are both done inside the same ExecuteWithRetry call.
		/// </summary>
		public override bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, string source = "Source not set")
		{
			return m_oRetry.ExecuteWithRetry<bool>(delegate (SqlConnection conn, SqlTransaction trans)
			{
				return this.SetLastUpdateTime(QuoteID, LastServerUpdate, conn, trans, source);
			});

		}

        /// <summary>
        /// Changed is written as 1 or 0 through Convert.ToInt32 into an Int parameter; the delegate
        /// returns nothing, so the retry wrapper's non-generic form is used.
        /// </summary>
        public override void SetQuoteChangedFlag(Guid QuoteID, bool Changed)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (var cmd = new SqlCommand("update quotes set QuoteChanged = @QuoteChanged where quoteid = @QuoteID", conn, trans))
                {
                    var quoteChanged = new SqlParameter("@QuoteChanged", SqlDbType.Int)
                    { Value = Convert.ToInt32(Changed) };
                    cmd.Parameters.Add(quoteChanged);

                    var quoteId = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier)
                    { Value = QuoteID };
                    cmd.Parameters.Add(quoteId);

                    cmd.CommandTimeout = CommandTimeOut;

                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Uses the same sentinel rules as the private overload, but writes history only when Log
        /// is true. It does so through CreateLockQuoteHistory after the retry call, without the
        /// connection or transaction, and passes the caller's LastServerUpdate, so a MaxValue
        /// sentinel reaches history unchanged instead of the server time stored in the row.
        /// </summary>
        public override bool SetLastUpdateTime(Guid QuoteID, DateTime LastServerUpdate, bool Log, string source = "Source not set")
        {
            m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
            {
                string sSql;
                bool bHasValue = true;
                DateTime oLastServerUpdate = DateTime.MinValue;

                if (LastServerUpdate == DateTime.MinValue)
                {
                    sSql = "update quotes set lastserverupdate = null where quoteid = @QuoteID";
                    bHasValue = false;
                }
                else if (LastServerUpdate == DateTime.MaxValue)
                {
                    oLastServerUpdate = DateTime.ParseExact(GetServerTime().ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                    sSql = "update quotes set lastserverupdate = @LastServerUpdate where quoteid = @QuoteID";

                }
                else
                {
                    oLastServerUpdate = DateTime.ParseExact(LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                    sSql = "update quotes set lastserverupdate = @LastServerUpdate where quoteid = @QuoteID";
                }

                using (SqlCommand mySqlCommand = new SqlCommand(sSql, conn, trans))
                {
                    SqlParameter oParam1 = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    oParam1.Value = QuoteID;
                    mySqlCommand.Parameters.Add(oParam1);

                    if (bHasValue)
                    {
                        SqlParameter oParam2 = new SqlParameter("@LastServerUpdate", SqlDbType.DateTime);
                        oParam2.Value = oLastServerUpdate;
                        mySqlCommand.Parameters.Add(oParam2);
                    }

                    mySqlCommand.CommandTimeout = CommandTimeOut;
                    mySqlCommand.ExecuteNonQuery();
                }
            });

            if (Log)
            {
                _historyService.CreateLockQuoteHistory(false, QuoteID, UserID, MachineID, LastServerUpdate);
            }

            // Returns true whenever ExecuteWithRetry and the optional history call finish without
            // throwing.
            return true;
        }
		#endregion

		/// <summary>
		/// Gets the last update time for the lock of the quote
		/// </summary>
		/// <param name="QuoteID"></param>
		public override DateTime GetLastUpdateTime(Guid QuoteID)
		{
			// The read needs no transaction, so the delegate takes only a connection. A missing
			// quote row and a NULL column both yield DateTime.MinValue, the same value that
			// SetLastUpdateTime treats as "clear".
			return m_oRetry.ExecuteWithRetry<DateTime>(delegate (SqlConnection conn)
			{
				string sSql;

				DateTime oLastServerUpdate = DateTime.MinValue;

				sSql = "Select LastServerUpdate from Quotes where QuoteID = @QuoteID";
				using (SqlCommand mySqlCommand = new SqlCommand(sSql, conn))
				{
					SqlParameter oParam1 = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
					oParam1.Value = QuoteID;
					mySqlCommand.Parameters.Add(oParam1);

					mySqlCommand.CommandType = CommandType.Text;
					mySqlCommand.CommandTimeout = CommandTimeOut;

					using (SqlDataReader mySqlDataReader = mySqlCommand.ExecuteReader())
					{
						if (mySqlDataReader.Read())
						{
							if (!mySqlDataReader.IsDBNull(0))
							{
								oLastServerUpdate = mySqlDataReader.GetDateTime(0);
							}
						}
					}
				}
				return oLastServerUpdate;
			});
		}

		/// <summary>
		/// Builds the client's discount list in three steps: base rows from Discounts2Clients,
		/// buckets per discount, then effective-date overrides for EffectiveDate applied by
		/// ModifyDiscountValuesOnEffectiveDate. The connection is used directly, so the caller owns
		/// its lifetime and any retry.
		/// </summary>
		private DiscountInfoList GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate, SqlConnection pplusConn)
		{
			var DiscountCollection = new DiscountInfoList();

			// Maps DiscountID to PresetDiscountID for base rows that name a preset. Add throws
			// ArgumentException if the client has two Discounts2Clients rows with a preset for the
			// same discount.
			Dictionary<Guid, Guid> discountsWithPreset = new Dictionary<Guid, Guid>();
			List<Guid> DiscountIDs = new List<Guid>();
			var discountSb = new StringBuilder();
			discountSb.Append("SELECT Discounts.DiscountID, Discounts.DiscountName, Discounts2Clients.DiscountPercent, Discounts2Clients.Token, Discounts2Clients.PresetDiscountID ");
			discountSb.Append("FROM Clients ");
			discountSb.Append("INNER JOIN Discounts2Clients ON Clients.ClientID = Discounts2Clients.ClientID  ");
			discountSb.Append("INNER JOIN Discounts ON Discounts.DiscountID = Discounts2Clients.DiscountID ");
			discountSb.Append("WHERE (((Clients.ClientID)=@ClientID))");
			SqlCommand discountCommand = new SqlCommand(discountSb.ToString(), pplusConn);
			SqlParameter param1 = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
			param1.Value = ClientID;
			discountCommand.Parameters.Add(param1);
			discountCommand.CommandTimeout = CommandTimeOut;
			discountCommand.CommandType = CommandType.Text;


			using (SqlDataReader dr = discountCommand.ExecuteReader())
			{
				while (dr.Read())
				{
					var newDiscount = new DiscountInfo();
					newDiscount.ID = ((System.Guid)(dr["DiscountID"]));
					newDiscount.Name = (string)dr["DiscountName"];

					if (dr["PresetDiscountID"] != DBNull.Value)
						discountsWithPreset.Add(newDiscount.ID, (Guid)dr["PresetDiscountID"]);

					// The base percentage is only a starting value; it may be replaced later by a
					// client override or a preset override.
					newDiscount.Value = System.Convert.ToSingle(dr["DiscountPercent"]);
					newDiscount.Source = DiscountInfo.DiscountSourceEnum.user;
					if (dr["Token"] != DBNull.Value)
					{
						newDiscount.Token = (string)dr["Token"];
					}
					DiscountCollection.Add(newDiscount);
					DiscountIDs.Add(newDiscount.ID);
				}
			}

			// Buckets are keyed by discount ID; a discount with no entry keeps its Buckets
			// property unchanged.
			var discountBuckets = GetDiscountBucketsForClient(ClientID, pplusConn, EffectiveDate);

			foreach (DiscountInfo discount in DiscountCollection)
			{
				if (discountBuckets.ContainsKey(discount.ID))
					discount.Buckets = discountBuckets[discount.ID];
			}

			// DiscountIDs holds every discount read above, so overrides are fetched only for
			// discounts the client actually has.
			var effectiveDates = GetEffectiveDatesForClientDiscountIds(EffectiveDate, ClientID, DiscountIDs, pplusConn);

			ModifyDiscountValuesOnEffectiveDate(DiscountCollection, effectiveDates, discountsWithPreset, EffectiveDate, pplusConn);

			return DiscountCollection;
		}

		/// <summary>
		/// Mutates both the discounts and the caller's preset map. Pass one: an override row for
		/// the date sets Value to its Percent, and its preset replaces or removes the base preset
		/// link. Pass two: a preset with its own override row for the date wins over both. Example:
		/// base 10, client override 12 with preset P, preset P override 15 gives 15; if the client
		/// override names no preset, any base link is removed and the value stays 12.
		/// </summary>
		private void ModifyDiscountValuesOnEffectiveDate(DiscountInfoList discounts, Dictionary<Guid, ClientDiscountEffectiveDate> discountsEffectiveDates,
							Dictionary<Guid, Guid> discountsWithPresets, DateTime effectiveDate, SqlConnection pplusConn)
		{
			foreach (DiscountInfo discount in discounts)
			{
				ClientDiscountEffectiveDate discountEffectiveDate;
				if (discountsEffectiveDates.TryGetValue(discount.ID, out discountEffectiveDate))
				{
					discount.Value = discountEffectiveDate.Percent;
					// A Guid.Empty PresetDiscountID on the override means "no preset" for that
					// date, so a preset link taken from the base row must be dropped.
					if (discountEffectiveDate.PresetDiscountID != Guid.Empty)
						if (discountsWithPresets.ContainsKey(discount.ID))
							discountsWithPresets[discount.ID] = discountEffectiveDate.PresetDiscountID;
						else discountsWithPresets.Add(discount.ID, discountEffectiveDate.PresetDiscountID);
					else if (discountsWithPresets.ContainsKey(discount.ID))
						discountsWithPresets.Remove(discount.ID);
				}
			}

			// The preset lookup is skipped when no discount is linked to a preset, which avoids a
			// query with an empty ID list.
			if (discountsWithPresets.Count > 0)
			{
				var presetIDs = discountsWithPresets.Values.ToList<Guid>();
				var PresetEffectiveDates = GetEffectiveDatesForPresetDiscountIds(effectiveDate, presetIDs, pplusConn);

				foreach (DiscountInfo discount in discounts)
				{
					if (discountsWithPresets.ContainsKey(discount.ID))
					{
						Guid presetId = discountsWithPresets[discount.ID];
						// A preset with no override row for the date leaves the value from pass
						// one or from the base row.
						if (PresetEffectiveDates.ContainsKey(presetId))
							discount.Value = PresetEffectiveDates[presetId].Percent;
					}
				}

			}
		}

		/// <summary>
		/// Wraps the connection-taking overload below in a retry call; an empty discountID returns
		/// all of the client's rows.
		/// </summary>
		public override ClientDiscountEffectiveDateList GetClientDiscountEffectiveDates(Guid clientID, Guid discountID)
		{
			return m_oRetry.ExecuteWithRetry<ClientDiscountEffectiveDateList>(delegate (SqlConnection conn)
			{
				return GetClientDiscountEffectiveDates(clientID, discountID, conn);
			});
		}

		/// <summary>
		/// Returns the client's rows grouped by DiscountID, with no date filter. An empty clientID
		/// returns an empty dictionary without querying. A null or empty discountIDs drops the IN
		/// filter and returns rows for every discount of the client.
		/// </summary>
		public override Dictionary<Guid, ClientDiscountEffectiveDateList> GetClientDiscountEffectiveDates(Guid clientID, List<Guid> discountIDs)
		{
			return m_oRetry.ExecuteWithRetry<Dictionary<Guid, ClientDiscountEffectiveDateList>>(delegate (SqlConnection conn)
			{
				Dictionary<Guid, ClientDiscountEffectiveDateList> effectiveDates = new Dictionary<Guid, ClientDiscountEffectiveDateList>();

				StringBuilder ids = new StringBuilder();
				if (discountIDs != null && discountIDs.Count > 0)
				{
					var appendComma = false;
					// Builds one placeholder per ID so each value is sent as a parameter; three
					// IDs give "@DiscountID0,@DiscountID1,@DiscountID2".
					for (int index = 0; index < discountIDs.Count; index++)
					{
						if (appendComma) { ids.Append(','); } else { appendComma = true; }
						ids.Append("@DiscountID").Append(index);
					}
				}

				if (clientID != Guid.Empty)
				{
					string sSql = @"SELECT cld.*, pd.PresetName, pd.DiscountPercent 
                                FROM ClientDiscountEffectiveDates cld
                                LEFT JOIN PresetDiscounts pd ON cld.PresetDiscountID = pd.PresetDiscountID
                                WHERE cld.ClientID = @ClientID";

					if (ids.Length > 0)
						sSql += " AND cld.DiscountID IN (" + ids.ToString() + ") ";

					using (SqlCommand mySqlCommand = new SqlCommand(sSql, conn))
					{
						mySqlCommand.Parameters.Add(new SqlParameter("@ClientID", clientID));
						// ids is non-empty only when discountIDs is non-null with at least one
						// item, so indexing discountIDs here cannot hit null.
						if (ids.Length > 0)
						{
							for (int index = 0; index < discountIDs.Count; index++)
								mySqlCommand.Parameters.Add(new SqlParameter("@DiscountID" + index, discountIDs[index]));
						}
						mySqlCommand.CommandTimeout = CommandTimeOut;
						mySqlCommand.CommandType = CommandType.Text;

						using (SqlDataReader dr = mySqlCommand.ExecuteReader())
						{
							while (dr.Read())
							{
								var ed = new ClientDiscountEffectiveDate();

								ed.ClientID = clientID;
								ed.DiscountID = (Guid)dr["DiscountID"];
								// A NULL Value leaves Percent at its default.
								if (dr["Value"] != DBNull.Value)
								{
									ed.Percent = Convert.ToSingle(dr["Value"]);
								}

								if (dr["PresetDiscountID"] != DBNull.Value)
								{
									var presetDiscount = new PresetDiscount((Guid)dr["PresetDiscountID"]);
									presetDiscount.PresetDiscountName = dr["PresetName"].ToString();
									// DiscountPercent comes from the LEFT JOIN, so it is DBNull
									// when no PresetDiscounts row matches, and the conversion then
									// throws InvalidCastException.
									presetDiscount.DiscountPercent = Convert.ToSingle(dr["DiscountPercent"]);
									ed.PresetDiscount = presetDiscount;
								}

								object oTmp;
								oTmp = dr["StartDate"];
								// NULL StartDate and EndDate both read as DateTime.MaxValue and
								// NULL LastUpdated as MinValue; .Date drops the time of day from
								// every value.
								ed.StartDate = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MaxValue : oTmp)).Date;
								oTmp = dr["EndDate"];
								ed.EndDate = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MaxValue : oTmp)).Date;
								oTmp = dr["LastUpdated"];
								ed.LastUpdated = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MinValue : oTmp)).Date;

								// Creates the list for a discount the first time one of its rows
								// is seen, so every key maps to at least one row.
								if (!effectiveDates.ContainsKey(ed.DiscountID))
									effectiveDates.Add(ed.DiscountID, new ClientDiscountEffectiveDateList());

								effectiveDates[ed.DiscountID].Add(ed);

							}
						}
					}
				}

				return effectiveDates;
			});
		}

		/// <summary>
		/// Single-discount form of the reader above, returning a flat list. An empty clientID
		/// returns an empty list without querying; an empty discountID removes the discount filter.
		/// </summary>
		private ClientDiscountEffectiveDateList GetClientDiscountEffectiveDates(Guid clientID, Guid discountID, SqlConnection pplusConn)
		{
			ClientDiscountEffectiveDateList effectiveDates = new ClientDiscountEffectiveDateList();

			if (clientID != Guid.Empty)
			{
				string sSql = @"SELECT cld.*, pd.PresetName, pd.DiscountPercent 
                                FROM ClientDiscountEffectiveDates cld
                                LEFT JOIN PresetDiscounts pd ON cld.PresetDiscountID = pd.PresetDiscountID
                                WHERE cld.ClientID = @ClientID";


				if (discountID != Guid.Empty)
					sSql += " AND cld.DiscountID = @DiscountID";

				using (SqlCommand mySqlCommand = new SqlCommand(sSql, pplusConn))
				{
					mySqlCommand.Parameters.Add(new SqlParameter("@ClientID", clientID));
					if (discountID != Guid.Empty)
						mySqlCommand.Parameters.Add(new SqlParameter("@DiscountID", discountID));
					mySqlCommand.CommandTimeout = CommandTimeOut;
					mySqlCommand.CommandType = CommandType.Text;

					using (SqlDataReader dr = mySqlCommand.ExecuteReader())
					{
						while (dr.Read())
						{
							var ed = new ClientDiscountEffectiveDate();

							ed.ClientID = clientID;
							ed.DiscountID = (Guid)dr["DiscountID"];
							if (dr["Value"] != DBNull.Value)
							{
								ed.Percent = Convert.ToSingle(dr["Value"]);
							}

							if (dr["PresetDiscountID"] != DBNull.Value)
							{
								var presetDiscount = new PresetDiscount((Guid)dr["PresetDiscountID"]);
								presetDiscount.PresetDiscountName = dr["PresetName"].ToString();
								presetDiscount.DiscountPercent = Convert.ToSingle(dr["DiscountPercent"]);
								ed.PresetDiscount = presetDiscount;
							}

							object oTmp;
							oTmp = dr["StartDate"];
							ed.StartDate = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MaxValue : oTmp)).Date;
							oTmp = dr["EndDate"];
							ed.EndDate = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MaxValue : oTmp)).Date;
							oTmp = dr["LastUpdated"];
							ed.LastUpdated = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MinValue : oTmp)).Date;

							effectiveDates.Add(ed);

						}
					}
				}
			}

			return effectiveDates;
		}

		#region tested
		/// <summary>
		/// Wraps the connection-taking overload below in a retry call.
		/// </summary>
		public override ClientShipAddrDiscountEffectiveDateList GetClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID)
		{
			return m_oRetry.ExecuteWithRetry<ClientShipAddrDiscountEffectiveDateList>(delegate (SqlConnection conn)
			{
				return this.GetClientShipAddrDiscountEffectiveDates(clientShipAddrID, discountID, conn);
			});
		}

		/// <summary>
		/// Both IDs are required; if either is Guid.Empty the method returns an empty list without
		/// querying.
		/// </summary>
		private ClientShipAddrDiscountEffectiveDateList GetClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID, SqlConnection pplusConn)
		{
			ClientShipAddrDiscountEffectiveDateList effectiveDates = new ClientShipAddrDiscountEffectiveDateList();

			if (clientShipAddrID != Guid.Empty && discountID != Guid.Empty)
			{
				using (SqlCommand mySqlCommand = new SqlCommand(@"SELECT addrED.*, pd.PresetName, pd.DiscountPercent
                                    FROM ClientShipAddrDiscountEffectiveDates addrED
                                    LEFT JOIN PresetDiscounts pd on addrED.PresetDiscountID = pd.PresetDiscountID
                                    WHERE addrED.ClientShipAddrID = @ClientShipAddrID
                                    AND addrED.DiscountID = @DiscountID", pplusConn))
				{
					mySqlCommand.Parameters.Add(new SqlParameter("ClientShipAddrID", clientShipAddrID));
					mySqlCommand.Parameters.Add(new SqlParameter("DiscountID", discountID));
					mySqlCommand.CommandTimeout = CommandTimeOut;

					using (SqlDataReader dr = mySqlCommand.ExecuteReader())
					{
						while (dr.Read())
						{
							var ed = new ClientShipAddrDiscountEffectiveDate();

							ed.ClientShipAddrID = clientShipAddrID;
							ed.DiscountID = (Guid)dr["DiscountID"];
							// Value is converted without a NULL check, so a NULL Value column
							// throws InvalidCastException.
							ed.Percent = Convert.ToSingle(dr["Value"]);

							if (dr["PresetDiscountID"] != DBNull.Value)
							{
								var presetDiscount = new PresetDiscount((Guid)dr["PresetDiscountID"]);
								presetDiscount.PresetDiscountName = dr["PresetName"].ToString();
								presetDiscount.DiscountPercent = Convert.ToSingle(dr["DiscountPercent"]);
								ed.PresetDiscount = presetDiscount;
							}

							object oTmp;
							DateTime dStart;
							DateTime dEnd;
							oTmp = dr["StartDate"];
							// Same NULL handling as the client reader: missing dates become
							// MaxValue, missing LastUpdated becomes MinValue, and times are
							// dropped.
							dStart = Convert.ToDateTime(oTmp == DBNull.Value ? DateTime.MaxValue : oTmp).Date;
							ed.StartDate = dStart;
							oTmp = dr["EndDate"];
							dEnd = Convert.ToDateTime(oTmp == DBNull.Value ? DateTime.MaxValue : oTmp).Date;
							ed.EndDate = dEnd;
							oTmp = dr["LastUpdated"];
							ed.LastUpdated = Convert.ToDateTime((oTmp == DBNull.Value ? DateTime.MinValue : oTmp)).Date;

							effectiveDates.Add(ed);

						}
					}
				}
			}

			return effectiveDates;
		}
		#endregion

		/// <summary>
		/// Returns only the rows whose date range contains effectiveDate. A null EndDate is matched
		/// explicitly with IS NULL, so an open-ended row still matches.
		/// Rows are keyed by DiscountID, and Add throws if two rows for the same discount overlap
		/// the date. An empty discountIds skips the query because "IN ()" is invalid SQL.
		/// </summary>
		private Dictionary<Guid, ClientDiscountEffectiveDate> GetEffectiveDatesForShippingDiscountIds(DateTime effectiveDate, Guid shippingId, List<Guid> discountIds, SqlConnection conn)
		{
			// Serves the same role for a shipping address that the client lookup serves in
			// GetDiscountsForClient, returning a dictionary that
			// ModifyDiscountValuesOnEffectiveDate can consume. The shipping address ID is stored
			// in ClientID, and only PresetDiscountID is set, not a PresetDiscount object.
			var res = new Dictionary<Guid, ClientDiscountEffectiveDate>();
			if (discountIds.Count > 0)
			{
				var idParams = new StringBuilder();
				for (int index = 0; index < discountIds.Count; index++)
				{
					// One placeholder per ID; two IDs give "@DiscountId0,@DiscountId1".
					if (index > 0) idParams.Append(',');
					idParams.Append("@DiscountId").Append(index);
				}

				using (var cmd = new SqlCommand(
				@"SELECT DiscountID, Value, PresetDiscountID, StartDate, EndDate, LastUpdated 
                                FROM ClientShipAddrDiscountEffectiveDates
                                WHERE ClientShipAddrID=@ShipId
                                AND NOT StartDate > @EffectiveDate
                                AND (EndDate IS NULL OR NOT EndDate < @EffectiveDate)
                                AND DiscountID IN (" + idParams.ToString() + ")", conn))
				{
					cmd.Parameters.Add(new SqlParameter("ShipId", shippingId));
					// effectiveDate is compared with its time of day, so a StartDate equal to it
					// matches and one later on the same day does not. Both range ends are
					// inclusive, and a NULL StartDate never matches because the comparison is
					// unknown.
					cmd.Parameters.Add(new SqlParameter("EffectiveDate", effectiveDate));
					for (int index = 0; index < discountIds.Count; index++)
						cmd.Parameters.Add(new SqlParameter("DiscountId" + index, discountIds[index]));

					using (SqlDataReader dr = cmd.ExecuteReader())
					{
						while (dr.Read())
						{
							var discount = new ClientDiscountEffectiveDate();
							discount.DiscountID = (Guid)dr[0];
							discount.ClientID = shippingId;
							if (dr[1] != DBNull.Value)
								discount.Percent = Convert.ToSingle(dr[1]);
							if (dr[2] != DBNull.Value)
								discount.PresetDiscountID = (Guid)dr[2];
							// StartDate cannot be NULL here because such rows fail the filter;
							// unlike the other readers, dates keep their time part.
							discount.StartDate = Convert.ToDateTime(dr[3]);
							// A NULL EndDate leaves EndDate at its default instead of the MaxValue
							// used by the other readers.
							if (dr[4] != DBNull.Value)
								discount.EndDate = Convert.ToDateTime(dr[4]);
							if (dr[5] != DBNull.Value)
								discount.LastUpdated = Convert.ToDateTime(dr[5]);

							res.Add(discount.DiscountID, discount);
						}
					}
				}
			}

			return res;
		}

		/// <summary>
		/// Replaces, rather than merges, the rows for one shipping address and discount: a delete
		/// followed by inserts on the same transaction. The return value is true whenever the
		/// delegate finishes without throwing.
		/// </summary>
		public override bool SaveClientShipAddrDiscountEffectiveDates(Guid clientShipAddrID, Guid discountID, ClientShipAddrDiscountEffectiveDateList oClientShipAddrDiscountEffectiveDates)
		{
			return m_oRetry.ExecuteWithRetry<bool>(delegate (SqlConnection conn, SqlTransaction trans)
			{
				using (SqlCommand mySqlCommand = new SqlCommand("DELETE FROM ClientShipAddrDiscountEffectiveDates WHERE ClientShipAddrID = @ClientShipAddrID and DiscountID = @DiscountID", conn, trans))
				{
					mySqlCommand.CommandType = CommandType.Text;
					mySqlCommand.Parameters.AddWithValue("@ClientShipAddrID", clientShipAddrID);
					mySqlCommand.Parameters.AddWithValue("@DiscountID", discountID);
					mySqlCommand.ExecuteNonQuery();
				}

				// The unfiltered SELECT gives the adapter the table's schema and lets
				// SqlCommandBuilder derive the INSERT command, but Fill loads every row of the
				// table.
				using (SqlCommand mySqlCommand = new SqlCommand("select * from ClientShipAddrDiscountEffectiveDates", conn, trans))
				{
					mySqlCommand.CommandType = CommandType.Text;
					SqlDataAdapter sqlda = new SqlDataAdapter(mySqlCommand);
					SqlCommandBuilder sqlcb = new SqlCommandBuilder(sqlda);
					DataSet ds = new DataSet();
					sqlda.Fill(ds, "ClientShipAddrDiscountEffectiveDates");
					foreach (ClientShipAddrDiscountEffectiveDate ed in oClientShipAddrDiscountEffectiveDates)
					{
						DataRow newxrow = ds.Tables[0].NewRow();
						// The method's own IDs overwrite whatever IDs the list items carry, so
						// every inserted row belongs to this address and discount.
						newxrow["ClientShipAddrID"] = clientShipAddrID;
						newxrow["DiscountID"] = discountID;
						newxrow["Value"] = ed.Percent;
						newxrow["StartDate"] = ed.StartDate;
						// Either DateTime sentinel is stored as NULL, which marks the row as
						// open-ended.
						if (ed.EndDate == DateTime.MinValue || ed.EndDate == DateTime.MaxValue)
							newxrow["EndDate"] = DBNull.Value;
						else
							newxrow["EndDate"] = ed.EndDate;
						// Guid.Empty means no preset and is stored as NULL.
						if (ed.PresetDiscountID == Guid.Empty)
							newxrow["PresetDiscountID"] = DBNull.Value;
						else
							newxrow["PresetDiscountID"] = ed.PresetDiscountID;
						// LastUpdated uses the local machine clock, not GetServerTime as
						// SetLastUpdateTime does.
						newxrow["LastUpdated"] = DateTime.Now;
						ds.Tables[0].Rows.Add(newxrow);
					}
					// Sends one INSERT per added row; with an empty list only the earlier delete
					// takes effect, leaving no rows for that address and discount.
					sqlda.Update(ds, "ClientShipAddrDiscountEffectiveDates");
					return true;
				}
			});
		}
	}
}
