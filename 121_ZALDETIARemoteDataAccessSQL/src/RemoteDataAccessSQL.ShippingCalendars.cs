using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using System.Windows.Forms;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		/// <summary>
		/// Upserts a Shipping Calendar and all of its Shipping Calendar Rows
		/// </summary>
		/// <param name="shippingCalendar">The shipping calendar object to save.</param>
		/// <returns>True if successful</returns>
		public override bool SaveShippingCalendar(ShippingCalendar shippingCalendar)
		{
			// Every statement below runs in one retried transaction. The calendar row, its row
			// deletes, updates, inserts and ERP sends all share it.
			bool isNewCalendar = shippingCalendar.ID == Guid.Empty;
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
			{
				using (SqlCommand c = new SqlCommand("", conn, trans))
				{
					// Deleting a calendar keeps the header as a soft delete but removes its rows
					// for good.
					if (shippingCalendar.Deleted)
					{
						// Mark the shipping calendar deleted
						c.CommandText = @"UPDATE ShippingCalendar
                                                SET Deleted = 1
                                                WHERE ID = @ShippingCalendarId;
                                                DELETE FROM ShippingCalendarRow WHERE ShippingCalendarID = @ShippingCalendarId";
						c.Parameters.Clear();
						c.Parameters.AddWithValue("ShippingCalendarId", shippingCalendar.ID);
						c.ExecuteNonQuery();

						if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
						{
							// Mark the shipping calendar and associated calendar rows deleted on the ERP
							this.SendShippingCalendarRowDeleteByCalendar(shippingCalendar.ID);
						}
					}
					else // Not deleted
					{
						// If the shipping calendar was flagged as new, generate a GUID and insert a new row.
						if (isNewCalendar)
						{
							// The new ID is written back to the caller's object before the INSERT.
							// If the transaction rolls back, the object still holds an ID that has
							// no row.
							shippingCalendar.ID = Guid.NewGuid();
							c.CommandText = @"INSERT INTO ShippingCalendar
                                                    (ID, Name, Deleted )
                                                    VALUES
                                                    (@ShippingCalendarId, @Name, 0)";
							c.Parameters.Clear();
							c.Parameters.AddWithValue("ShippingCalendarId", shippingCalendar.ID);
							c.Parameters.AddWithValue("Name", shippingCalendar.Name);
							c.ExecuteNonQuery();
						}
						// Otherwise update the shipping calendar
						else
						{
							c.CommandText = @"UPDATE ShippingCalendar
                                                    SET Name = @Name
                                                    WHERE ID = @ShippingCalendarId";
							c.Parameters.Clear();
							c.Parameters.AddWithValue("ShippingCalendarId", shippingCalendar.ID);
							c.Parameters.AddWithValue("Name", shippingCalendar.Name);
							c.ExecuteNonQuery();
						}

						// Delete all shipping calendar rows that were marked as deleted
						c.CommandText = @"DELETE FROM ShippingCalendarRow WHERE ID = @ShippingCalendarRowId";
						// Rows flagged WasDeleted are removed even if they are also flagged IsNew
						// or WasAltered. The update and insert filters below exclude them.
						foreach (ShippingCalendarRow r in shippingCalendar.ShippingCalendarRows.Where(x => x.WasDeleted))
						{
							c.Parameters.Clear();
							c.Parameters.AddWithValue("ShippingCalendarRowId", r.ID);

							// The ERP delete is sent before the local DELETE runs, so it goes out
							// even if that statement then fails.
							if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
							{
								// Mark all shipping calendar rows deleted on ERP
								this.SendShippingCalendarRowDelete(r);
							}

							c.ExecuteNonQuery();
						}

						// Update all edited shipping calendar rows
						c.CommandText = @"UPDATE ShippingCalendarRow 
                                                SET ShippingCalendarID = @ShippingCalendarId
                                                , ManufacturingBranchID = @ManufacturingBranchId
                                                , CompletionDate = @CompletionDate
                                                , LoadDate = @LoadDate
                                                , Shipdate = @ShipDate
                                                , IntegrationID = @IntegrationId
                                                WHERE ID = @ShippingCalendarRowId";
						// Row passes run in this order: delete, update, insert. New rows are never
						// sent through the UPDATE, since no row with their ID exists yet.
						foreach (ShippingCalendarRow r in shippingCalendar.ShippingCalendarRows.Where(x => x.WasAltered && !x.IsNew && !x.WasDeleted))
						{
							c.Parameters.Clear();
							c.Parameters.AddWithValue("ShippingCalendarId", shippingCalendar.ID);
							c.Parameters.AddWithValue("ManufacturingBranchID", r.ManufacturingBranchID);
							c.Parameters.AddWithValue("CompletionDate", r.CompletionDate);
							c.Parameters.AddWithValue("LoadDate", r.LoadDate);
							c.Parameters.AddWithValue("ShipDate", r.ShipDate);

							// An empty IntegrationID is stored as NULL, not as an empty string.
							if (string.IsNullOrEmpty(r.IntegrationID))
							{
								c.Parameters.AddWithValue("IntegrationID", DBNull.Value);
							}
							else
							{
								c.Parameters.AddWithValue("IntegrationID", r.IntegrationID);
							}

							c.Parameters.AddWithValue("ShippingCalendarRowId", r.ID);

							c.ExecuteNonQuery();
						}

						// Insert all new shipping calendar rows
						c.CommandText = @"INSERT INTO ShippingCalendarRow
                                            ( ID, ShippingCalendarID, ManufacturingBranchID, CompletionDate, LoadDate, Shipdate, IntegrationID )
                                            VALUES
                                            ( @ShippingCalendarRowId, @ShippingCalendarId, @ManufacturingBranchId, @CompletionDate, @LoadDate, @ShipDate, @IntegrationId )";
						foreach (ShippingCalendarRow r in shippingCalendar.ShippingCalendarRows.Where(x => x.IsNew && !x.WasDeleted))
						{
							c.Parameters.Clear();
							c.Parameters.AddWithValue("ShippingCalendarRowId", r.ID);
							c.Parameters.AddWithValue("ShippingCalendarId", shippingCalendar.ID);
							c.Parameters.AddWithValue("ManufacturingBranchID", r.ManufacturingBranchID);
							c.Parameters.AddWithValue("CompletionDate", r.CompletionDate);
							c.Parameters.AddWithValue("LoadDate", r.LoadDate);
							c.Parameters.AddWithValue("ShipDate", r.ShipDate);

							if (string.IsNullOrEmpty(r.IntegrationID))
							{
								c.Parameters.AddWithValue("IntegrationID", DBNull.Value);
							}
							else
							{
								c.Parameters.AddWithValue("IntegrationID", r.IntegrationID);
							}

							c.ExecuteNonQuery();

						}
					}

				}

				// The ERP update is sent even when the calendar was deleted, right after the
				// delete-by-calendar message.
				if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
				{
					// Send new or edited Shipping Calendars to the ERP
					this.SendShippingCalendarUpdate(shippingCalendar);
				}

				return true;
			});

		}

		/// <summary>
		/// Load all client shipping calendar associations for a given client ship address.
		/// </summary>
		/// <param name="ClientShipAddressID"></param>
		/// <returns>a list of ClientShippingCalendarAssociations</returns>
		public override List<ClientShippingCalendarAssociation> LoadShippingCalendarAssociationByClientShipAddress(Guid ClientShipAddressID)
		{
			// Runs without a transaction. An empty address ID returns an empty list without
			// querying.
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				Guid oShippingCalendarAssociationID = Guid.Empty;
				ClientShippingCalendarAssociation oShippingCalendarAssociation;
				List<ClientShippingCalendarAssociation> oShippingCalendarAssociations = new List<ClientShippingCalendarAssociation>();

				Guid EmptyGuid = Guid.Empty;

				if (!EmptyGuid.Equals(ClientShipAddressID))
				{
					using (var command = new SqlCommand(
					@"SELECT SCA.ID, SCA.ClientID, SCA.ShippingCalendarID, SCA.ShippingBranchID, SCA.ClientShipAddressID 
                                       FROM ShippingCalendarAssociation SCA
                                       WHERE SCA.ClientShipAddressID = @ClientShipAddressID", conn))
					{
						command.CommandType = CommandType.Text;

						command.Parameters.Add(new SqlParameter("ClientShipAddressID", ClientShipAddressID));

						using (SqlDataReader reader = command.ExecuteReader())
						{
							while (reader.Read())
							{
								// These locals are declared for every row, so a NULL column gives
								// Guid.Empty.
								Guid oClientID = Guid.Empty;
								Guid oShippingCalendarID = Guid.Empty;
								Guid oShippingBranchID = Guid.Empty;
								Guid oClientShipAddressID = Guid.Empty;
								oShippingCalendarAssociationID = (Guid)reader["ID"];
								if (reader["ClientID"] != DBNull.Value)
									oClientID = (Guid)reader["ClientID"];
								if (reader["ShippingCalendarID"] != DBNull.Value)
									oShippingCalendarID = (Guid)reader["ShippingCalendarID"];
								if (reader["ShippingBranchID"] != DBNull.Value)
									oShippingBranchID = (Guid)reader["ShippingBranchID"];
								if (reader["ClientShipAddressID"] != DBNull.Value)
									oClientShipAddressID = (Guid)reader["ClientShipAddressID"];

								oShippingCalendarAssociation = new ClientShippingCalendarAssociation(
									oShippingCalendarAssociationID, oClientID, oShippingCalendarID, oShippingBranchID, oClientShipAddressID);
								oShippingCalendarAssociations.Add(oShippingCalendarAssociation);
							}
						}
					}
				}
				return oShippingCalendarAssociations;
			});
		}

		/// <summary>
		/// Upserts a collection of ClientShippingCalendarAssociation objects.
		/// </summary>
		/// <param name="shippingCalendarAssociations">The list of ClientShippingCalendarAssociation objects to save.</param>
		/// <returns>True if successful</returns>
		public override bool SaveShippingCalendarAssociation(List<ClientShippingCalendarAssociation> shippingCalendarAssociations)
		{
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
			{
				using (SqlCommand c = new SqlCommand("", conn, trans))
				{

					// Delete all client shipping calendar associations that were marked as deleted
					c.CommandText = @"DELETE FROM ShippingCalendarAssociation WHERE ID = @AssociationId";
					// Passes run in this order: delete, update, insert. Items flagged WasDeleted
					// are only deleted, never updated or inserted.
					foreach (ClientShippingCalendarAssociation r in shippingCalendarAssociations.Where(x => x.WasDeleted))
					{
						c.Parameters.Clear();
						c.Parameters.AddWithValue("AssociationId", r.ID);
						c.ExecuteNonQuery();

						if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
						{
							// Mark all client shipping calendar associations deleted on ERP
							this.SendShippingCalendarAssociationDelete(r);
						}
					}

					// Update all edited client shipping calendar associations
					c.CommandText = @"UPDATE ShippingCalendarAssociation 
                                            SET ShippingCalendarID = @ShippingCalendarId
                                            , ClientID = @ClientId
                                            , ShippingBranchID = @ShippingBranchID
                                            , ClientShipAddressID = @ClientShipAddressId
                                            WHERE ID = @AssociationId";
					foreach (ClientShippingCalendarAssociation r in shippingCalendarAssociations.Where(x => x.WasAltered && !x.IsNew && !x.WasDeleted))
					{
						c.Parameters.Clear();
						c.Parameters.AddWithValue("ShippingCalendarId", r.ShippingCalendarID);
						c.Parameters.AddWithValue("ClientId", r.ClientID);
						c.Parameters.AddWithValue("ShippingBranchID", r.ShippingBranchID);
						c.Parameters.AddWithValue("ClientShipAddressId", r.ClientShipID);
						c.Parameters.AddWithValue("AssociationId", r.ID);

						c.ExecuteNonQuery();

						if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
						{
							// Send the edited client shipping calendar association to the ERP
							this.SendShippingCalendarAssociationUpdate(r);
						}
					}

					// Insert all new client shipping calendar associations
					c.CommandText = @"INSERT INTO ShippingCalendarAssociation
                                            ( ID, ShippingCalendarID, ClientID, ShippingBranchID, ClientShipAddressID )
                                            VALUES
                                            ( @AssociationId, @ShippingCalendarId, @ClientId, @ShippingBranchId, @ClientShipAddressId )";
					foreach (ClientShippingCalendarAssociation r in shippingCalendarAssociations.Where(x => x.IsNew && !x.WasDeleted))
					{
						c.Parameters.Clear();
						c.Parameters.AddWithValue("AssociationId", r.ID);
						c.Parameters.AddWithValue("ShippingCalendarId", r.ShippingCalendarID);
						c.Parameters.AddWithValue("ClientId", r.ClientID);
						c.Parameters.AddWithValue("ShippingBranchID", r.ShippingBranchID);
						c.Parameters.AddWithValue("ClientShipAddressId", r.ClientShipID);

						c.ExecuteNonQuery();

						if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
						{
							// Send the new client shipping calendar association to the ERP
							this.SendShippingCalendarAssociationUpdate(r);
						}
					}

				}

				return true;

			});
		}

		/// <summary>
		/// Gets the Ship, Load and Completion Date from a Shipping Calendar.
		/// </summary>
		/// <param name="ClientShipID">The ClientShipID of the Order (also called HourglassClientShipID).</param>
		/// <param name="ShippingBranchID1">The ShippingBranchID of the Order.</param>
		/// <param name="ManufacturingBranchID">The ManufacturingBranchId of the line item.</param>
		/// <returns></returns>
		public override List<ShippingCalendarRow> GetDatesForLineItemsFromShippingCalendar(Guid ClientShipID, Guid ShippingBranchID1, Guid ManufacturingBranchID)
		{
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				List<ShippingCalendarRow> list = new List<ShippingCalendarRow>();

				// The stored procedure returns candidate date rows. Only rows where all three
				// dates are present and parse are kept.
				using (var command = new SqlCommand("dbo.[GetShippingDatesFromShippingCalendar]", conn))
				{
					command.CommandType = CommandType.StoredProcedure;

					command.Parameters.Add(new SqlParameter("ClientShipAddressID", ClientShipID));
					command.Parameters.Add(new SqlParameter("ShippingBranchID", ShippingBranchID1));
					command.Parameters.Add(new SqlParameter("ManufacturingBranchID", ManufacturingBranchID));

					using (SqlDataReader reader = command.ExecuteReader())
					{
						while (reader.Read())
						{
							DateTime ShipDate = new DateTime();
							DateTime LoadDate = new DateTime();
							DateTime CompletionDate = new DateTime();
							bool invalidShipDate = false;

							//Rows with a missing or unparsable date are skipped
							if (reader["ShipDate"] != DBNull.Value)
							{
								// Values are parsed from their string form under the current
								// culture, so they can depend on the machine's date format.
								if (!DateTime.TryParse(reader["ShipDate"].ToString(), out ShipDate))
								{
									invalidShipDate = true;
								}
							}
							else
							{
								invalidShipDate = true;
							}

							if (reader["LoadDate"] != DBNull.Value)
							{
								if (!DateTime.TryParse(reader["LoadDate"].ToString(), out LoadDate))
								{
									invalidShipDate = true;
								}
							}
							else
							{
								invalidShipDate = true;
							}

							if (reader["CompletionDate"] != DBNull.Value)
							{
								if (!DateTime.TryParse(reader["CompletionDate"].ToString(), out CompletionDate))
								{
									invalidShipDate = true;
								}
							}
							else
							{
								invalidShipDate = true;
							}

							if (invalidShipDate == false)
							{
								// Result rows carry Guid.Empty and a zero branch, so they hold
								// dates only and must not be saved back as calendar rows.
								list.Add(new ShippingCalendarRow(Guid.Empty, 0, CompletionDate, LoadDate, ShipDate));
							}
						}
					}
				}

				return list;
			});

		}

		/// <summary>
		/// Get a list of publish versions for a brand
		/// </summary>
		/// <param name="brandID">Brand for which to find publish versions</param>
		/// <returns>A list of publish versions for the brand, newest first </returns>
		public override List<int> GetPublishVersionsForBrand(int brandID)
		{
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				List<int> returnValue = new List<int>();

				// GROUP BY removes duplicate publish versions shared by several PK versions. The
				// newest comes first.
				using (SqlCommand command = new SqlCommand(
					"SELECT PublishVersion FROM BrandVersions " + Environment.NewLine +
					"WHERE BrandID = @BrandID AND PublishVersion IS NOT NULL" +
					Environment.NewLine +
					"GROUP BY PublishVersion ORDER BY PublishVersion DESC ", conn))
				{
					command.Parameters.AddWithValue("@BrandID", brandID);

					using (SqlDataReader reader = command.ExecuteReader())
					{
						while (reader.Read())
						{
							if (reader["PublishVersion"] != DBNull.Value)
							{
								returnValue.Add(Convert.ToInt32(reader["PublishVersion"]));
							}
						}
					}
				}
				return returnValue;
			});
		}

		/// <summary>
		/// gets the date that the version was downloaded and the date the version was published
		/// </summary>
		/// <param name="brandID"></param>
		/// <param name="versionNumber"></param>
		/// <param name="downloadedDate"></param>
		/// <param name="publishDate"></param>
		/// <param name="brandPkVersion"></param>
		/// <returns>true if a brand PK version exists for the publish version, false otherwise or if a recorded download has no date</returns>
		public override bool GetPublishInfoForBrandAndVersion(int brandID, int versionNumber, out DateTime downloadedDate, out DateTime publishDate, out int brandPkVersion)
		{
			DateTime downloadedDatetemp = DateTime.MinValue;
			DateTime publishDatetemp = DateTime.MinValue;
			int brandPkVersiontemp = -1;

			bool returnValue = m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				// These are reset on every attempt, so a retried delegate does not carry values
				// from a failed earlier attempt into the out parameters.
				downloadedDatetemp = DateTime.MinValue;
				publishDatetemp = DateTime.MinValue;
				brandPkVersiontemp = -1;

				using (SqlCommand command = new SqlCommand(
					 "SELECT TOP 1 DownloadDate FROM DownloadedVersions WHERE LocalBrandID = @BrandID AND VersionNumber = @VersionNumber ORDER BY DownloadDate DESC", conn))
				{

					command.Parameters.AddWithValue("@BrandID", brandID);
					command.Parameters.AddWithValue("@VersionNumber", versionNumber);

					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							if (reader["DownloadDate"] != DBNull.Value)
							{
								downloadedDatetemp = Convert.ToDateTime(reader["DownloadDate"]);
							}
							else
							{
								// A download row with a NULL date ends with false before the
								// publish lookup runs. A missing download row instead leaves the
								// date at MinValue and the lookup goes on.
								return false;
							}
						}
					}
				}

				using (SqlCommand command = new SqlCommand(
					"SELECT TOP 1 PublishDate, BrandPKVersion FROM BrandVersions WHERE BrandID = @BrandID AND PublishVersion = @VersionNumber ORDER BY BrandPKVersion DESC"
					, conn))
				{
					command.Parameters.AddWithValue("@BrandID", brandID);
					command.Parameters.AddWithValue("@VersionNumber", versionNumber);

					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							if (reader["BrandPKVersion"] != DBNull.Value)
							{
								brandPkVersiontemp = Convert.ToInt32(reader["BrandPKVersion"]);
							}
							else
							{
								// A NULL BrandPKVersion gives false even if PublishDate is set;
								// publishDate stays MinValue.
								return false;
							}
							if (reader["PublishDate"] != DBNull.Value)
							{
								publishDatetemp = Convert.ToDateTime(reader["PublishDate"]);
							}
						}
					}
				}

				// The result is true only when a BrandVersions row with a non-null BrandPKVersion
				// was found. The -1 starting value marks "not found".
				if (brandPkVersiontemp >= 0)
				{
					return true;
				}
				else
				{
					return false;
				}
			});

			// The out values are assigned after the retry wrapper returns. They hold the last
			// attempt's values, even when the result is false.
			downloadedDate = downloadedDatetemp;
			publishDate = publishDatetemp;
			brandPkVersion = brandPkVersiontemp;
			return returnValue;
		}

		/// <summary>
		/// Returns the list of clients that have access to a catalog version based on the active version filter rules of the brand.
		/// When catalog version filtering is disabled, only the newest version is available and it goes to all clients in the brand.
		/// Clients covered by a rule on a newer publish version are excluded; an all clients rule on a newer publish version gives no clients.
		/// </summary>
		/// <param name="pkVersion">the brand version in question</param>
		/// <param name="brandID">the brand id the version belongs to</param>
		/// <returns>a list of clients that have access to the version</returns>
		public override List<Clients> GetClientsForPKVersionAndBrand(int pkVersion, int brandID)
		{
			// Every early return below hands back this same empty list, so an empty result means
			// no client has access, never an error.
			List<Clients> ListVersionFilterRestrictedClientProperty = new List<Clients>();

			// The publish version of the requested PK version; a newer rule on a different publish
			// version is what excludes clients.
			int PublishVersion = this.GetPublishVersion(brandID, pkVersion);

			if (!CatalogVersionFilteringRulesEnabled)
			{
				// With filtering disabled, only the brand's highest BrandPKVersion is offered; any
				// older version gets no clients.
				if (pkVersion != this.GetMaxBrandPKVersionByBrand(brandID))
				{
					return ListVersionFilterRestrictedClientProperty;
				}

				return this.GetClientsForBrand(brandID);
			}

			List<VersionFilterRuleForAdmin> versionFilterRules = LoadBrandVersionFilterRulesForBrand(brandID, VersionType.Catalog);

			for (int i = 0; i < versionFilterRules.Count; i++)
			{
				VersionFilterRuleForAdmin ruleForAdmin = versionFilterRules[i];
				// Rules not active right now are dropped. The index steps back after RemoveAt so
				// the element that shifted into slot i is not skipped.
				if (ruleForAdmin.StartDate > DateTime.Now || ruleForAdmin.EndDate < DateTime.Now)
				{
					versionFilterRules.RemoveAt(i);
					i--;

				}
			}

			if (versionFilterRules.Count == 0)
			{
				return ListVersionFilterRestrictedClientProperty;
			}

			// A rule on a newer PK version that lies on a different publish version takes its
			// clients away from this version. A newer PK version on the same publish version
			// does not.
			List<VersionFilterRuleForAdmin> newerPublishVersionRules = versionFilterRules.Where(r => r.BrandVersion > pkVersion && GetPublishVersion(brandID, r.BrandVersion) != PublishVersion).ToList();

			List<VersionFilterRuleForAdmin> appliedRules = new List<VersionFilterRuleForAdmin>();
			HashSet<Guid> restrictedClientIDs = new HashSet<Guid>();
			foreach (VersionFilterRuleForAdmin versionFilter in versionFilterRules)
			{
				if (newerPublishVersionRules.Contains(versionFilter))
				{
					// A newer all-clients rule takes this version from everyone, so nothing later
					// in the loop can grant access.
					if (versionFilter.AllClients)
					{
						return ListVersionFilterRestrictedClientProperty;
					}

					VersionFilterRule clientRestrictedVersionFilterRule = LoadBrandVersionFilterRule(versionFilter.RuleID, true);
					foreach (Guid clientID in clientRestrictedVersionFilterRule.ClientIds)
					{
						if (!restrictedClientIDs.Contains(clientID))
						{
							restrictedClientIDs.Add(clientID);
						}
					}
					foreach (Guid clientGroupID in clientRestrictedVersionFilterRule.ClientGroupingIds)
					{
						foreach (Guid clientId in this.GetClientsForClientGrouping(clientGroupID))
						{
							if (!restrictedClientIDs.Contains(clientId))
							{
								restrictedClientIDs.Add(clientId);
							}
						}
					}
				}

				// Only rules at or below this PK version that share its publish version can grant
				// access.
				if (versionFilter.BrandVersion <= pkVersion && IsUsingTheSamePublishVersion(versionFilter.BrandVersion, pkVersion, brandID))
				{
					DateTime endDateTime = versionFilter.EndDate;
					DateTime startDateTime = versionFilter.StartDate;

					// This uses strict comparisons, unlike the >= and <= kept by the earlier
					// filter. A rule starting or ending exactly now survives the filter but is not
					// applied.
					if (DateTime.Now < endDateTime && DateTime.Now > startDateTime)
					{
						if (versionFilter.AllClients)
						{
							// This short cut is taken only if no newer rule on a different publish
							// version exists anywhere in the list, so no client can be restricted.
							if (newerPublishVersionRules.Count == 0)
							{
								return GetClientsForBrand(brandID);
							}
						}

						appliedRules.Add(versionFilter);
					}
				}
			}

			if (appliedRules.Count == 0)
				return ListVersionFilterRestrictedClientProperty;

			// Only active clients of the brand can appear in the result, whatever client ids the
			// rules name.
			List<Clients> eligible = GetClientsForBrand(brandID);
			HashSet<Guid> eligibleClientIDs = new HashSet<Guid>();
			bool globalReach = false;

			foreach (VersionFilterRuleForAdmin rule in appliedRules)
			{
				VersionFilterRule clientRestrictedVersionFilterRule = LoadBrandVersionFilterRule(rule.RuleID, true);

				if ((rule.AllClients))
				{
					globalReach = true;
				}

				foreach (Guid clientID in clientRestrictedVersionFilterRule.ClientIds)
				{
					if (!eligibleClientIDs.Contains(clientID))
					{
						eligibleClientIDs.Add(clientID);
					}
				}

				foreach (Guid clientGroupID in clientRestrictedVersionFilterRule.ClientGroupingIds)
				{
					foreach (Guid clientId in this.GetClientsForClientGrouping(clientGroupID))
					{
						if (!eligibleClientIDs.Contains(clientId))
						{
							eligibleClientIDs.Add(clientId);
						}
					}
				}
			}

			foreach (Clients client in eligible)
			{
				// Restriction wins over eligibility. A client granted by an all-clients rule is
				// still left out if a newer rule named it or its grouping.
				if (globalReach || eligibleClientIDs.Contains(client.ClientID))
				{
					if (!restrictedClientIDs.Contains(client.ClientID))
					{
						ListVersionFilterRestrictedClientProperty.Add(client);
					}
				}
			}

			return ListVersionFilterRestrictedClientProperty;
		}

		/// <summary>
		/// this function checks whether two catalog versions have the same publish version, this could be across catalogs
		/// </summary>
		/// <param name="PkSourceVersion"></param>
		/// <param name="pkDestinationVersion"></param>
		/// <param name="brandID"></param>
		/// <returns></returns>
		private bool IsUsingTheSamePublishVersion(int PkSourceVersion, int pkDestinationVersion, int brandID)
		{
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				bool versionOffset = false;
				using (SqlCommand command = new SqlCommand(@"SELECT 
                                        (SELECT PublishVersion FROM dbo.BrandVersions WHERE BrandID=@BrandID and PKVersion =@Version1)
                                       -(SELECT PublishVersion FROM dbo.BrandVersions WHERE BrandID=@BrandID and PKVersion =@Version2) 
                                 AS Num", conn))
				{
					command.Parameters.AddWithValue("@BrandID", brandID);
					command.Parameters.AddWithValue("@Version1", PkSourceVersion);
					command.Parameters.AddWithValue("@Version2", pkDestinationVersion);
					command.CommandType = CommandType.Text;
					object result = command.ExecuteScalar();

					// The subtraction yields NULL if either PK version has no row or a NULL
					// PublishVersion. That case counts as not the same publish version.
					if (result != DBNull.Value)
					{
						// A zero difference means equal publish versions. For example, 7 - 7 = 0
						// gives true, and 8 - 7 = 1 gives false.
						int value = int.Parse(result.ToString());
						if (value == 0)
						{
							versionOffset = true;
						}
					}
				}

				return versionOffset;
			});
		}


		/// <summary>
		/// Get the maximum pk version for a brand
		/// </summary>
		/// <param name="brandID">Brand for which to find PK version</param>
		/// <returns>Maximum version number for this brand</returns>
		private int GetMaxBrandPKVersionByBrand(int brandID)
		{
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				// The result is -1 when the brand has no versions. A real pkVersion never equals
				// it, so no clients are returned.
				int maxVersion = -1;

				using (SqlCommand command = new SqlCommand(
					"SELECT MAX(BrandPKVersion) FROM BrandVersions WHERE BrandID = @BrandID", conn))
				{
					command.Parameters.AddWithValue("@BrandID", brandID);
					command.CommandType = CommandType.Text;
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read() && !reader.IsDBNull(0))
						{
							maxVersion = Convert.ToInt32(reader[0]);
						}
					}
				}

				return maxVersion;
			});
		}

		/// <summary>
		/// gets all the clients that belong to a specific grouping.
		/// </summary>
		/// <param name="clientGroupingID">the client grouping id in question</param>
		/// <returns>a list of clients that belong to the grouping</returns>
		public override List<Guid> GetClientsForClientGrouping(Guid clientGroupingID)
		{
			// The call opens its own retried transaction. It is called once per grouping from the
			// version filter loop.
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
			{
				return GetClientsForClientGrouping(clientGroupingID, conn, trans);
			});
		}

		/// <summary>
		/// gets all the clients that belong to a specific grouping.
		/// </summary>
		/// <param name="clientGroupingID">the client grouping id in question</param>
		/// <param name="conn"></param>
		/// <param name="trans"></param>
		/// <returns>a list of clients that belong to the grouping</returns>
		private List<Guid> GetClientsForClientGrouping(Guid clientGroupingID, SqlConnection conn, SqlTransaction trans)
		{
			List<Guid> ClientGroupingClientIDs = new List<Guid>();

			using (SqlCommand command = new SqlCommand("SELECT ClientID FROM ClientsToClientGroupings WHERE ClientGroupingID = @ClientGroupingID", conn, trans))
			{
				command.Parameters.AddWithValue("@ClientGroupingID", clientGroupingID);

				using (SqlDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						if (reader["ClientID"] != DBNull.Value)
						{
							ClientGroupingClientIDs.Add((Guid)reader["ClientID"]);
						}
					}
				}
			}
			return ClientGroupingClientIDs;
		}


		/// <summary>
		/// Get a list of clients that exist for a specific brand
		/// </summary>
		/// <param name="brandID">the brandID in question</param>
		/// <returns>list of clients that are associated to the brand id</returns>
		public override List<Clients> GetClientsForBrand(int brandID)
		{
			return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
			{
				List<Clients> clientsForBrand = new List<Clients>();

				string sql1 = "SELECT C.ClientID, C.ClientName FROM Clients C ";
				string sql2 = " INNER JOIN ClientsToBrands CTB ON CTB.ClientID = C.ClientID WHERE BrandID = @BrandID AND C.Status = ";
				// Status 0 is the only status selected here as active. The value is appended as a
				// literal rather than a parameter.
				int active = 0;
				
				using (SqlCommand command = new SqlCommand(sql1 + sql2 + active.ToString(), conn))
				{
					command.Parameters.AddWithValue("@BrandID", brandID);

					using (SqlDataReader reader = command.ExecuteReader())
					{
						while (reader.Read())
						{
							// Clients with a NULL id or name are skipped, so they can never
							// receive a catalog version.
							if (reader["ClientID"] != DBNull.Value && reader["ClientName"] != DBNull.Value)
							{
								Clients client = new Clients();
								client.ClientName = reader["ClientName"].ToString();
								client.ClientID = (Guid)reader["ClientID"];
								clientsForBrand.Add(client);
							}
						}
					}
				}
				return clientsForBrand;
			});
		}

	}
}
