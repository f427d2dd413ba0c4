/*
 * Reads and writes stock units (SKUs) and their related data in SQL Server through
 * IStockUnitDataAccess: descriptions, status, pricing with price mod actions, price modifiers,
 * hash codes, parent-child line links and locks. Initialize stores the connection string, an
 * optional override client and an optional brand whitelist, and builds the SqlServerRetry object.
 * Most methods run their SQL inside m_retry.ExecuteWithRetry, which hands the lambda a connection
 * for reads and a connection plus transaction for writes. The two quote methods and the
 * GetStockUnitDescription overload that takes a SqlConnection use the caller's connection instead.
 * Brand checks go through ValidateBrand and ValidateBrands against the whitelist, and two cached
 * flags record whether the Brands and StockUnitClientOverrides tables hold rows, which changes how
 * several queries are built. Initialize has to run before the data methods, since until then the
 * retry object and the vendor cache are null.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Linq;

using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.StockUnitDataAccess
{
	/// <summary>
	/// Instance state is held only in the fields below. Clone builds a new instance with the same
	/// connection string, override client and cached table flags, a possibly narrower brand
	/// whitelist and a fresh, empty vendor cache.
	/// </summary>
	public class SKURemoteDataAccessSQL : IStockUnitDataAccess
	{
		/// <summary>
		/// Connection string from Initialize; it is also handed to Clone and to the I18N check in
		/// LockStockUnits.
		/// </summary>
		private string m_sCPConnStr = null;
		/// <summary>
		/// When set, this client's ID takes the place of the caller's client in GetStockUnitPricing
		/// (only for units without a PKVendorID), DatesHaveSamePricing, the search-options overload
		/// of GetStockUnitDescriptions and GetFirstHashCodeMatchID.
		/// </summary>
		private ClientInfo m_oOverrideClient = null;
		/// <summary>
		/// Per-instance cache of PKVendorID keyed "SKUID::BrandID". A key holding null means the
		/// lookup ran and found no vendor, which differs from a key that is absent and still has to
		/// be queried.
		/// </summary>
		private Dictionary<string,int?> m_dicSKUPKVendors = null;
		/// <summary>
		/// Brand whitelist; null means every brand is allowed. When set it also contains 0, added
		/// by Initialize, so units with no brand pass validation.
		/// </summary>
		private List<int> m_lsAllowedBrandIDs = null;
        /// <summary>
        /// Null until HasBrands runs its query or Clone passes a known value; afterwards holds
        /// whether the Brands table has any row.
        /// </summary>
        private bool? m_bCacheHasBrands = null;
        /// <summary>
        /// Null until HasClientOverrides runs its query or Clone passes a known value; afterwards
        /// holds whether StockUnitClientOverrides has any row.
        /// </summary>
        private bool? m_bCacheHasClientOverrides = null;

        /// <summary>
        /// Built from the connection string in Initialize; every retried query gets its connection,
        /// and for writes its transaction, from this object.
        /// </summary>
        private SqlServerRetry m_retry = null;
        
		public void Dispose()
		{
		}

		public void Initialize(string CenterPointConnStr)
		{
			Initialize(CenterPointConnStr, null);
		}

		public void Initialize(string CenterPointConnStr, ClientInfo clientOverride)
		{
			Initialize(CenterPointConnStr, clientOverride, null);
		}

		public void Initialize(string CenterPointConnStr, ClientInfo clientOverride, List<int> AllowedBrandIDs)
		{
			// The cached table flags start as null here, so the first HasBrands or
			// HasClientOverrides call on this instance queries the database.
			Initialize(CenterPointConnStr, clientOverride, AllowedBrandIDs, null, null);
        }

		/// <summary>
		/// Shared by the public overloads and by Clone, which is the only caller that passes
		/// already known table flags so the new instance does not query them again.
		/// </summary>
		private void Initialize(string CenterPointConnStr, ClientInfo clientOverride, List<int> AllowedBrandIDs, bool? HasBrandsFlag, bool? HasClientOverridesFlag)
		{
			m_sCPConnStr = CenterPointConnStr;
			m_oOverrideClient = clientOverride;
			// Each initialization starts with an empty vendor cache, even when the connection
			// string is unchanged.
			m_dicSKUPKVendors = new Dictionary<string,int?>();
			m_lsAllowedBrandIDs = AllowedBrandIDs;
			if (m_lsAllowedBrandIDs != null)
			{
				// Brand 0 is the value ReadStockUnitDescription and the quote queries use for a
				// NULL BrandID, so adding it lets unbranded units pass ValidateBrand. The 0 is
				// added to the caller's list object itself, not to a copy.
				m_lsAllowedBrandIDs.Add(0);
            }
			m_bCacheHasBrands = HasBrandsFlag;
            m_bCacheHasClientOverrides = HasClientOverridesFlag;

            // The retry helper receives only the connection string; connections and transactions
            // are created through it for each call.
            m_retry = new SqlServerRetry(CenterPointConnStr);
        }

        /// <summary>
        /// Reports whether the Brands table has at least one row. The answer decides whether
        /// searches join Brands and select DisplayName, and it is cached in m_bCacheHasBrands after
        /// the first successful query.
        /// </summary>
        private bool HasBrands()
        {
            if (m_bCacheHasBrands != null)
            {
                return m_bCacheHasBrands.Value;
            }

            return m_retry.ExecuteWithRetry((conn) =>
            {
                string cmdStr = "SELECT COUNT([BrandID]) FROM Brands";
                bool bRetVal = false;
                using (SqlCommand command = new SqlCommand(cmdStr, conn))
                {
                    // ExecuteScalar returns the COUNT as an object; its text is parsed, and any
                    // count above zero means brands exist.
                    bRetVal = int.Parse(command.ExecuteScalar().ToString()) > 0;
                }
                // The flag is set inside the lambda only after the query returns, so a failed
                // attempt leaves it null and the next call queries again.
                m_bCacheHasBrands = bRetVal;

                return bRetVal;
            });
        }


        /// <summary>
        /// Reports whether StockUnitClientOverrides holds any row, using EXISTS so the table is not
        /// counted. GetFirstHashCodeMatchID adds the override join and its status filter only when
        /// this is true; the answer is cached like HasBrands.
        /// </summary>
        private bool HasClientOverrides()
        {
            if (m_bCacheHasClientOverrides != null)
            {
                return m_bCacheHasClientOverrides.Value;
            }
            return m_retry.ExecuteWithRetry(conn =>
            {
                StringBuilder cmdString;
                bool bRetVal = false;
                cmdString = new StringBuilder();

                // The batch yields one BIT value: 0 by default, switched to 1 when any row exists.
                cmdString.AppendLine("DECLARE @RecordExists BIT ");
                cmdString.AppendLine("SET @RecordExists = CAST(0 AS BIT) ");
                cmdString.AppendLine("IF (EXISTS (SELECT 1 FROM dbo.StockUnitClientOverrides)) ");
                cmdString.AppendLine("BEGIN ");
                cmdString.AppendLine("  SET @RecordExists = CAST(1 AS BIT) ");
                cmdString.AppendLine("END ");
                cmdString.AppendLine("SELECT @RecordExists ");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    object oTemp = command.ExecuteScalar();

                    // A null or DBNull result leaves the answer false.
                    if ((oTemp != null) && (oTemp != DBNull.Value))
                    {
                        bRetVal = Convert.ToBoolean(oTemp);
                    }

                    m_bCacheHasClientOverrides = bRetVal;
                }
                return bRetVal;
            });
        }

        /// <summary>
        /// Runs the connection-taking overload inside the retry wrapper; the result is null when no
        /// unit with a StockUnitVersions row has this ID.
        /// </summary>
        public StockUnitDescription GetStockUnitDescription(int BrandID, int SKUID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                return GetStockUnitDescription(BrandID, SKUID, conn);
            });
        }

        /// <summary>
        /// Maps each LineItemMasterID of one quote to the description of the unit in its
        /// ClientSKUID. It runs on the caller's connection without retry. Line item masters whose
        /// unit has no StockUnitVersions row drop out through the INNER JOIN, and if a master
        /// appears in several rows the last row read wins in the dictionary.
        /// </summary>
        public Dictionary<Guid, StockUnitDescription> GetQuoteLineItemMasterStockUnitDescriptions(SqlConnection conn,Guid QuoteID)
        {
            Dictionary<Guid, StockUnitDescription> dicResults = new Dictionary<Guid, StockUnitDescription>();
            using (SqlCommand cmdLIM = conn.CreateCommand())
            {
                // The quote is the only bound parameter; the brand filter below is appended as
                // text.
                string sQuoteCM = @"SELECT su.SKUNumber,su.OverrideDescription,su.IntegrationID,suv.Version,su.BrandID,br.DisplayName,lim.ClientSKUID,lim.LineItemMasterID FROM StockUnits su INNER JOIN StockUnitVersions suv ON su.ID = suv.SKUID LEFT JOIN Brands br ON su.BrandID = br.BrandID INNER JOIN LineItemMaster LIM ON LIM.ClientSKUID = su.ID WHERE LIM.QuoteID = @QuoteID";
                if (m_lsAllowedBrandIDs != null && m_lsAllowedBrandIDs.Count > 0)
                {
                    // The whitelist is joined as plain integers. A NULL su.BrandID counts as
                    // brand 0, so units with no brand pass when 0 is in the list.
                    sQuoteCM += " AND ISNULL(su.BrandID, 0) IN (" + string.Join(",", m_lsAllowedBrandIDs.Select(x => x.ToString()).ToArray()) + ")";
                }
                cmdLIM.CommandText = sQuoteCM;
                cmdLIM.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader readerLIM = cmdLIM.ExecuteReader())
                {
                    while (readerLIM.Read())
                    {
                        // The (Guid) cast needs LineItemMasterID to come back as uniqueidentifier,
                        // while Convert.ToInt32 accepts any numeric ClientSKUID type.
                        Guid id = (Guid)readerLIM["LineItemMasterID"];
                        int iSKUID = Convert.ToInt32(readerLIM["ClientSKUID"]);
                        // The unit ID passed in comes from the line item's ClientSKUID; the join
                        // on su.ID makes it equal to the unit's own ID.
                        dicResults[id] = ReadStockUnitDescription(readerLIM, iSKUID);
                    }
                }
            }
            return dicResults;
        }

        /// <summary>
        /// Same as the master version but per line item: each LineItems row is tied to the quote
        /// through its LineItemMasterID, and results are keyed by LineItemID.
        /// </summary>
        public Dictionary<Guid, StockUnitDescription> GetQuoteLineItemStockUnitDescriptions(SqlConnection conn, Guid QuoteID)
        {
            Dictionary<Guid, StockUnitDescription> dicResults = new Dictionary<Guid, StockUnitDescription>();
            using (SqlCommand cmdSKU = conn.CreateCommand())
            {
                string sQuoteLineItemSQL = @"SELECT su.SKUNumber,su.OverrideDescription,su.IntegrationID,suv.Version,su.BrandID,br.DisplayName,li.ClientSKUID,li.LineItemID FROM StockUnits su INNER JOIN StockUnitVersions suv ON su.ID = suv.SKUID LEFT JOIN Brands br ON su.BrandID = br.BrandID INNER JOIN LineItems LI ON LI.ClientSKUID = su.ID INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                // Same brand whitelist filter as the master query above, applied here to the unit
                // of each line item.
                if (m_lsAllowedBrandIDs != null && m_lsAllowedBrandIDs.Count > 0)
                {
                    sQuoteLineItemSQL += " AND ISNULL(su.BrandID, 0) IN (" + string.Join(",", m_lsAllowedBrandIDs.Select(x => x.ToString()).ToArray()) + ")";
                }
                cmdSKU.CommandText = sQuoteLineItemSQL;
                cmdSKU.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader readerSKU = cmdSKU.ExecuteReader())
                {
                    while (readerSKU.Read())
                    {
                        Guid id = (Guid)readerSKU["LineItemID"];
                        int iSKUID = Convert.ToInt32(readerSKU["ClientSKUID"]);
                        dicResults[id] = ReadStockUnitDescription(readerSKU, iSKUID);
                    }
                }
            }
            return dicResults;
        }

        /// <summary>
        /// Checks BrandID against the whitelist, then loads the unit by ID alone; BrandID plays no
        /// part in the query. Returns null when no row is read.
        /// </summary>
        public StockUnitDescription GetStockUnitDescription(int BrandID, int SKUID, SqlConnection conn)
        {
            ValidateBrand(BrandID);

            string cmdString = "SELECT su.SKUNumber, su.OverrideDescription, su.IntegrationID, suv.Version, su.BrandID, br.DisplayName FROM StockUnits su INNER JOIN StockUnitVersions suv ON su.ID = suv.SKUID LEFT JOIN Brands br ON su.BrandID = br.BrandID WHERE su.ID = @SKUID";

            StockUnitDescription RetVal = null;
            using (SqlCommand command = new SqlCommand(cmdString, conn))
            {
                command.Parameters.AddWithValue("@SKUID", SKUID);
                using (SqlDataReader reader = command.ExecuteReader())
                {
                    // Only the first row is read, so if a unit had several StockUnitVersions rows
                    // the first one returned decides Version.
                    if (reader.Read())
                    {
                        RetVal = ReadStockUnitDescription(reader, SKUID);
                    }
                }
            }

            return RetVal;
        }

        /// <summary>
        /// Builds a description from the reader's current row. The reader must expose SKUNumber,
        /// BrandID, OverrideDescription, Version, DisplayName and IntegrationID, as the three
        /// queries that call this do; SKUNumber must not be NULL, since it is cast straight to
        /// string.
        /// </summary>
        private StockUnitDescription ReadStockUnitDescription(SqlDataReader oReader, int SKUID)
        {
            StockUnitDescription oSU = new StockUnitDescription(SKUID, (string)oReader["SKUNumber"]);
            // A NULL BrandID becomes 0, the same no-brand value that Initialize adds to the
            // whitelist.
            oSU.BrandID = (oReader["BrandID"] == DBNull.Value) ? 0 : (int)oReader["BrandID"];
            if (oReader["OverrideDescription"] != DBNull.Value)
            {
                oSU.OverrideDescription = (string)oReader["OverrideDescription"];
            }
            if (oReader["Version"] != DBNull.Value)
            {
                // Unboxing with (int) needs Version to be an int column; any other numeric type
                // would throw InvalidCastException.
                oSU.Version = (int)oReader["Version"];
            }
            if (oReader["DisplayName"] != DBNull.Value)
            {
                oSU.BrandName = oReader["DisplayName"].ToString();
            }
            if (oReader["IntegrationID"] != DBNull.Value)
            {
                oSU.IntegrationID = (string)oReader["IntegrationID"];
            }

            return oSU;
        }

        /// <summary>
        /// Lists units whose BrandID is in BrandIDs, optionally limited to given clients and to a
        /// SKU number search. Brands are validated first, so a brand outside the whitelist throws
        /// before any SQL runs. Client IDs are widened with their mapped vendor client IDs before
        /// the client filter is built.
        /// </summary>
        public StockUnitDescriptionList GetStockUnitDescriptions(IEnumerable<int> BrandIDs, bool AllClients, IEnumerable<Guid> ClientIDs, string SKUNumberSearch)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {

                ValidateBrands(BrandIDs);

                var vendorClientIDs = new List<Guid>();

                // Count() enumerates the sequence once; the caller's own IDs go into the list
                // first and the mapped vendor IDs are appended after them.
                if(ClientIDs != null && ClientIDs.Count() > 0)
                {
                    vendorClientIDs.AddRange(ClientIDs);

                    vendorClientIDs.AddRange(MapLocalClientIDsToVendorClientIDs(ClientIDs, conn));
                }

                StockUnitDescriptionList oItems = null;

                StringBuilder cmdString = new StringBuilder();

                // Without any brand rows the Brands join and the DisplayName column are left out;
                // the reader loop below checks HasBrands again before touching DisplayName, since
                // reading a column that is not in the result throws.
                if (HasBrands())
                {
                    cmdString.Append("SELECT su.ID, su.SKUNumber, su.BrandID, br.DisplayName FROM StockUnits su LEFT JOIN Brands br ON su.BrandID = br.BrandID WHERE (su.BrandID IN (");
                }
                else
                {
                    cmdString.Append("SELECT su.ID, su.SKUNumber, su.BrandID FROM StockUnits su WHERE (su.BrandID IN (");
                }
                // bFirst stays false until the first ID is written, so commas go only between IDs.
                // Example: BrandIDs {0, 5} gives "(su.BrandID IN (0,5) OR su.BrandID IS NULL)".
                bool bFirst = false;

                bool bGetZero = false;
                foreach (int BrandID in BrandIDs)
                {
                    if (bFirst)
                    {
                        cmdString.Append(",");
                    }
                    else
                    {
                        bFirst = true;
                    }
                    cmdString.Append(BrandID.ToString());
                    if (BrandID == 0)
                    {
                        bGetZero = true;
                    }
                }
                cmdString.Append(")");
                // Brand 0 also matches units whose BrandID is NULL, because an IN test is not true
                // for NULL.
                if (bGetZero)
                {
                    cmdString.Append(" OR su.BrandID IS NULL");
                }
                cmdString.Append(")");
                // With AllClients false, only units owned by the listed clients or their vendor
                // clients are returned; each Guid is written inside single quotes as a string
                // literal.
                if (!AllClients)
                {
                    cmdString.Append(" AND ClientID IN (");
                    bFirst = false;
                    foreach (Guid ClientID in vendorClientIDs)
                    {
                        if (bFirst)
                        {
                            cmdString.Append(",");
                        }
                        else
                        {
                            bFirst = true;
                        }
                        cmdString.Append("'");
                        cmdString.Append(ClientID.ToString());
                        cmdString.Append("'");
                    }
                    cmdString.Append(")");
                }
                string sSKUNumberSearchValue = null;
                // A null search string adds no SKU filter. Both sides are compared upper-cased,
                // and the search value is trimmed before it is bound.
                if (SKUNumberSearch != null)
                {
                    cmdString.Append(" AND (UPPER(SKUNumber) ");
                    // SQLHelper.NeedsLikeClause chooses between a LIKE match, whose value is
                    // rewritten by MakeSQLStatementForWildCardSearch, and an exact = match on the
                    // plain value.
                    if (SQLHelper.NeedsLikeClause(SKUNumberSearch))
                    {
                        cmdString.Append("LIKE @SKUNumberSearch");
                        sSKUNumberSearchValue = SQLHelper.MakeSQLStatementForWildCardSearch(SKUNumberSearch).ToUpper().Trim();
                    }
                    else
                    {
                        cmdString.Append("= @SKUNumberSearch");
                        sSKUNumberSearchValue = SKUNumberSearch.ToUpper().Trim();
                    }
                    cmdString.Append(")");
                }
                oItems = new StockUnitDescriptionList();
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    if (sSKUNumberSearchValue != null)
                    {
                        command.Parameters.AddWithValue("@SKUNumberSearch", sSKUNumberSearchValue);
                    }
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // ID and BrandID go through Convert.ToInt32, so any numeric column
                            // type works; a NULL BrandID becomes 0 and a missing brand name
                            // becomes an empty string.
                            oItems.Add(new StockUnitDescription(Convert.ToInt32(reader["ID"]), reader["SKUNumber"].ToString())
                            {
                                BrandID = (reader["BrandID"] == DBNull.Value) ? 0 : Convert.ToInt32(reader["BrandID"]),
                                BrandName = (HasBrands() && reader["DisplayName"] != DBNull.Value) ? reader["DisplayName"].ToString() : string.Empty
                            });
                        }
                    }
                }
                return oItems;
            });
        }

        /// <summary>
        /// Returns the effective status of a unit, optionally combined with one child client's
        /// override. With an override client the override table is joined with INNER JOIN, so when
        /// that client has no override row nothing is read and Active is returned. Worked cases:
        /// parent Inactive gives Inactive; override Inactive gives Inactive; otherwise the override
        /// status is returned.
        /// </summary>
        public StockUnitStatuses GetStockUnitStatus(int SKUID, Guid? overrideChildClientID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                // Active is also the result when no row matches, for example an unknown SKUID.
                StockUnitStatuses retVal = StockUnitStatuses.Active;
                bool bHasOverrideChildClient = overrideChildClientID.HasValue;

                StringBuilder cmdString = new StringBuilder();

                cmdString.AppendLine("SELECT SU.StockUnitStatus ");
                if (bHasOverrideChildClient)
                {
                    cmdString.Append(", SUC.StockUnitClientOverrideStatus ");
                }
                cmdString.AppendLine("FROM dbo.StockUnits SU ");
                if (bHasOverrideChildClient)
                {
                    cmdString.AppendLine("INNER JOIN dbo.StockUnitClientOverrides SUC ON SUC.SKUID = SU.ID ");
                }
                cmdString.AppendLine("WHERE SU.ID = @SKUID ");
                if (bHasOverrideChildClient)
                {
                    cmdString.AppendLine("AND SUC.ChildClientID = @ChildClientID");
                }
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    command.Parameters.AddWithValue("@SKUID", SKUID);
                    if (bHasOverrideChildClient)
                    {
                        command.Parameters.AddWithValue("@ChildClientID", overrideChildClientID.Value);
                    }

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            StockUnitStatuses parentSKUStatus = StockUnitStatuses.Active;
                            StockUnitStatuses clientOverrideStatus = StockUnitStatuses.Active;

                            if (reader["StockUnitStatus"] != DBNull.Value)
                            {
                                // The (byte) unboxing needs StockUnitStatus to be a tinyint
                                // column; a NULL leaves the parent status at Active.
                                parentSKUStatus = (StockUnitStatuses)(byte)reader["StockUnitStatus"];
                            }

                            if (bHasOverrideChildClient && reader["StockUnitClientOverrideStatus"] != DBNull.Value)
                            {
                                clientOverrideStatus = (StockUnitStatuses)(byte)reader["StockUnitClientOverrideStatus"];
                            }

                            if (bHasOverrideChildClient)
                            {
                                if (clientOverrideStatus == StockUnitStatuses.Inactive
                                    || parentSKUStatus == StockUnitStatuses.Inactive)
                                {
                                    retVal = StockUnitStatuses.Inactive;
                                }
                                else
                                {
                                    retVal = clientOverrideStatus;
                                }
                            }
                            else
                            {
                                retVal = parentSKUStatus;
                            }
                        }
                    }
                }

                return retVal;
            });
        }

        /// <summary>
        /// Searches units with the filters in searchOptions and optional paging. The query is built
        /// as an inner SELECT aliased SUD, so ROW_NUMBER and COUNT(*) OVER() are computed inside
        /// and the page is picked outside. searchOptions is changed in place: ClientInfo may be
        /// replaced by the override client, and RecordCount and TotalPages are filled from the
        /// results.
        /// </summary>
        public StockUnitDescriptionList GetStockUnitDescriptions(StockUnitDescriptionSearchOptions searchOptions)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                ValidateBrands(searchOptions.BrandIDs);

                StockUnitDescriptionList oItems = new StockUnitDescriptionList();

                // The override client is written onto the options object itself, so the caller
                // sees the replaced ClientInfo after the call.
                if (m_oOverrideClient != null)
                {
                    searchOptions.ClientInfo = m_oOverrideClient;
                }

                // An empty brand array means no brand can match, so an empty list is returned
                // without a query; a null array means no brand filter at all.
                if (searchOptions.BrandIDs != null && searchOptions.BrandIDs.Length == 0)
                {
                    return oItems;
                }

                using (SqlCommand command = new SqlCommand { })
                {
                    StringBuilder cmdString = new StringBuilder();

                    int iFrom = 0;
                    int iTo = 0;
                    // Row numbers start at 1, so page N covers rows above (N - 1) * size up to N *
                    // size. Example: page 3 with size 20 gives iFrom 40 and iTo 60, which selects
                    // rows 41 to 60.
                    if (searchOptions.UsePaging())
                    {
                        iFrom = (searchOptions.PageNumber - 1) * searchOptions.PageSize;
                        iTo = searchOptions.PageNumber * searchOptions.PageSize;
                    }

                    // The outer SELECT reads from the SUD inner query; TotalRows and DisplayName
                    // are listed only when the inner query also produces them.
                    cmdString.Append("SELECT SUD.ID, SUD.SKUNumber, SUD.BrandID, SUD.OriginalDescription, SUD.OverrideDescription, SUD.IntegrationID ");

                    if (searchOptions.SetTotalPages())
                    {
                        cmdString.Append(", SUD.TotalRows ");
                    }

                    if (HasBrands())
                    {
                        cmdString.Append(", SUD.DisplayName ");
                    }

                    cmdString.Append("FROM (");
                    cmdString.Append("SELECT ");

                    //Use Paging
                    if (searchOptions.UsePaging())
                    {
                        // TOP iTo limits the inner result to iTo rows; ROW_NUMBER numbers rows by
                        // brand name, when brands exist, then by SKU number.
                        cmdString.Append(" TOP " + iTo.ToString());
                        cmdString.Append(" ROW_NUMBER() OVER (ORDER BY ");
                        if (HasBrands())
                        {
                            cmdString.Append("BR.DisplayName, ");
                        }
                        cmdString.Append("SU.SKUNumber) AS Row, ");
                    }

                    // Count total records
                    if (searchOptions.SetTotalPages())
                    {
                        // Total number of items
                        cmdString.Append(" Count(*) OVER() AS TotalRows, ");
                    }

                    // These columns are always produced by the inner query and match the SUD
                    // columns named in the outer SELECT.
                    cmdString.Append("SU.ID, SU.SKUNumber, SU.BrandID, SU.OriginalDescription, SU.OverrideDescription, SU.IntegrationID ");
                    if (HasBrands())
                    {
                        cmdString.Append(", BR.DisplayName ");
                    }

                    cmdString.Append("FROM dbo.StockUnits SU ");

                    // With IncludeStockUnitClientOverrides the override table is joined with INNER
                    // JOIN, so only units that have an override row remain, and the client filter
                    // below is applied to SUC.ChildClientID.
                    if (searchOptions.IncludeStockUnitClientOverrides)
                    {
                        cmdString.Append("INNER JOIN dbo.StockUnitClientOverrides SUC ON SUC.SKUID = SU.ID ");
                    }

                    if (HasBrands())
                    {
                        cmdString.Append(" LEFT JOIN dbo.Brands BR ON SU.BrandID = BR.BrandID ");
                    }

                    cmdString.Append("WHERE ");
                    cmdString.Append("SU.StockUnitLevel = @StockUnitLevel ");
                    // The SKU level is bound as a parameter; the next line drops units whose
                    // Deleted flag is set.
                    command.Parameters.AddWithValue("@StockUnitLevel", searchOptions.SKULevel);

                    cmdString.Append(" AND (SU.Deleted IS NULL OR SU.Deleted = 0) ");

                    // Active-only keeps units whose own status is Active and, when overrides are
                    // joined, whose override status is Active too; the enum value is written into
                    // the SQL as its byte number.
                    if (searchOptions.OnlyIncludeActive)
                    {
                        cmdString.Append(" AND (SU.StockUnitStatus = " + ((byte)StockUnitStatuses.Active).ToString());
                        if (searchOptions.IncludeStockUnitClientOverrides)
                        {
                            cmdString.Append(" AND SUC.StockUnitClientOverrideStatus = " + ((byte)StockUnitStatuses.Active).ToString());
                        }

                        cmdString.Append(") ");
                    }

                    // A unit without a token (NULL or empty) passes any token search; a unit with
                    // a token passes only when it equals searchOptions.Token.
                    if (!string.IsNullOrEmpty(searchOptions.Token))
                    {
                        cmdString.Append(" AND (SU.Token IS NULL OR SU.Token = '' OR SU.Token = @Token) ");
                        command.Parameters.AddWithValue("@Token", searchOptions.Token);
                    }

                    // SQLHelper.BuildInStatement builds the IN clause for the brand array; the
                    // empty-array case has already returned above.
                    if (searchOptions.BrandIDs != null)
                    {
                        cmdString.Append(" AND SU.BrandID " + SQLHelper.BuildInStatement(searchOptions.BrandIDs.ToList()));
                    }

                    // The client filter starts from the client's own ID plus its mapped vendor
                    // IDs. ParentClientOverrides, when not null, is used instead of
                    // ParentClientSKUs; either way the parent IDs and their vendor mappings are
                    // added, and Distinct removes repeats before the IN list is built.
                    if (searchOptions.ClientInfo != null && searchOptions.ClientInfo.ClientID != Guid.Empty)
                    {

                        var vendorClientIDs = new List<Guid>();

                        vendorClientIDs.Add(searchOptions.ClientInfo.ClientID);

                        vendorClientIDs.AddRange(MapLocalClientIDsToVendorClientIDs(vendorClientIDs, conn));

                        if (searchOptions.ParentClientOverrides != null)
                        {
                            var localParentClientIDs = new List<Guid>();

                            localParentClientIDs.AddRange(searchOptions.ParentClientOverrides);
                            vendorClientIDs.AddRange(searchOptions.ParentClientOverrides);

                            // Vendor mapping runs only for a non-empty parent list.
                            if (localParentClientIDs.Count > 0)
                            {
                                vendorClientIDs.AddRange(MapLocalClientIDsToVendorClientIDs(localParentClientIDs, conn));
                            }

                        }
                        else if (searchOptions.ParentClientSKUs && searchOptions.ClientInfo.ParentClientIDs != null && searchOptions.ClientInfo.ParentClientIDs.Count > 0)
                        {

                            var localParentClientIds = new List<Guid>();
                            
                            // ParentClientIDs holds NameGUID items; their ID values are the parent
                            // client Guids, taken once for mapping and once for the filter itself.
                            localParentClientIds.AddRange(searchOptions.ClientInfo.ParentClientIDs.Cast<NameGUID>().Select(oParentClient => oParentClient.ID).ToList());

                            vendorClientIDs.AddRange(searchOptions.ClientInfo.ParentClientIDs.Cast<NameGUID>().Select(oParentClient => oParentClient.ID).ToList());

                            vendorClientIDs.AddRange(MapLocalClientIDsToVendorClientIDs(localParentClientIds, conn));
                        }

                        string strClientIDs = SQLHelper.BuildInStatement(vendorClientIDs.Distinct());

                        if (searchOptions.IncludeStockUnitClientOverrides)
                        {
                            cmdString.Append(" AND SUC.ChildClientID " + strClientIDs);
                        }
                        else
                        {
                            cmdString.Append(" AND SU.ClientID " + strClientIDs);
                        }
                    }

                    // DATEADD(d, 0, DATEDIFF(d, 0, x)) removes the time part, so a unit counts as
                    // effective for the whole of its From and To days; the parameter is today's
                    // local date.
                    if (searchOptions.OnlyReturnEffectiveDatePassingUnits)
                    {
                        cmdString.Append(" AND (SU.EffectiveFrom IS NULL OR DATEADD(d, 0, DATEDIFF(d, 0, SU.EffectiveFrom)) <= @EffectiveDate) ");
                        cmdString.Append(" AND (SU.EffectiveTo is null OR DATEADD(d, 0, DATEDIFF(d, 0, SU.EffectiveTo)) >= @EffectiveDate) ");
                        command.Parameters.AddWithValue("@EffectiveDate", DateTime.Now.Date);
                    }

                    // The SKU number text is first passed through
                    // SQLHelper.MakeSQLStatementSafeQuotesAllowed, then turned into a wildcard
                    // pattern, and the result is bound as a parameter.
                    if (!string.IsNullOrEmpty(searchOptions.SKUNumber))
                    {
                        cmdString.Append(" AND SU.SKUNumber LIKE @SKUNumberSearch ");
                        command.Parameters.AddWithValue("@SKUNumberSearch", SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(searchOptions.SKUNumber)));
                    }

                    if (!string.IsNullOrEmpty(searchOptions.LineDescription))
                    {
                        // With FullTextSearch, SQLHelper writes the conditions for both
                        // description columns as SQL text; otherwise one LIKE parameter is matched
                        // against either column.
                        if (searchOptions.FullTextSearch)
                        {
                            cmdString.Append(" AND ( " + SQLHelper.MakeSQLStatementForFullTextWildCardSearch(searchOptions.LineDescription, "SU.OriginalDescription") + " OR ");
                            cmdString.Append(SQLHelper.MakeSQLStatementForFullTextWildCardSearch(searchOptions.LineDescription, "SU.OverrideDescription") + ") ");
                        }
                        else
                        {
                            cmdString.Append(" AND (SU.OriginalDescription LIKE @SKUDescriptionSearch OR SU.OverrideDescription LIKE @SKUDescriptionSearch) ");
                            command.Parameters.AddWithValue("@SKUDescriptionSearch", SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(searchOptions.LineDescription)));
                        }
                    }

                    // Units flagged HideInSKUConfigurator are excluded from every search through
                    // this method.
                    cmdString.Append(" AND (SU.HideInSKUConfigurator IS NULL OR SU.HideInSKUConfigurator = 0) ");

                    cmdString.Append(") AS SUD ");

                    // If paging, top the records
                    if (searchOptions.UsePaging())
                    {
                        // The outer WHERE keeps only the requested page: Row greater than iFrom
                        // and at most iTo.
                        cmdString.Append(" WHERE  Row > @RecordFrom AND Row <= @RecordTo");
                        command.Parameters.AddWithValue("@RecordFrom", iFrom);
                        command.Parameters.AddWithValue("@RecordTo", iTo);
                    }

                    command.CommandText = cmdString.ToString();
                    command.Connection = conn;

                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        //Get the data
                        while (oReader.Read())
                        {
                            // TotalRows repeats on each row, so the same totals are recomputed per
                            // row. Example: 45 matches with page size 20 gives (45 + 19) / 20 = 3
                            // pages. When no row is read, RecordCount and TotalPages keep whatever
                            // values they had.
                            if (searchOptions.SetTotalPages())
                            {
                                if (searchOptions.UsePaging())
                                {
                                    searchOptions.RecordCount = Convert.ToInt32(oReader["TotalRows"]);
                                    searchOptions.TotalPages = (searchOptions.RecordCount + searchOptions.PageSize - 1) / searchOptions.PageSize;
                                }
                                else
                                {
                                    // Without paging all matches come back at once, so there is
                                    // one page.
                                    searchOptions.TotalPages = 1;
                                }
                            }

                            // Rows with a NULL ID, SKUNumber or BrandID are not added, so units
                            // without a brand are left out of these results.
                            if (oReader["ID"] != DBNull.Value && oReader["SKUNumber"] != DBNull.Value && oReader["BrandID"] != DBNull.Value)
                            {
                                StockUnitDescription oStockUnitDescription = new StockUnitDescription
                                {
                                    SKUID = Convert.ToInt32(oReader["ID"]),
                                    SKUNumber = Convert.ToString(oReader["SKUNumber"]),
                                    BrandID = Convert.ToInt32(oReader["BrandID"])
                                };

                                oStockUnitDescription.BrandName = HasBrands() && oReader["DisplayName"] != DBNull.Value ? Convert.ToString(oReader["DisplayName"]) : string.Empty;

                                oStockUnitDescription.IntegrationID = oReader["IntegrationID"] != DBNull.Value ? Convert.ToString(oReader["IntegrationID"]) : string.Empty;

                                // When there is no override description the original one is used
                                // instead; Convert.ToString turns a NULL original description into
                                // an empty string.
                                oStockUnitDescription.OverrideDescription = oReader["OverrideDescription"] != DBNull.Value ? Convert.ToString(oReader["OverrideDescription"]) : Convert.ToString(oReader["OriginalDescription"]) ?? string.Empty;

                                oItems.Add(oStockUnitDescription);
                            }
                        }
                    }
                }

                return oItems;
            });
        }

        /// <summary>
        /// Uses override descriptions.
        /// </summary>
        public StockUnitDescriptionList GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(int LIMSKUID, int BrandID)
        {
            return GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(LIMSKUID, BrandID, false);
        }

        /// <summary>
        /// Loads the child units linked under a parent unit through StockUnitsToStockUnits, leaving
        /// out deleted units and deleted links. BrandID is only checked against the whitelist; the
        /// children are not filtered by brand. OriginalDescriptions picks which description column
        /// is read, and either way the text lands in OverrideDescription.
        /// </summary>
        public StockUnitDescriptionList GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(int LIMSKUID, int BrandID, bool OriginalDescriptions)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            { 
                ValidateBrand(BrandID);

                StockUnitDescriptionList RetVal = new StockUnitDescriptionList();

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append(@"SELECT StockUnits.ID,
                                StockUnits.SKUNumber,
                                StockUnits.BrandID,
                                StockUnits.IntegrationID,StockUnitsToStockUnits.LineNumber,
                                StockUnitVersions.Version,
                                Brands.DisplayName");
                if (OriginalDescriptions)
                {
                    cmdString.Append(",StockUnits.OriginalDescription");
                }
                else
                {
                    cmdString.Append(",StockUnits.OverrideDescription");
                }
                cmdString.Append(" FROM StockUnitsToStockUnits INNER JOIN StockUnits ON StockUnitsToStockUnits.ChildSKUID = StockUnits.ID");
                cmdString.Append(" INNER JOIN StockUnitVersions ON Stockunits.ID = StockUnitVersions.SKUID");
                cmdString.Append(" LEFT JOIN Brands ON StockUnits.BrandID = Brands.BrandID");
                // LIMSKUID is an int, so only digits are written into the SQL.
                cmdString.Append(" WHERE StockUnitsToStockUnits.ParentSKUID = " + LIMSKUID.ToString());
                cmdString.Append(" AND (StockUnits.Deleted = 0 OR StockUnits.Deleted IS NULL)");
                cmdString.Append(" AND (StockUnitsToStockUnits.Deleted = 0 OR StockUnitsToStockUnits.Deleted IS NULL)");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // Each field is set only when its column is not NULL, so the object's
                            // defaults remain otherwise; the (int) and (string) casts need columns
                            // of exactly those types.
                            StockUnitDescription oSU = new StockUnitDescription();
                            if (reader["ID"] != DBNull.Value)
                            {
                                oSU.SKUID = (int)reader["ID"];
                            }
                            if (reader["SKUNumber"] != DBNull.Value)
                            {
                                oSU.SKUNumber = (string)reader["SKUNumber"];
                            }
                            if (reader["BrandID"] != DBNull.Value)
                            {
                                oSU.BrandID = (int)reader["BrandID"];
                            }
                            if (reader["DisplayName"] != DBNull.Value)
                            {
                                oSU.BrandName = reader["DisplayName"].ToString();
                            }
                            if (reader["LineNumber"] != DBNull.Value)
                            {
                                oSU.LineNumber = (int)reader["LineNumber"];
                            }
                            if (OriginalDescriptions)
                            {
                                if (reader["OriginalDescription"] != DBNull.Value)
                                {
                                    oSU.OverrideDescription = (string)reader["OriginalDescription"];
                                }
                            }
                            else
                            {
                                if (reader["OverrideDescription"] != DBNull.Value)
                                {
                                    oSU.OverrideDescription = (string)reader["OverrideDescription"];
                                }
                            }
                            if (reader["Version"] != DBNull.Value)
                            {
                                oSU.Version = (int)reader["Version"];
                            }
                            if (reader["IntegrationID"] != DBNull.Value)
                            {
                                oSU.IntegrationID = (string)reader["IntegrationID"];
                            }

                            RetVal.Add(oSU);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Loads a unit's stored configuration bytes, hash code, check digit and version. The
        /// outputs start as null, -1, null and 0 and keep those values when no row is found or a
        /// column is NULL, so a Version of -1 tells the caller no unit with a version row matched.
        /// </summary>
        public void ObtainStockUnitUnitConfiguration(int SKUID, out Byte[] UnitConfiguration, out int Version, out string HashCode, out int HashCodeCheckDigit)
        {
            UnitConfiguration = null;
            Version = -1;
            HashCode = null;
            HashCodeCheckDigit = 0;

            // Out parameters cannot be used inside a lambda, so the values are gathered in
            // captured locals and copied to the out parameters after the retry call returns.
            byte[] tempUnitConfiguration = UnitConfiguration;
            int tempVersion = Version;
            string tempHashCode = HashCode;
            int tempHashCodeCheckDigit = HashCodeCheckDigit;

            m_retry.ExecuteWithRetry((conn) =>
            {
                string cmdString = "SELECT StockUnits.UnitConfigurationComp, StockUnits.UnitConfigHashCode, StockUnits.UnitConfigHashCodeCheckDigit, StockUnitVersions.Version FROM StockUnits INNER JOIN StockUnitVersions ON StockUnits.ID = StockUnitVersions.SKUID WHERE StockUnits.ID = " + SKUID.ToString();

                using (SqlCommand command = new SqlCommand(cmdString, conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            if (reader["UnitConfigurationComp"] != DBNull.Value)
                            {
                                tempUnitConfiguration = (Byte[])reader["UnitConfigurationComp"];

                                // The stored bytes are unpacked with Zip.UnZipData and the text is
                                // packed again with the one-argument Zip.ZipData, so the caller
                                // receives the repacked bytes rather than the bytes as stored.
                                string SOBJSerializedSU = Zip.UnZipData(tempUnitConfiguration, "<zip-password>");
                                //This unencrypts the string for ALL the old zipped data
                                tempUnitConfiguration = Zip.ZipData(SOBJSerializedSU);
                            }
                            if (reader["UnitConfigHashCode"] != DBNull.Value)
                            {
                                tempHashCode = reader["UnitConfigHashCode"].ToString();
                            }
                            if (reader["UnitConfigHashCodeCheckDigit"] != DBNull.Value)
                            {
                                tempHashCodeCheckDigit = Convert.ToInt32(reader["UnitConfigHashCodeCheckDigit"]);
                            }
                            if (reader["Version"] != DBNull.Value)
                            {
                                tempVersion = Convert.ToInt32(reader["Version"]);
                            }
                        }
                    }
                }

            });

            UnitConfiguration = tempUnitConfiguration;
            Version = tempVersion;
            HashCode = tempHashCode;
            HashCodeCheckDigit = tempHashCodeCheckDigit;
        }

        /// <summary>
        /// Returns the price rows that apply to a unit for one client on one date, each with its
        /// price mod actions. When the unit has no PKVendorID and an override client is set, the
        /// override client's ID is used in place of ClientID.
        /// </summary>
        public StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID, Guid ClientID, DateTime EffectiveDate)
        {
            // GetSKUPKVendor is cached per instance, so repeated pricing calls for the same unit
            // and brand query the vendor once.
            int? PKVendorID = GetSKUPKVendor(SKUID, BrandID);
            if (PKVendorID == null && m_oOverrideClient != null)
            {
                ClientID = m_oOverrideClient.ClientID;
            }
            return GetStockUnitPricing(SKUID, BrandID, false, ClientID, false, EffectiveDate, false);
        }

        /// <summary>
        /// Shared pricing loader. AnyChildClient and AnyDate drop the client and date filters, and
        /// OnlyLoadIDs selects only ID and skips the mod actions, which DatesHaveSamePricing uses
        /// to compare row sets.
        /// </summary>
        private StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID, bool AnyChildClient, Guid ClientID, bool AnyDate, DateTime EffectiveDate, bool OnlyLoadIDs)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                ValidateBrand(BrandID);

                StockUnitPriceList SUPs = new StockUnitPriceList();

                StringBuilder cmdString = new StringBuilder();
                if (OnlyLoadIDs)
                {
                    cmdString.Append("SELECT ID");
                }
                else
                {
                    // SELECT * is read below by column name, so the table has to provide
                    // ChildClientID, EffectiveFrom, EffectiveTo and OverrideDealerPrice.
                    cmdString.Append("SELECT *");
                }
                cmdString.Append(" FROM StockUnitPricing WHERE SKUID = " + SKUID.ToString());
                cmdString.Append(" AND (Deleted = 0 OR Deleted IS NULL)");
                if (!AnyChildClient)
                {
                    // Rows with no child client, the empty Guid, or the given client all apply;
                    // each Guid is written in its standard hyphenated form inside quotes.
                    cmdString.Append(" AND (ChildClientID IS NULL OR ChildClientID = '" + Guid.Empty.ToString() + "' OR ChildClientID = '" + ClientID.ToString() + "')");
                }
                if (!AnyDate)
                {
                    // The full date and time are written as a "yyyy-MM-dd HH:mm:ss" literal and
                    // compared with the bounds; a NULL bound on either side is open-ended.
                    string sDate = EffectiveDate.ToString("yyyy-MM-dd HH:mm:ss");
                    cmdString.Append(" AND (EffectiveFrom IS NULL OR EffectiveFrom <= '" + sDate + "')");
                    cmdString.Append(" AND (EffectiveTo IS NULL OR EffectiveTo >= '" + sDate + "')");
                }

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            StockUnitPrice oSUP = new StockUnitPrice();
                            if (reader["ID"] != DBNull.Value)
                            {
                                oSUP.ID = (int)reader["ID"];
                            }
                            // SKUID is set from the argument rather than read from the row.
                            oSUP.SKUID = SKUID;
                            if (!OnlyLoadIDs)
                            {
                                if (reader["ChildClientID"] != DBNull.Value)
                                {
                                    oSUP.ChildClientID = (Guid)reader["ChildClientID"];
                                }
                                if (reader["EffectiveFrom"] != DBNull.Value)
                                {
                                    oSUP.EffectiveFrom = (DateTime)reader["EffectiveFrom"];
                                }
                                if (reader["EffectiveTo"] != DBNull.Value)
                                {
                                    oSUP.EffectiveTo = (DateTime)reader["EffectiveTo"];
                                }
                                if (reader["OverrideDealerPrice"] != DBNull.Value)
                                {
                                    // OverrideDealerPrice is converted to a single-precision float
                                    // whatever numeric type the column has.
                                    oSUP.OverrideDealerPrice = Convert.ToSingle(reader["OverrideDealerPrice"]);
                                }
                            }
                            SUPs.Add(oSUP);
                        }
                    }
                }

                //Get PriceModActions
                if (SUPs.Count != 0 && !OnlyLoadIDs)
                {
                    // All mod actions for the loaded price rows come back in one query, ordered by
                    // pricing ID and then ModOrder, so each price gets its actions in ModOrder
                    // sequence. Example: price IDs 5 and 9 give "in (5,9)".
                    cmdString = new StringBuilder();
                    cmdString.Append("SELECT ID, StockUnitPricingID, ModName, ModOrder, Action, ActionAmount");
                    cmdString.Append(" FROM StockUnitPriceModActions");
                    cmdString.Append(" WHERE (Deleted = 0 OR Deleted IS NULL)");
                    cmdString.Append(" AND StockUnitPricingID in (");
                    cmdString.Append(SUPs[0].ID);
                    for (int i = 1; i < SUPs.Count; i++)
                    {
                        cmdString.Append(',');
                        cmdString.Append(SUPs[i].ID);
                    }
                    cmdString.Append(") ORDER BY StockUnitPricingID, ModOrder");

                    // CurSUP tracks the price row that owns the current action and is looked up
                    // with FindByID only when the pricing ID changes. Example: rows for pricing 5,
                    // 5 and 9 add two actions to price 5, then switch once to price 9.
                    StockUnitPrice CurSUP = SUPs[0];
                    using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                    {
                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                int iPricingID = (int)reader["StockUnitPricingID"];
                                if (CurSUP.ID != iPricingID)
                                {
                                    CurSUP = SUPs.FindByID(iPricingID);
                                }
                                StockUnitPriceModAction oPMA = new StockUnitPriceModAction();
                                oPMA.ID = (int)reader["ID"];
                                oPMA.ModName = (string)reader["ModName"];
                                oPMA.ModOrder = (int)reader["ModOrder"];
                                oPMA.Action = (StockUnitPriceModActions)Convert.ToInt32(reader["Action"]);
                                if (reader["ActionAmount"] != DBNull.Value)
                                {
                                    oPMA.ActionAmount = Convert.ToSingle(reader["ActionAmount"]);
                                }
                                CurSUP.PriceModActions.Add(oPMA);
                            }
                        }
                    }
                }

                return SUPs;
            });
        }

        /// <summary>
        /// Returns the unit's PKVendorID, using m_dicSKUPKVendors as a per-instance cache so a key
        /// is queried only until its first successful lookup; later changes to the vendor in the
        /// database are not seen by this instance.
        /// </summary>
        public int? GetSKUPKVendor(int SKUID, int BrandID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                string cmdString = "SELECT [PKVendorID] FROM StockUnits WHERE [ID] = @ID";
                // The key joins both numbers, for example SKUID 42 and BrandID 0 give "42::0",
                // although the query itself uses only SKUID.
                string sKey = SKUID.ToString() + "::" + BrandID.ToString();
                if (!m_dicSKUPKVendors.ContainsKey(sKey))
                {
                    // The result is stored only after the query succeeds. If the unit row is
                    // missing or its vendor is NULL, null is cached and the unit is never queried
                    // again.
                    int? iPKVendorID = null;
                    using (SqlCommand command = new SqlCommand(cmdString, conn))
                    {
                        command.Parameters.AddWithValue("@ID", SKUID);

                        using (SqlDataReader reader = command.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                if (reader["PKVendorID"] != DBNull.Value)
                                {
                                    // The value is parsed from its text form, so any integer
                                    // column type is accepted.
                                    iPKVendorID = int.Parse(reader["PKVendorID"].ToString());
                                }
                            }
                        }
                    }
                    m_dicSKUPKVendors[sKey] = iPKVendorID;
                }
                return m_dicSKUPKVendors[sKey];
            });
        }

        /// <summary>
        /// Reads ClientsToPKVendorClients and returns the PKVendorClientID of each row whose
        /// ClientID is in ClientIDs; NULL vendor IDs are skipped. Only the mapped IDs are returned,
        /// and callers add their own IDs to the same list. Each caller in this class passes at
        /// least one ID, and the query runs on the caller's connection without a transaction.
        /// </summary>
        private IEnumerable<Guid> MapLocalClientIDsToVendorClientIDs(IEnumerable<Guid> ClientIDs, SqlConnection conn)
        {
            List<Guid> retVal = new List<Guid>();

            // This line will generate an array of strings in the form of "@paramx" where
            // "x" is populated with the position in the array
            var parameters = ClientIDs.Select((s, i) => "@param" + i).ToArray();
            string query = @"SELECT [PKVendorClientID] FROM ClientsToPKVendorClients WHERE [ClientID] IN ({0})";
            string joinedParams = string.Join(",", parameters);

            using (SqlCommand command = new SqlCommand())
            {
                command.Connection = conn;

                command.CommandText = string.Format(query, joinedParams);

                for (int index = 0; index < parameters.Length; ++index)
                {
                    // Parameter i gets the i-th client ID, matching the names built above.
                    // Example: two IDs give "IN (@param0,@param1)" with @param0 and @param1 bound
                    // to them.
                    command.Parameters.AddWithValue(parameters[index],ClientIDs.ElementAt(index));
                }

                using (SqlDataReader reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {

                        if (reader["PKVendorClientID"] != DBNull.Value)
                        {
                            // The Guid is rebuilt from the column's text form.
                            retVal.Add(new Guid(reader["PKVendorClientID"].ToString()));
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Returns true when the unit exists and the date lies within its EffectiveFrom and
        /// EffectiveTo, with NULL bounds open. Only the date part of DateToCheck is written into
        /// the SQL, and BrandID is only checked against the whitelist.
        /// </summary>
        public bool IsStockUnitEffective(int SKUID, int BrandID, DateTime DateToCheck)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                ValidateBrand(BrandID);

                string sDate = DateToCheck.ToString("yyyy-MM-dd");
                object cmdRet = new SqlCommand("select 1 from StockUnits where ID = " + SKUID.ToString() + " and (EffectiveFrom is null or EffectiveFrom <= '" + sDate + "') and (EffectiveTo is null or EffectiveTo >= '" + sDate + "')", conn).ExecuteScalar();

                // "select 1" yields 1 when the unit matches; with no matching row ExecuteScalar
                // returns null, which gives false.
                return (cmdRet != null && cmdRet != DBNull.Value);
            });
        }

        /// <summary>
        /// Compares the sets of price row IDs that apply on two dates for one client; the rows'
        /// contents are not compared. Returns true when both sets are the same size and each ID of
        /// the first date is found on the second. Example: {3, 4} and {4, 3} give true, while {3}
        /// and {3, 4} give false.
        /// </summary>
        public bool DatesHaveSamePricing(int SKUID, int BrandID, Guid ClientID, DateTime FirstDate, DateTime SecondDate)
        {
            ValidateBrand(BrandID);

            // Here the override client replaces ClientID without the PKVendorID check made by the
            // public GetStockUnitPricing.
            if (m_oOverrideClient != null)
            {
                ClientID = m_oOverrideClient.ClientID;
            }

            StockUnitPriceList FirstPrices = GetStockUnitPricing(SKUID, BrandID, false, ClientID, false, FirstDate, true);
            StockUnitPriceList SecondPrices = GetStockUnitPricing(SKUID, BrandID, false, ClientID, false, SecondDate, true);

            bool bRetVal = false;

            if (FirstPrices.Count == SecondPrices.Count)
            {
                bRetVal = true;
                foreach (StockUnitPrice FirstUP in FirstPrices)
                {
                    if (SecondPrices.FindByID(FirstUP.ID) == null)
                    {
                        bRetVal = false;
                        break;
                    }
                }
            }

            return bRetVal;
        }

        /// <summary>
        /// Throws ApplicationException when a whitelist is set and BrandID is not in it; with no
        /// whitelist every brand passes. Brand 0 passes any whitelist set through Initialize, since
        /// Initialize adds it.
        /// </summary>
        private void ValidateBrand(int BrandID)
        {
            if (m_lsAllowedBrandIDs != null)
            {
                if (!m_lsAllowedBrandIDs.Contains(BrandID))
                {
                    throw new ApplicationException("SKU data access tried to access a brand that is not allowed.");
                }
            }
        }

        /// <summary>
        /// Applies the same rule to each brand in turn and throws on the first one not allowed; an
        /// empty sequence passes. With a whitelist set, BrandIDs must not be null, because foreach
        /// over null throws NullReferenceException.
        /// </summary>
        private void ValidateBrands(IEnumerable<int> BrandIDs)
        {
            if (m_lsAllowedBrandIDs != null)
            {
                foreach (int iBrandID in BrandIDs)
                {
                    if (!m_lsAllowedBrandIDs.Contains(iBrandID))
                    {
                        throw new ApplicationException("SKU data access tried to access a brand that is not allowed.");
                    }
                }
            }
        }

        /// <summary>
        /// Creates a new instance over the same database, override client and cached table flags,
        /// restricted to BrandIDs. A null BrandIDs inherits a copy of this instance's whitelist;
        /// when this instance has a whitelist, every given ID must already be in it, so a clone can
        /// narrow the brands but not widen them.
        /// </summary>
        public IStockUnitDataAccess Clone(List<int> BrandIDs)
        {
            if (BrandIDs == null && m_lsAllowedBrandIDs != null)
            {
                // Copying keeps the new instance's whitelist a separate list object; Initialize
                // then adds 0 to that copy.
                BrandIDs = new List<int>(m_lsAllowedBrandIDs);
            }
            ValidateBrands(BrandIDs);
            SKURemoteDataAccessSQL sdaNew = new SKURemoteDataAccessSQL();
            sdaNew.Initialize(m_sCPConnStr, m_oOverrideClient, BrandIDs, m_bCacheHasBrands, m_bCacheHasClientOverrides);
            return sdaNew;
        }

        /// <summary>
        /// Calls the DeleteStockUnit stored procedure inside the transaction supplied by the retry
        /// wrapper.
        /// </summary>
        public void DeleteStockUnit(int StockUnitID)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("DeleteStockUnit", conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@StockUnitID", StockUnitID);
                    command.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Sends the unit IDs to the UnlockStockUnits stored procedure as one comma-separated
        /// string, for example {4, 7, 9} becomes "4,7,9".
        /// </summary>
        public void UnlockStockUnits(IEnumerable<int> StockUnits)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                string cmdString = "UnlockStockUnits";

                StringBuilder StockUnitIDs = new StringBuilder();
                bool bFirst = false;
                foreach (int stockUnitID in StockUnits)
                {
                    if (bFirst)
                    {
                        StockUnitIDs.Append(",");
                    }
                    else
                    {
                        bFirst = true;
                    }
                    StockUnitIDs.Append(stockUnitID.ToString());
                }

                // bFirst is still false only when no ID was written.
                if (!bFirst)
                {
                    // No SKUs
                    // Abort
                    return;
                }

                using (SqlCommand command = new SqlCommand(cmdString, conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@StockUnitIDs", StockUnitIDs.ToString());
                    command.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Passes the comma-separated IDs to the FindChildStockUnits stored procedure and returns
        /// the first column of each result row as an int. The ID string is built once outside the
        /// lambda; an empty sequence sends an empty string.
        /// </summary>
        public IEnumerable<int> FindChildStockUnits(IEnumerable<int> StockUnits)
        {
            string cmdString = "FindChildStockUnits";

            StringBuilder StockUnitIDs = new StringBuilder();
            bool bFirst = false;
            foreach (int stockUnitID in StockUnits)
            {
                if (bFirst)
                {
                    StockUnitIDs.Append(",");
                }
                else
                {
                    bFirst = true;
                }
                StockUnitIDs.Append(stockUnitID.ToString());
            }

            return m_retry.ExecuteWithRetry((conn) =>
            {
                using (SqlCommand command = new SqlCommand(cmdString, conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@StockUnitIDs", StockUnitIDs.ToString());
                    List<int> results = new List<int>();

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            results.Add(Convert.ToInt32(reader[0]));
                        }

                        // The list is returned from inside the using blocks; the reader and
                        // command are disposed as they exit.
                        return results;
                    }
                }
            });
        }

        /// <summary>
        /// Asks the LockStockUnits stored procedure to lock all given units for UserID in one call.
        /// On failure the procedure's output parameters give the blocking unit, the user holding it
        /// and the lock date, which come back through the out parameters; on success they keep -1,
        /// an empty string and DateTime.MinValue. An empty list returns true without calling the
        /// procedure.
        /// </summary>
        public bool LockStockUnits(IEnumerable<int> StockUnits, Guid UserID, out int FailedStockUnit, out string UserName, out DateTime LockDate)
        {
            FailedStockUnit = -1;
            UserName = string.Empty;
            LockDate = DateTime.MinValue;

            // Captured copies stand in for the out parameters, which a lambda cannot use, and are
            // copied back after the retry call.
            int tempFailedStockUnit = FailedStockUnit;
            string tempUserName = UserName;
            DateTime tempLockDate = LockDate;

            bool RetVal = m_retry.ExecuteWithRetry((conn, trans) =>
            {
                bool bSucceeded = false;

                StringBuilder StockUnitIDs = new StringBuilder();
                bool bFirst = false;
                foreach (int stockUnitID in StockUnits)
                {
                    if (bFirst)
                    {
                        StockUnitIDs.Append(",");
                    }
                    else
                    {
                        bFirst = true;
                    }
                    StockUnitIDs.Append(stockUnitID.ToString());
                }

                if (!bFirst)
                {
                    // No SKUs
                    // Can always lock nothing.
                    return true;
                }

                string cmdString = "LockStockUnits";

                //Determine if the CP is using I18N
                bool bI18N = WeltaRia.DetermineI18NStatus.I18NEnabled(m_sCPConnStr);

                using (SqlCommand command = new SqlCommand(cmdString, conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@StockUnitIDs", StockUnitIDs.ToString());
                    command.Parameters.AddWithValue("@UserID", UserID);

                    // Each output parameter needs its direction and type set; the initial values
                    // only fill the slot, and the procedure's values replace them once
                    // ExecuteNonQuery returns.
                    SqlParameter FailedStockUnitParameter = new SqlParameter();
                    FailedStockUnitParameter.ParameterName = "@FailedStockUnitID";
                    FailedStockUnitParameter.Direction = ParameterDirection.Output;
                    FailedStockUnitParameter.DbType = DbType.Int32;
                    FailedStockUnitParameter.Value = -1;
                    command.Parameters.Add(FailedStockUnitParameter);

                    SqlParameter FailedUserIDParameter = new SqlParameter();
                    FailedUserIDParameter.ParameterName = "@FailedUser";
                    FailedUserIDParameter.Direction = ParameterDirection.Output;
                    // When the I18N check for this connection string is true, the user name output
                    // is typed String (nvarchar), otherwise AnsiString (varchar).
                    FailedUserIDParameter.DbType = bI18N ? DbType.String : DbType.AnsiString;
                    FailedUserIDParameter.Value = string.Empty;
                    command.Parameters.Add(FailedUserIDParameter);

                    SqlParameter FailedDateParameter = new SqlParameter();
                    FailedDateParameter.ParameterName = "@FailedDate";
                    FailedDateParameter.Direction = ParameterDirection.Output;
                    FailedDateParameter.DbType = DbType.DateTime;
                    FailedDateParameter.Value = DateTime.Now;
                    command.Parameters.Add(FailedDateParameter);

                    SqlParameter SucceededParameter = new SqlParameter();
                    SucceededParameter.ParameterName = "@Success";
                    SucceededParameter.Direction = ParameterDirection.Output;
                    SucceededParameter.DbType = DbType.Boolean;
                    SucceededParameter.Value = false;
                    command.Parameters.Add(SucceededParameter);

                    command.ExecuteNonQuery();

                    // The failure outputs are read only when @Success comes back false.
                    bSucceeded = Convert.ToBoolean(SucceededParameter.Value);
                    if (!bSucceeded)
                    {
                        tempFailedStockUnit = Convert.ToInt32(FailedStockUnitParameter.Value);
                        tempUserName = FailedUserIDParameter.Value.ToString();
                        tempLockDate = Convert.ToDateTime(FailedDateParameter.Value);
                    }
                }
                return bSucceeded;
            });

            FailedStockUnit = tempFailedStockUnit;
            UserName = tempUserName;
            LockDate = tempLockDate;

            return RetVal;
        }

        /// <summary>
        /// Loads every non-deleted unit with all its stored columns, including the configuration
        /// bytes. There is no StockUnitVersions join here, so Version keeps its default, and
        /// StockUnitStatus is not read.
        /// </summary>
        public List<StockUnit> GetAllStockUnits()
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                List<StockUnit> RetVal = new List<StockUnit>();

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("SELECT * FROM StockUnits");
                cmdString.Append(" WHERE (Deleted = 0 OR Deleted IS NULL)");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            StockUnit oSU = new StockUnit();
                            if (reader["ID"] != DBNull.Value)
                            {
                                // Each column is copied only when it is not NULL; the direct casts
                                // need the column types to match exactly (int, Guid, string,
                                // byte[], DateTime).
                                oSU.SKUID = (int)reader["ID"];
                            }
                            if (reader["MigrationID"] != DBNull.Value)
                            {
                                oSU.MigrationID = (Guid)reader["MigrationID"];
                            }
                            if (reader["SKUNumber"] != DBNull.Value)
                            {
                                oSU.SKUNumber = (string)reader["SKUNumber"];
                            }
                            if (reader["ClientID"] != DBNull.Value)
                            {
                                oSU.ClientID = (Guid)reader["ClientID"];
                            }
                            if (reader["StockUnitLevel"] != DBNull.Value)
                            {
                                oSU.StockUnitLevel = Convert.ToInt32(reader["StockUnitLevel"]);
                            }
                            if (reader["ConfiguratorType"] != DBNull.Value)
                            {
                                oSU.ConfiguratorType = (int)reader["ConfiguratorType"];
                            }
                            if (reader["BrandID"] != DBNull.Value)
                            {
                                oSU.BrandID = (int)reader["BrandID"];
                            }
                            if (reader["Token"] != DBNull.Value)
                            {
                                oSU.Token = (string)reader["Token"];
                            }
                            if (reader["OriginalDescription"] != DBNull.Value)
                            {
                                oSU.OriginalDescription = (string)reader["OriginalDescription"];
                            }
                            if (reader["OverrideDescription"] != DBNull.Value)
                            {
                                oSU.OverrideDescription = (string)reader["OverrideDescription"];
                            }
                            if (reader["UnitConfigurationComp"] != DBNull.Value)
                            {
                                oSU.UnitConfigurationComp = (byte[])reader["UnitConfigurationComp"];
                            }
                            if (reader["UnitConfigHashCode"] != DBNull.Value)
                            {
                                oSU.UnitConfigHashCode = (string)reader["UnitConfigHashCode"];
                            }
                            if (reader["UnitConfigHashCodeCheckDigit"] != DBNull.Value)
                            {
                                oSU.UnitConfigHashCodeCheckDigit = (int)reader["UnitConfigHashCodeCheckDigit"];
                            }
                            if (reader["Notes"] != DBNull.Value)
                            {
                                oSU.Notes = (string)reader["Notes"];
                            }
                            if (reader["ReferenceDrawing"] != DBNull.Value)
                            {
                                oSU.ReferenceDrawing = (string)reader["ReferenceDrawing"];
                            }
                            if (reader["LastModified"] != DBNull.Value)
                            {
                                oSU.LastModified = (DateTime)reader["LastModified"];
                            }
                            if (reader["EffectiveFrom"] != DBNull.Value)
                            {
                                oSU.EffectiveFrom = (DateTime)reader["EffectiveFrom"];
                            }
                            if (reader["EffectiveTo"] != DBNull.Value)
                            {
                                oSU.EffectiveTo = (DateTime)reader["EffectiveTo"];
                            }
                            if (reader["IntegrationID"] != DBNull.Value)
                            {
                                oSU.IntegrationID = (string)reader["IntegrationID"];
                            }

                            RetVal.Add(oSU);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Returns each non-deleted unit with exactly this SKU number, together with its version
        /// columns. With an override child client, an INNER JOIN to StockUnitClientOverrides keeps
        /// only units that have an override row for that client.
        /// </summary>
        public List<StockUnit> GetStockUnitsForSKUNumber(string SKUNumber, Guid? overrideChildClientID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                List<StockUnit> RetVal = new List<StockUnit>();

                bool bHasOverrideChildClientID = overrideChildClientID.HasValue;

                StringBuilder cmdString = new StringBuilder();
                cmdString.AppendLine("SELECT SU.*, SUV.* ");
                cmdString.AppendLine("FROM dbo.StockUnits SU ");
                cmdString.AppendLine("INNER JOIN StockUnitVersions SUV ON SUV.SKUID = SU.ID");
                if (bHasOverrideChildClientID)
                {
                    cmdString.AppendLine("INNER JOIN StockUnitClientOverrides SUCO ON SUCO.SKUID = SU.ID ");
                }
                cmdString.AppendLine("WHERE SU.SKUNumber = @SKUNumber ");
                cmdString.AppendLine("AND (SU.Deleted = 0 OR SU.Deleted IS NULL) ");
                if (bHasOverrideChildClientID)
                {
                    cmdString.AppendLine("AND SUCO.ChildClientID = @OverrideClientID ");
                }

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    // The SKU number is bound as varchar of length 50 rather than letting
                    // AddWithValue infer nvarchar.
                    SqlParameter parameter = new SqlParameter("@SKUNumber", SqlDbType.VarChar, 50);
                    parameter.Value = SKUNumber;
                    command.Parameters.Add(parameter);
                    if (bHasOverrideChildClientID)
                    {
                        command.Parameters.AddWithValue("@OverrideClientID", overrideChildClientID.Value);
                    }
                    else
                    {
                        // @OverrideClientID is supplied in both cases; without an override client
                        // it is NULL and the SQL text does not reference it.
                        command.Parameters.AddWithValue("@OverrideClientID", DBNull.Value);
                    }

                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            StockUnit oSU = new StockUnit();
                            // SELECT SU.*, SUV.* supplies all the columns
                            // FillStockUnitFromDataReader reads, including Version and
                            // StockUnitStatus.
                            FillStockUnitFromDataReader(oSU, reader);

                            RetVal.Add(oSU);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Loads one non-deleted unit by ID, joined with its version row, and fills it with
        /// FillStockUnitFromDataReader; returns null when no row is read.
        /// </summary>
        public StockUnit GetStockUnit(int SKUID, int BrandID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                StockUnit RetVal = null;

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("SELECT * FROM StockUnits");
                cmdString.Append(" INNER JOIN StockUnitVersions ON Stockunits.ID = StockUnitVersions.SKUID");
                cmdString.Append(" WHERE ID = " + SKUID.ToString());
                cmdString.Append(" AND (StockUnits.Deleted = 0 OR StockUnits.Deleted IS NULL)");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            RetVal = new StockUnit();

                            FillStockUnitFromDataReader(RetVal, reader);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Copies the standard StockUnits columns plus Version and StockUnitStatus from the
        /// reader's current row into stockUnit, skipping NULLs so the object's defaults remain. The
        /// reader has to expose every column named here; GetStockUnit and GetStockUnitsForSKUNumber
        /// supply them through SELECT * joins with StockUnitVersions.
        /// </summary>
        public static void FillStockUnitFromDataReader(StockUnit stockUnit, IDataReader reader)
        {
            if (reader["ID"] != DBNull.Value)
            {
                stockUnit.SKUID = (int)reader["ID"];
            }
            if (reader["MigrationID"] != DBNull.Value)
            {
                stockUnit.MigrationID = (Guid)reader["MigrationID"];
            }
            if (reader["SKUNumber"] != DBNull.Value)
            {
                stockUnit.SKUNumber = (string)reader["SKUNumber"];
            }
            if (reader["ClientID"] != DBNull.Value)
            {
                stockUnit.ClientID = (Guid)reader["ClientID"];
            }
            if (reader["StockUnitLevel"] != DBNull.Value)
            {
                stockUnit.StockUnitLevel = Convert.ToInt32(reader["StockUnitLevel"]);
            }
            if (reader["ConfiguratorType"] != DBNull.Value)
            {
                stockUnit.ConfiguratorType = (int)reader["ConfiguratorType"];
            }
            if (reader["BrandID"] != DBNull.Value)
            {
                stockUnit.BrandID = (int)reader["BrandID"];
            }
            if (reader["Token"] != DBNull.Value)
            {
                stockUnit.Token = (string)reader["Token"];
            }
            if (reader["OriginalDescription"] != DBNull.Value)
            {
                stockUnit.OriginalDescription = (string)reader["OriginalDescription"];
            }
            if (reader["OverrideDescription"] != DBNull.Value)
            {
                stockUnit.OverrideDescription = (string)reader["OverrideDescription"];
            }
            if (reader["UnitConfigurationComp"] != DBNull.Value)
            {
                stockUnit.UnitConfigurationComp = (byte[])reader["UnitConfigurationComp"];
            }
            if (reader["UnitConfigHashCode"] != DBNull.Value)
            {
                stockUnit.UnitConfigHashCode = (string)reader["UnitConfigHashCode"];
            }
            if (reader["UnitConfigHashCodeCheckDigit"] != DBNull.Value)
            {
                stockUnit.UnitConfigHashCodeCheckDigit = (int)reader["UnitConfigHashCodeCheckDigit"];
            }
            if (reader["Notes"] != DBNull.Value)
            {
                stockUnit.Notes = (string)reader["Notes"];
            }
            if (reader["ReferenceDrawing"] != DBNull.Value)
            {
                stockUnit.ReferenceDrawing = (string)reader["ReferenceDrawing"];
            }
            if (reader["LastModified"] != DBNull.Value)
            {
                stockUnit.LastModified = (DateTime)reader["LastModified"];
            }
            if (reader["EffectiveFrom"] != DBNull.Value)
            {
                stockUnit.EffectiveFrom = (DateTime)reader["EffectiveFrom"];
            }
            if (reader["EffectiveTo"] != DBNull.Value)
            {
                stockUnit.EffectiveTo = (DateTime)reader["EffectiveTo"];
            }
            if (reader["Version"] != DBNull.Value)
            {
                stockUnit.Version = (int)reader["Version"];
            }
            if (reader["IntegrationID"] != DBNull.Value)
            {
                stockUnit.IntegrationID = (string)reader["IntegrationID"];
            }
            if (reader["StockUnitStatus"] != DBNull.Value)
            {
                // The status is unboxed straight to the enum, so the column's type must be the
                // enum's underlying type.
                stockUnit.Status = (StockUnitStatuses)reader["StockUnitStatus"];
            }
        }

        //Does not load the unit configuration, to speed it up
        public List<StockUnit> GetStockUnits(StockUnitConfiguratorTypes ConfiguratorType, int StockUnitLevel, List<int> BrandIDs, IEnumerable<Guid> ClientIDs)
        {
            // Returns only ID, SKU number and version for non-deleted units of one configurator
            // type and level, optionally narrowed by brand and client lists; a null or empty list
            // adds no filter. Example: BrandIDs {1, 2} adds "AND ([BrandID] IN (1, 2))".
            return m_retry.ExecuteWithRetry((conn) =>
            {           
                List<StockUnit> RetVal = new List<StockUnit>();

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("SELECT [ID], [SKUNumber], Version FROM StockUnits"); //I need to get version for daily update integration
                cmdString.Append(" INNER JOIN StockUnitVersions ON Stockunits.ID = StockUnitVersions.SKUID");
                cmdString.Append(" WHERE (StockUnits.Deleted = 0 OR StockUnits.Deleted IS NULL)");
                cmdString.Append(" AND ([ConfiguratorType] = " + ((int)ConfiguratorType).ToString() + ")");
                cmdString.Append(" AND ([StockUnitLevel] = " + StockUnitLevel.ToString() + ")");
                if (BrandIDs != null && BrandIDs.Count > 0)
                {
                    StringBuilder cmdQuoteString = new StringBuilder();
                    foreach (int iBrandID in BrandIDs)
                    {
                        if (cmdQuoteString.Length > 0)
                        {
                            cmdQuoteString.Append(", ");
                        }

                        cmdQuoteString.Append(iBrandID.ToString());
                    }
                    cmdString.Append(" AND ([BrandID] IN (" + cmdQuoteString.ToString() + "))");
                }
                if (ClientIDs != null && ClientIDs.Count() > 0)
                {
                    StringBuilder cmdQuoteString = new StringBuilder();
                    foreach (Guid iClientID in ClientIDs)
                    {
                        if (cmdQuoteString.Length > 0)
                        {
                            cmdQuoteString.Append(", ");
                        }

                        // Client Guids are written as quoted strings in the IN list.
                        cmdQuoteString.Append("'" + iClientID.ToString() + "'");
                    }
                    cmdString.Append(" AND ([ClientID] IN (" + cmdQuoteString.ToString() + "))");
                }

                StockUnit oSU = null;

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            oSU = new StockUnit();

                            if (reader["ID"] != DBNull.Value)
                            {
                                oSU.SKUID = (int)reader["ID"];
                            }
                            if (reader["SKUNumber"] != DBNull.Value)
                            {
                                oSU.SKUNumber = (string)reader["SKUNumber"];
                            }
                            if (reader["Version"] != DBNull.Value)
                            {
                                oSU.Version = (int)reader["Version"];
                            }

                            RetVal.Add(oSU);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Returns ID, SKU number and brand display name for non-deleted units of one level that
        /// are not hidden in SKU management. The brand filter comes from this instance's whitelist.
        /// A non-empty ClientID limits results to that client and its vendor clients, and
        /// optionally to their child or parent clients through ClientsToClients.
        /// </summary>
        public List<StockUnitIDAndNumber> GetStockUnitIDsSKUNumbers(int SKULevel, int[] BrandIDs, Guid ClientID, bool ParentClientSKUs, bool ChildClientSKUs, string SKUNumber, string LineDescription)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                List<StockUnitIDAndNumber> RetVal = new List<StockUnitIDAndNumber>();

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("SELECT StockUnits.ID, StockUnits.SKUNumber, Brands.DisplayName FROM StockUnits LEFT JOIN Brands ON StockUnits.BrandID = Brands.BrandID WHERE StockUnitLevel = " + SKULevel.ToString() + " ");
                cmdString.Append(" AND (Deleted = 0 OR Deleted IS NULL)");
                cmdString.Append(" AND (HideInSKUManagement IS NULL OR HideInSKUManagement = 0) ");
                if (m_lsAllowedBrandIDs != null && m_lsAllowedBrandIDs.Count > 0)
                {
                    cmdString.Append(" AND StockUnits.BrandID ").Append(SQLHelper.BuildInStatement(m_lsAllowedBrandIDs));
                }
                if (ClientID != Guid.Empty)
                {
                    var clientIDs = new List<Guid>();
                    clientIDs.Add(ClientID);

                    clientIDs.AddRange(MapLocalClientIDsToVendorClientIDs(clientIDs, conn));

                    string strClientList = SQLHelper.BuildInStatement(clientIDs);

                    cmdString.Append(" AND (ClientID " + strClientList);
                    // ChildClientSKUs adds units owned by clients listed as children of these
                    // clients; ParentClientSKUs adds units owned by clients that list these as
                    // children. Both subqueries reuse the same IN list.
                    if (ChildClientSKUs)
                    {
                        cmdString.Append(" OR ClientID IN (SELECT ChildClientID FROM ClientsToClients WHERE ClientID " + strClientList + ")");
                    }
                    if (ParentClientSKUs)
                    {
                        cmdString.Append(" OR ClientID IN (SELECT ClientID FROM ClientsToClients WHERE ChildClientID " + strClientList + ")");
                    }
                    cmdString.Append(")");
                }
                bool bHasSKUNumber = SKUNumber != null && SKUNumber.Length > 0;
                bool bHasLineDescription = LineDescription != null && LineDescription.Length > 0;
                if (bHasSKUNumber)
                {
                    cmdString.Append("AND SKUNumber like @SKUNumberSearch ");
                }
                if (bHasLineDescription)
                {
                    cmdString.Append("AND (OriginalDescription like @LineDescriptionSearch ");
                    cmdString.Append("OR OverrideDescription like @LineDescriptionSearch) ");
                }

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    if (bHasSKUNumber)
                    {
                        // Both searches build their LIKE pattern with
                        // SQLHelper.MakeSQLStatementForWildCardSearch.
                        command.Parameters.AddWithValue("@SKUNumberSearch", SQLHelper.MakeSQLStatementForWildCardSearch(SKUNumber));
                    }
                    if (bHasLineDescription)
                    {
                        command.Parameters.AddWithValue("@LineDescriptionSearch", SQLHelper.MakeSQLStatementForWildCardSearch(LineDescription));
                    }
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            if (reader["ID"] != DBNull.Value && reader["SKUNumber"] != DBNull.Value)
                            {
                                StockUnitIDAndNumber oSIAN = new StockUnitIDAndNumber()
                                {
                                    SKUID = (int)reader["ID"],
                                    SKUNumber = (string)reader["SKUNumber"],
                                    BrandDisplayName = reader["DisplayName"] != DBNull.Value ? reader["DisplayName"].ToString() : string.Empty
                                };
                                RetVal.Add(oSIAN);
                            }
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Inserts a unit and returns its new ID from SCOPE_IDENTITY, or -1 when no numeric ID
        /// comes back. LastModified is taken from the local clock. A null OverrideDescription on
        /// oSU is replaced with an empty string, so the caller's object can change.
        /// </summary>
        public int SaveNewStockUnit(StockUnit oSU)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                object cmdRet = null;

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("INSERT INTO StockUnits (MigrationID,SKUNumber,ClientID,StockUnitLevel,ConfiguratorType,BrandID,Token,OriginalDescription,OverrideDescription,UnitConfigurationComp,UnitConfigHashCode,UnitConfigHashCodeCheckDigit,Notes,ReferenceDrawing,LastModified,EffectiveFrom,EffectiveTo,StockUnitStatus,HideInSKUManagement,HideInSKUConfigurator) VALUES (@pMigrationID,@pSKUNumber,@pClientID,@pStockUnitLevel,@pConfiguratorType,@pBrandID,@pToken,@pOriginalDescription,@pOverrideDescription,@pUnitConfigurationComp,@pUnitConfigHashCode,@pUnitConfigHashCodeCheckDigit,@pNotes,@pReferenceDrawing,@pLastModified,@pEffectiveFrom,@pEffectiveTo,@pStockUnitStatus,@pHideInSKUManagement,@pHideInSKUConfigurator)");
                // SCOPE_IDENTITY returns the identity created by this batch's insert as a numeric
                // value that arrives as decimal, which is why the result is tested for Decimal
                // below.
                cmdString.Append(";SELECT NEWID = SCOPE_IDENTITY()");


                // Parameter names without the @ prefix are accepted by SqlClient and matched to
                // the @p names in the SQL.
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    //Values
                    SqlParameter parameter = new SqlParameter("pMigrationID", oSU.MigrationID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pSKUNumber", oSU.SKUNumber);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pClientID", oSU.ClientID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pStockUnitLevel", oSU.StockUnitLevel);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pConfiguratorType", oSU.ConfiguratorType);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pBrandID", oSU.BrandID);
                    command.Parameters.Add(parameter);

                    // A parameter whose Value is null is treated as not supplied, so a missing
                    // token is sent as DBNull.Value instead.
                    if (oSU.Token != null)
                    {
                        parameter = new SqlParameter("pToken", oSU.Token);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pToken", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    parameter = new SqlParameter("pOriginalDescription", oSU.OriginalDescription);
                    command.Parameters.Add(parameter);
                    if (oSU.OverrideDescription == null)
                    {
                        oSU.OverrideDescription = string.Empty;
                    }
                    // Null, empty or whitespace-only override descriptions are stored as NULL, and
                    // longer text is cut to its first 512 characters. Example: a 600-character
                    // text is stored as 512 characters, while "   " becomes NULL.
                    if (!string.IsNullOrEmpty(oSU.OverrideDescription.Trim()))
                    {
                        int iMax = 512;
                        string sOverrideDescription = oSU.OverrideDescription;
                        if (sOverrideDescription.Length > iMax)
                        {
                            sOverrideDescription = sOverrideDescription.Substring(0, iMax);
                        }

                        parameter = new SqlParameter("pOverrideDescription", sOverrideDescription);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pOverrideDescription", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    if (oSU.UnitConfigurationComp != null)
                    {
                        parameter = new SqlParameter("pUnitConfigurationComp", oSU.UnitConfigurationComp);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pUnitConfigurationComp", DBNull.Value);
                        // A DBNull value leaves the parameter typed as text by default, so it is
                        // set to Image to fit the binary column.
                        parameter.SqlDbType = SqlDbType.Image;
                        command.Parameters.Add(parameter);
                    }

                    if (oSU.UnitConfigHashCode != null)
                    {
                        parameter = new SqlParameter("pUnitConfigHashCode", oSU.UnitConfigHashCode);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pUnitConfigHashCode", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    parameter = new SqlParameter("pUnitConfigHashCodeCheckDigit", oSU.UnitConfigHashCodeCheckDigit);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pNotes", oSU.Notes);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pReferenceDrawing", oSU.ReferenceDrawing);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLastModified", DateTime.Now);
                    command.Parameters.Add(parameter);

                    // DateTime.MinValue stands for no date and is stored as NULL.
                    if (oSU.EffectiveFrom != DateTime.MinValue)
                    {
                        parameter = new SqlParameter("pEffectiveFrom", oSU.EffectiveFrom);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pEffectiveFrom", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    if (oSU.EffectiveTo != DateTime.MinValue)
                    {
                        parameter = new SqlParameter("pEffectiveTo", oSU.EffectiveTo);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pEffectiveTo", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    // The status is sent as a byte, matching the tinyint that GetStockUnitStatus
                    // reads back with a (byte) cast.
                    command.Parameters.AddWithValue("@pStockUnitStatus", (byte)oSU.Status);
                    command.Parameters.AddWithValue("@pHideInSKUManagement", oSU.HideInSKUManagement);
                    command.Parameters.AddWithValue("@pHideInSKUConfigurator", oSU.HideInSKUConfigurator);

                    cmdRet = command.ExecuteScalar();

                    // A result that is not a Decimal, such as DBNull when no identity was
                    // produced, gives -1.
                    if (cmdRet != null)
                    {
                        if (cmdRet is Decimal)
                        {
                            return Convert.ToInt32(cmdRet);
                        }
                        else
                        {
                            return -1;
                        }
                    }
                }
                return -1;
            });
        }

        /// <summary>
        /// Overwrites the editable columns of the unit whose ID is oSU.SKUID and returns that ID
        /// whether or not a row was updated. HideInSKUManagement and HideInSKUConfigurator are not
        /// part of the UPDATE, so they keep their stored values. The same NULL, 512-character and
        /// MinValue rules as SaveNewStockUnit apply.
        /// </summary>
        public int SaveExistingStockUnit(StockUnit oSU)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("Update StockUnits SET MigrationID = @pMigrationID,SKUNumber = @pSKUNumber,ClientID = @pClientID,StockUnitLevel = @pStockUnitLevel,ConfiguratorType = @pConfiguratorType,BrandID = @pBrandID,Token = @pToken,OriginalDescription = @pOriginalDescription,OverrideDescription = @pOverrideDescription,UnitConfigurationComp = @pUnitConfigurationComp,UnitConfigHashCode = @pUnitConfigHashCode,UnitConfigHashCodeCheckDigit = @pUnitConfigHashCodeCheckDigit,Notes = @pNotes,ReferenceDrawing = @pReferenceDrawing,LastModified = @pLastModified,EffectiveFrom = @pEffectiveFrom,EffectiveTo = @pEffectiveTo,StockUnitStatus = @pStockUnitStatus");
                cmdString.Append(" WHERE ID = @pSKUID");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    //Values
                    SqlParameter parameter = new SqlParameter("pMigrationID", oSU.MigrationID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pSKUNumber", oSU.SKUNumber);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pClientID", oSU.ClientID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pStockUnitLevel", oSU.StockUnitLevel);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pConfiguratorType", oSU.ConfiguratorType);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pBrandID", oSU.BrandID);
                    command.Parameters.Add(parameter);

                    if (oSU.Token != null)
                    {
                        parameter = new SqlParameter("pToken", oSU.Token);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pToken", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    parameter = new SqlParameter("pOriginalDescription", oSU.OriginalDescription);
                    command.Parameters.Add(parameter);
                    if (oSU.OverrideDescription == null)
                    {
                        oSU.OverrideDescription = string.Empty;
                    }
                    if (!string.IsNullOrEmpty(oSU.OverrideDescription.Trim()))
                    {
                        int iMax = 512;
                        string sOverrideDescription = oSU.OverrideDescription;
                        if (sOverrideDescription.Length > iMax)
                        {
                            sOverrideDescription = sOverrideDescription.Substring(0, iMax);
                        }

                        parameter = new SqlParameter("pOverrideDescription", sOverrideDescription);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pOverrideDescription", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    if (oSU.UnitConfigurationComp != null)
                    {
                        parameter = new SqlParameter("pUnitConfigurationComp", oSU.UnitConfigurationComp);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pUnitConfigurationComp", DBNull.Value);
                        parameter.SqlDbType = SqlDbType.Image;
                        command.Parameters.Add(parameter);
                    }

                    if (oSU.UnitConfigHashCode != null)
                    {
                        parameter = new SqlParameter("pUnitConfigHashCode", oSU.UnitConfigHashCode);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pUnitConfigHashCode", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    parameter = new SqlParameter("pUnitConfigHashCodeCheckDigit", oSU.UnitConfigHashCodeCheckDigit);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pNotes", oSU.Notes);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pReferenceDrawing", oSU.ReferenceDrawing);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLastModified", DateTime.Now);
                    command.Parameters.Add(parameter);

                    if (oSU.EffectiveFrom != DateTime.MinValue)
                    {
                        parameter = new SqlParameter("pEffectiveFrom", oSU.EffectiveFrom);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pEffectiveFrom", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    if (oSU.EffectiveTo != DateTime.MinValue)
                    {
                        parameter = new SqlParameter("pEffectiveTo", oSU.EffectiveTo);
                        command.Parameters.Add(parameter);
                    }
                    else
                    {
                        parameter = new SqlParameter("pEffectiveTo", DBNull.Value);
                        command.Parameters.Add(parameter);
                    }

                    parameter = new SqlParameter("pSKUID", oSU.SKUID);
                    command.Parameters.Add(parameter);

                    // The status parameter is added after pSKUID; SqlClient binds text-command
                    // parameters by name, so the order does not matter.
                    command.Parameters.AddWithValue("@pStockUnitStatus", (byte)oSU.Status);

                    command.ExecuteNonQuery();
                }
                return oSU.SKUID;
            });
        }

        /// <summary>
        /// Stores one child client's status override through the dbo.SaveStockUnitClientOverride
        /// stored procedure, passing the enum value as given to AddWithValue.
        /// </summary>
        public void SaveStockUnitClientOverride(int SKUID, Guid childClientID, StockUnitStatuses status)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("dbo.SaveStockUnitClientOverride", conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    command.Parameters.AddWithValue("@SKUID", SKUID);
                    command.Parameters.AddWithValue("@ChildClientID", childClientID);
                    command.Parameters.AddWithValue("@StockUnitClientOverrideStatus", status);

                    command.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Updates only the column groups chosen by the three flags, and always sets LastModified
        /// from the server's GetDate(). The parameters added below must match the SET clauses built
        /// here: Token and the three configuration columns go with SaveUnitConfiguration, and each
        /// description with its own flag.
        /// </summary>
        public void SavePKUpdates(StockUnit oSU, bool SaveUnitConfiguration, bool SaveStandardDescription, bool SaveOverrideDescription)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("Update StockUnits SET LastModified=GetDate()");
                if (SaveStandardDescription)
                {
                    cmdString.Append(",OriginalDescription = @pOriginalDescription");
                }
                if (SaveOverrideDescription)
                {
                    cmdString.Append(",OverrideDescription = @pOverrideDescription");
                }
                if (SaveUnitConfiguration)
                {
                    cmdString.Append(",Token= @pToken,UnitConfigurationComp = @pUnitConfigurationComp,UnitConfigHashCode = @pUnitConfigHashCode,UnitConfigHashCodeCheckDigit = @pUnitConfigHashCodeCheckDigit");
                }
                cmdString.Append(" WHERE ID = @pSKUID");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter;
                    //Token and Config
                    if (SaveUnitConfiguration)
                    {
                        if (oSU.Token != null)
                        {
                            parameter = new SqlParameter("pToken", oSU.Token);
                            command.Parameters.Add(parameter);
                        }
                        else
                        {
                            parameter = new SqlParameter("pToken", DBNull.Value);
                            command.Parameters.Add(parameter);
                        }
                    }

                    //Standard Description
                    if (SaveStandardDescription)
                    {
                        // A null standard description is stored as an empty string, not NULL.
                        string sDesc = (oSU.OriginalDescription == null) ? string.Empty : oSU.OriginalDescription;
                        parameter = new SqlParameter("pOriginalDescription", sDesc);
                        command.Parameters.Add(parameter);
                    }

                    //Override Description
                    if (SaveOverrideDescription)
                    {
                        // Same rules as SaveNewStockUnit: a blank override description becomes
                        // NULL and text longer than 512 characters is cut.
                        if (oSU.OverrideDescription == null)
                        {
                            oSU.OverrideDescription = string.Empty;
                        }
                        if (!string.IsNullOrEmpty(oSU.OverrideDescription.Trim()))
                        {
                            int iMax = 512;
                            string sOverrideDescription = oSU.OverrideDescription;
                            if (sOverrideDescription.Length > iMax)
                            {
                                sOverrideDescription = sOverrideDescription.Substring(0, iMax);
                            }

                            parameter = new SqlParameter("pOverrideDescription", sOverrideDescription);
                            command.Parameters.Add(parameter);
                        }
                        else
                        {
                            parameter = new SqlParameter("pOverrideDescription", DBNull.Value);
                            command.Parameters.Add(parameter);
                        }
                    }

                    //Unit Config
                    if (SaveUnitConfiguration)
                    {
                        if (oSU.UnitConfigurationComp != null)
                        {
                            parameter = new SqlParameter("pUnitConfigurationComp", oSU.UnitConfigurationComp);
                            command.Parameters.Add(parameter);
                        }
                        else
                        {
                            parameter = new SqlParameter("pUnitConfigurationComp", DBNull.Value);
                            parameter.SqlDbType = SqlDbType.Image;
                            command.Parameters.Add(parameter);
                        }

                        if (oSU.UnitConfigHashCode != null)
                        {
                            parameter = new SqlParameter("pUnitConfigHashCode", oSU.UnitConfigHashCode);
                            command.Parameters.Add(parameter);
                        }
                        else
                        {
                            parameter = new SqlParameter("pUnitConfigHashCode", DBNull.Value);
                            command.Parameters.Add(parameter);
                        }

                        parameter = new SqlParameter("pUnitConfigHashCodeCheckDigit", oSU.UnitConfigHashCodeCheckDigit);
                        command.Parameters.Add(parameter);
                    }

                    parameter = new SqlParameter("pSKUID", oSU.SKUID);
                    command.Parameters.Add(parameter);

                    command.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Returns the non-deleted hash rows of a unit as method, code and checksum. GetString and
        /// GetInt32 need HashCode to be non-NULL text and Checksum an int, while HashingMethod goes
        /// through Convert.ToInt32 before the enum cast.
        /// </summary>
        public StockUnitHashCodeList GetHashCodes(int SKUID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                string cmdString = "select HashingMethod, HashCode, Checksum from StockUnitHashes where (Deleted is null or Deleted = 0) and SKUID = " + SKUID.ToString();

                StockUnitHashCodeList lSUHCs = new StockUnitHashCodeList(2);

                using (SqlCommand command = new SqlCommand(cmdString, conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            StockUnitHashCode oSUHC = new StockUnitHashCode()
                            {
                                HashMethod = (StockUnitHashMethods)Convert.ToInt32(reader[0]),
                                HashCode = reader.GetString(1),
                                Checksum = reader.GetInt32(2)
                            };

                            lSUHCs.Add(oSUHC);
                        }
                    }
                }

                return lSUHCs;
            });
        }

        /// <summary>
        /// Makes the unit's active hash rows match HashCodes by position, reusing existing row IDs.
        /// With N existing rows and M codes, the first min(N, M) rows are updated, rows from
        /// position M on are marked deleted when N is larger, and codes past N are inserted.
        /// Example: existing IDs [7, 8, 9] and one code mark 8 and 9 deleted and update 7.
        /// Positions follow the order the ID query returns.
        /// </summary>
        public void SaveHashCodes(int SKUID, StockUnitHashCodeList HashCodes)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                string cmdString = "select ID from StockUnitHashes where (Deleted is null or Deleted = 0) and SKUID = " + SKUID.ToString();
                List<int> listIDs = new List<int>(4);

                using (SqlCommand command = new SqlCommand(cmdString, conn, trans))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            listIDs.Add(reader.GetInt32(0));
                        }
                    }
                    // The rows to retire start at index HashCodes.Count, the first stored ID with
                    // no code to hold.
                    if (listIDs.Count > HashCodes.Count)
                    {
                        StringBuilder updateCmd = new StringBuilder("update StockUnitHashes set Deleted = 1, LastModified = GetDate() where ID in (");
                        int pos = HashCodes.Count;
                        updateCmd.Append(listIDs[pos].ToString());
                        for (int j = pos + 1; j < listIDs.Count; j++)
                        {
                            updateCmd.Append(",");
                            updateCmd.Append(listIDs[j].ToString());
                        }
                        updateCmd.Append(")");
                        new SqlCommand(updateCmd.ToString(), conn, trans).ExecuteNonQuery();
                    }
                    // One command object is reused: its parameters are cleared and its text
                    // switched between UPDATE and INSERT for each code.
                    for (int i = 0; i < HashCodes.Count; i++)
                    {
                        command.Parameters.Clear();
                        StockUnitHashCode HashCode = HashCodes[i];
                        if (i < listIDs.Count)
                        {
                            cmdString = "update StockUnitHashes set HashingMethod = @pHashingMethod, HashCode = @pHashCode, Checksum = @pChecksum, LastModified = GetDate() where ID = @pID";
                            command.Parameters.AddWithValue("pID", listIDs[i]);
                        }
                        else
                        {
                            cmdString = "insert into StockUnitHashes (SKUID, HashingMethod, HashCode, Checksum, LastModified) values (@pSKUID, @pHashingMethod, @pHashCode, @pChecksum, GetDate())";
                            command.Parameters.AddWithValue("pSKUID", SKUID);
                        }
                        command.CommandText = cmdString;
                        // The hash method is stored as a byte.
                        command.Parameters.AddWithValue("pHashingMethod", (Byte)HashCode.HashMethod);
                        command.Parameters.AddWithValue("pHashCode", HashCode.HashCode);
                        command.Parameters.AddWithValue("pChecksum", HashCode.Checksum);
                        command.ExecuteNonQuery();
                    }
                }
            });
        }

        /// <summary>
        /// Loads every non-deleted price row of the unit regardless of client and date, together
        /// with their mod actions.
        /// </summary>
        public StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID)
        {
            return GetStockUnitPricing(SKUID, BrandID, true, Guid.Empty, true, DateTime.MinValue, false);
        }

        /// <summary>
        /// Saves a unit's price list in one transaction. Rows with a negative ID are inserted and
        /// receive their new ID, dirty rows are updated and clean rows are kept; every other active
        /// price row of LineSKUID is then marked deleted, along with the mod actions of the unit's
        /// deleted price rows. Finally each price's mod actions are saved, and true is returned
        /// when no exception was thrown.
        /// </summary>
        public bool SaveStockUnitPricing(StockUnitPriceList lSUPs, int LineSKUID)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                // SUPIDs gathers every price ID that stays active, for the NOT IN list further
                // down.
                List<int> SUPIDs = new List<int>();
                foreach (StockUnitPrice oSUP in lSUPs)
                {
                    // A negative ID marks a price row that is not in the database yet.
                    if (oSUP.ID < 0)
                    {
                        //Insert
                        StringBuilder cmdString = new StringBuilder();
                        cmdString.Append("INSERT INTO StockUnitPricing (SKUID,ChildClientID,EffectiveFrom,EffectiveTo,OverrideDealerPrice,LastModified) VALUES (@pSKUID,@pChildClientID,@pEffectiveFrom,@pEffectiveTo,@pOverrideDealerPrice,GetDate())");
                        cmdString.Append(";SELECT NEWID = SCOPE_IDENTITY()");
                        using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                        {
                            SqlParameter parameter = new SqlParameter("pSKUID", LineSKUID);
                            command.Parameters.Add(parameter);

                            // The empty Guid means no particular client and is stored as NULL; a
                            // MinValue date means no bound and is stored as NULL as well.
                            if (oSUP.ChildClientID == Guid.Empty)
                            {
                                parameter = new SqlParameter("pChildClientID", DBNull.Value);
                                command.Parameters.Add(parameter);
                            }
                            else
                            {
                                parameter = new SqlParameter("pChildClientID", oSUP.ChildClientID);
                                command.Parameters.Add(parameter);
                            }
                            if (oSUP.EffectiveFrom > DateTime.MinValue)
                            {
                                parameter = new SqlParameter("pEffectiveFrom", oSUP.EffectiveFrom);
                                command.Parameters.Add(parameter);
                            }
                            else
                            {
                                parameter = new SqlParameter("pEffectiveFrom", DBNull.Value);
                                command.Parameters.Add(parameter);
                            }
                            if (oSUP.EffectiveTo > DateTime.MinValue)
                            {
                                parameter = new SqlParameter("pEffectiveTo", oSUP.EffectiveTo);
                                command.Parameters.Add(parameter);
                            }
                            else
                            {
                                parameter = new SqlParameter("pEffectiveTo", DBNull.Value);
                                command.Parameters.Add(parameter);
                            }

                            parameter = new SqlParameter("pOverrideDealerPrice", oSUP.OverrideDealerPrice);
                            command.Parameters.Add(parameter);

                            object cmdRet = command.ExecuteScalar();
                            if (cmdRet != null)
                            {
                                // The new ID is written back into the object so its mod actions,
                                // saved at the end, point at this row.
                                oSUP.ID = Convert.ToInt32(cmdRet);
                                SUPIDs.Add(oSUP.ID);
                            }
                        }
                    }
                    else
                    {
                        if (!oSUP.Dirty)
                        {
                            SUPIDs.Add(oSUP.ID);
                        }
                        else
                        {
                            //Update
                            StringBuilder cmdString = new StringBuilder();
                            // The update also sets SKUID to LineSKUID, so a price row taken from
                            // another unit moves to this one.
                            cmdString.Append("Update StockUnitPricing SET SKUID = @pSKUID,ChildClientID = @pChildClientID,EffectiveFrom = @pEffectiveFrom,EffectiveTo = @pEffectiveTo,OverrideDealerPrice = @pOverrideDealerPrice,LastModified = GetDate()");
                            cmdString.Append(" WHERE ID = @pID");
                            using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                            {
                                SqlParameter parameter = new SqlParameter("pSKUID", LineSKUID);
                                command.Parameters.Add(parameter);

                                if (oSUP.ChildClientID == Guid.Empty)
                                {
                                    parameter = new SqlParameter("pChildClientID", DBNull.Value);
                                    command.Parameters.Add(parameter);
                                }
                                else
                                {
                                    parameter = new SqlParameter("pChildClientID", oSUP.ChildClientID);
                                    command.Parameters.Add(parameter);
                                }
                                if (oSUP.EffectiveFrom > DateTime.MinValue)
                                {
                                    parameter = new SqlParameter("pEffectiveFrom", oSUP.EffectiveFrom);
                                    command.Parameters.Add(parameter);
                                }
                                else
                                {
                                    parameter = new SqlParameter("pEffectiveFrom", DBNull.Value);
                                    command.Parameters.Add(parameter);
                                }
                                if (oSUP.EffectiveTo > DateTime.MinValue)
                                {
                                    parameter = new SqlParameter("pEffectiveTo", oSUP.EffectiveTo);
                                    command.Parameters.Add(parameter);
                                }
                                else
                                {
                                    parameter = new SqlParameter("pEffectiveTo", DBNull.Value);
                                    command.Parameters.Add(parameter);
                                }

                                parameter = new SqlParameter("pOverrideDealerPrice", oSUP.OverrideDealerPrice);
                                command.Parameters.Add(parameter);

                                parameter = new SqlParameter("pID", oSUP.ID);
                                command.Parameters.Add(parameter);

                                command.ExecuteNonQuery();
                                SUPIDs.Add(oSUP.ID);
                            }
                        }
                    }
                }

                //Delete Rest
                StringBuilder sIDs = new StringBuilder();
                string strIDs = "";
                foreach (int iSUPID in SUPIDs)
                {
                    if (strIDs.Length > 0)
                    {
                        strIDs += ",";
                    }
                    strIDs += iSUPID.ToString();
                }
                sIDs.Append("UPDATE StockUnitPricing");
                sIDs.Append(" SET Deleted = 1, LastModified = GetDate()");
                // With no IDs to keep, every active price row of the unit is marked deleted.
                // Example: kept IDs 3 and 5 give "ID NOT IN (3,5)".
                if (strIDs.Length > 0)
                {
                    sIDs.Append(" WHERE SKUID = @pSKUID AND ID NOT IN (" + strIDs + ")");
                }
                else
                {
                    sIDs.Append(" WHERE SKUID = @pSKUID");
                }
                sIDs.Append(" AND (Deleted IS NULL OR Deleted = 0)");
                using (SqlCommand command = new SqlCommand(sIDs.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pSKUID", LineSKUID);
                    command.Parameters.Add(parameter);
                    command.ExecuteNonQuery();

                    // This runs after the price rows are marked, so it also reaches the actions of
                    // rows deleted just above; it reuses the same command and its @pSKUID
                    // parameter.
                    sIDs = new StringBuilder();
                    sIDs.Append("UPDATE StockUnitPriceModActions");
                    sIDs.Append(" SET Deleted = 1, LastModified = GetDate()");
                    sIDs.Append(" WHERE (Deleted IS NULL OR Deleted = 0)");
                    sIDs.Append(" AND StockUnitPricingID IN (");
                    sIDs.Append("SELECT sup.ID FROM StockUnitPricing sup");
                    sIDs.Append(" WHERE sup.SKUID = @pSKUID");
                    sIDs.Append(" AND sup.Deleted = 1");
                    sIDs.Append(")");
                    command.CommandText = sIDs.ToString();
                    command.ExecuteNonQuery();
                }

                //Save PMAs now
                foreach (StockUnitPrice oSUP in lSUPs)
                {
                    // Mod actions are saved last because inserted prices only get their IDs in the
                    // first loop.
                    SaveStockUnitPMAs(oSUP.PriceModActions, LineSKUID, oSUP.ID, conn, trans);
                }

                return true;
            });
        }

        /// <summary>
        /// Saves one price row's mod actions on the caller's connection and transaction: negative
        /// IDs are inserted and get their new ID, dirty ones are updated, clean ones kept, and
        /// every other active action of that price row is then marked deleted. An empty list marks
        /// all of the price row's active actions deleted.
        /// </summary>
        private void SaveStockUnitPMAs(StockUnitPriceModActionList lPMAs, int LineSKUID, int StockUnitPricingID, SqlConnection conn, SqlTransaction trans)
        {
            List<int> PMAIDs = new List<int>();
            foreach (StockUnitPriceModAction oPMA in lPMAs)
            {
                bool IsNew = (oPMA.ID < 0);
                if (!IsNew && !oPMA.Dirty)
                {
                    PMAIDs.Add(oPMA.ID);
                }
                else
                {
                    SqlCommand command;
                    if (IsNew)
                    {
                        //Insert
                        StringBuilder cmdString = new StringBuilder();
                        cmdString.Append("INSERT INTO StockUnitPriceModActions (StockUnitPricingID,SKUID,LastModified,ModName,ModOrder,Action,ActionAmount) VALUES (@pStockUnitPricingID,@pSKUID,GetDate(),@pModName,@pModOrder,@pAction,@pActionAmount)");
                        cmdString.Append(";SELECT NEWID = SCOPE_IDENTITY()");
                        command = new SqlCommand(cmdString.ToString(), conn, trans);
                        command.Parameters.AddWithValue("pStockUnitPricingID", StockUnitPricingID);
                        command.Parameters.AddWithValue("pSKUID", LineSKUID);
                    }
                    else
                    {
                        //Update
                        StringBuilder cmdString = new StringBuilder();
                        cmdString.Append("Update StockUnitPriceModActions SET LastModified = GetDate(), ModName = @pModName, ModOrder = @pModOrder, Action = @pAction, ActionAmount = @pActionAmount");
                        cmdString.Append(" WHERE ID = @pID");
                        command = new SqlCommand(cmdString.ToString(), conn, trans);
                        command.Parameters.AddWithValue("pID", oPMA.ID);
                    }
                    command.Parameters.AddWithValue("pModName", oPMA.ModName);
                    command.Parameters.AddWithValue("pModOrder", oPMA.ModOrder);
                    command.Parameters.AddWithValue("pAction", (int)oPMA.Action);
                    command.Parameters.AddWithValue("pActionAmount", oPMA.ActionAmount);
                    if (IsNew)
                    {
                        object cmdRet = command.ExecuteScalar();
                        if (cmdRet != null)
                        {
                            oPMA.ID = Convert.ToInt32(cmdRet);
                        }
                    }
                    else
                    {
                        command.ExecuteNonQuery();
                    }
                    PMAIDs.Add(oPMA.ID);
                }
            }

            StringBuilder strIDs = new StringBuilder();
            string sIDs = "";
            foreach (int iPMAID in PMAIDs)
            {
                if (sIDs.Length > 0)
                {
                    sIDs += ",";
                }
                sIDs += iPMAID.ToString();
            }
            strIDs.Append("UPDATE StockUnitPriceModActions");
            strIDs.Append(" SET Deleted = 1, LastModified = GetDate()");
            strIDs.Append(" WHERE StockUnitPricingID = @pStockUnitPricingID");
            strIDs.Append(" AND (Deleted IS NULL OR Deleted = 0)");
            // Example: kept IDs 11 and 12 give "AND ID NOT IN (11,12)".
            if (sIDs.Length > 0)
            {
                strIDs.Append(" AND ID NOT IN (" + sIDs + ")");
            }
            SqlCommand commander = new SqlCommand(strIDs.ToString(), conn, trans);
            commander.Parameters.AddWithValue("pStockUnitPricingID", StockUnitPricingID);
            commander.ExecuteNonQuery();
        }

        /// <summary>
        /// Links a child unit to a parent at a line number and returns the new link ID, or -1 when
        /// SCOPE_IDENTITY does not come back as a decimal.
        /// </summary>
        public int SaveNewStockUnitToStockUnitRelationship(int ParentSKUID, int ChildSKUID, int LineNumber)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                object cmdRet = null;
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("INSERT INTO StockUnitsToStockUnits (ParentSKUID,ChildSKUID,LineNumber,LastModified) VALUES (@pParentSKUID,@pChildSKUID,@pLineNumber,@pLastModified)");
                cmdString.Append(";SELECT NEWID = SCOPE_IDENTITY()");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pParentSKUID", ParentSKUID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pChildSKUID", ChildSKUID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLineNumber", LineNumber);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLastModified", DateTime.Now);
                    command.Parameters.Add(parameter);

                    cmdRet = command.ExecuteScalar();

                    if (cmdRet != null)
                    {
                        if (cmdRet is Decimal)
                        {
                            return Convert.ToInt32(cmdRet);
                        }
                        else
                        {
                            return -1;
                        }
                    }
                }
                return -1;
            });
        }

        /// <summary>
        /// Marks the matching parent-child link rows deleted and returns true when at least one row
        /// changed, including rows that were already marked.
        /// </summary>
        public bool DeleteStockUnitToStockUnitRelationship(int ParentSKUID, int ChildSKUID)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                int Changes = 1;
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("UPDATE StockUnitsToStockUnits SET Deleted = 1,LastModified = @pLastModified WHERE ParentSKUID = @pParentSKUID AND ChildSKUID = @pChildSKUID");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pParentSKUID", ParentSKUID);
                    command.Parameters.Add(parameter);
                    parameter = new SqlParameter("pChildSKUID", ChildSKUID);
                    command.Parameters.Add(parameter);
                    parameter = new SqlParameter("pLastModified", DateTime.Now);
                    command.Parameters.Add(parameter);

                    Changes = command.ExecuteNonQuery();
                }
                return (Changes > 0);
            });
        }

        /// <summary>
        /// Loads full child units under a parent through StockUnitsToStockUnits, with each link's
        /// LineNumber and each unit's Version, leaving out deleted units and links. Unlike
        /// FillStockUnitFromDataReader this copies LineNumber and does not read StockUnitStatus.
        /// </summary>
        public List<StockUnit> GetAssociatedLIStockUnitsForLIMUnit(int ParentSKU)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                List<StockUnit> RetVal = new List<StockUnit>();

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("SELECT StockUnits.*,StockUnitsToStockUnits.LineNumber,StockUnitVersions.Version");
                cmdString.Append(" FROM StockUnitsToStockUnits INNER JOIN StockUnits ON StockUnitsToStockUnits.ChildSKUID = StockUnits.ID");
                cmdString.Append(" INNER JOIN StockUnitVersions ON Stockunits.ID = StockUnitVersions.SKUID");
                cmdString.Append(" WHERE StockUnitsToStockUnits.ParentSKUID = " + ParentSKU.ToString());
                cmdString.Append(" AND (StockUnits.Deleted = 0 OR StockUnits.Deleted IS NULL)");
                cmdString.Append(" AND (StockUnitsToStockUnits.Deleted = 0 OR StockUnitsToStockUnits.Deleted IS NULL)");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            StockUnit oSU = new StockUnit();
                            if (reader["ID"] != DBNull.Value)
                            {
                                oSU.SKUID = (int)reader["ID"];
                            }
                            if (reader["MigrationID"] != DBNull.Value)
                            {
                                oSU.MigrationID = (Guid)reader["MigrationID"];
                            }
                            if (reader["SKUNumber"] != DBNull.Value)
                            {
                                oSU.SKUNumber = (string)reader["SKUNumber"];
                            }
                            if (reader["ClientID"] != DBNull.Value)
                            {
                                oSU.ClientID = (Guid)reader["ClientID"];
                            }
                            if (reader["StockUnitLevel"] != DBNull.Value)
                            {
                                oSU.StockUnitLevel = Convert.ToInt32(reader["StockUnitLevel"]);
                            }
                            if (reader["ConfiguratorType"] != DBNull.Value)
                            {
                                oSU.ConfiguratorType = (int)reader["ConfiguratorType"];
                            }
                            if (reader["BrandID"] != DBNull.Value)
                            {
                                oSU.BrandID = (int)reader["BrandID"];
                            }
                            if (reader["Token"] != DBNull.Value)
                            {
                                oSU.Token = (string)reader["Token"];
                            }
                            if (reader["OriginalDescription"] != DBNull.Value)
                            {
                                oSU.OriginalDescription = (string)reader["OriginalDescription"];
                            }
                            if (reader["OverrideDescription"] != DBNull.Value)
                            {
                                oSU.OverrideDescription = (string)reader["OverrideDescription"];
                            }
                            if (reader["UnitConfigurationComp"] != DBNull.Value)
                            {
                                oSU.UnitConfigurationComp = (byte[])reader["UnitConfigurationComp"];
                            }
                            if (reader["UnitConfigHashCode"] != DBNull.Value)
                            {
                                oSU.UnitConfigHashCode = (string)reader["UnitConfigHashCode"];
                            }
                            if (reader["UnitConfigHashCodeCheckDigit"] != DBNull.Value)
                            {
                                oSU.UnitConfigHashCodeCheckDigit = (int)reader["UnitConfigHashCodeCheckDigit"];
                            }
                            if (reader["Notes"] != DBNull.Value)
                            {
                                oSU.Notes = (string)reader["Notes"];
                            }
                            if (reader["ReferenceDrawing"] != DBNull.Value)
                            {
                                oSU.ReferenceDrawing = (string)reader["ReferenceDrawing"];
                            }
                            if (reader["LastModified"] != DBNull.Value)
                            {
                                oSU.LastModified = (DateTime)reader["LastModified"];
                            }
                            if (reader["EffectiveFrom"] != DBNull.Value)
                            {
                                oSU.EffectiveFrom = (DateTime)reader["EffectiveFrom"];
                            }
                            if (reader["EffectiveTo"] != DBNull.Value)
                            {
                                oSU.EffectiveTo = (DateTime)reader["EffectiveTo"];
                            }
                            if (reader["LineNumber"] != DBNull.Value)
                            {
                                oSU.LineNumber = (int)reader["LineNumber"];
                            }
                            if (reader["Version"] != DBNull.Value)
                            {
                                oSU.Version = (int)reader["Version"];
                            }
                            if (reader["IntegrationID"] != DBNull.Value)
                            {
                                oSU.IntegrationID = (string)reader["IntegrationID"];
                            }

                            RetVal.Add(oSU);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Returns a unit's price modifiers as name-value pairs in ModOrder order, each marked
        /// visible. OriginalValue is turned into text with ToString, so a NULL value becomes an
        /// empty string.
        /// </summary>
        public clsNameValueVisibleList GetPricingModifiers(int SKUID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                clsNameValueVisibleList RetVal = new clsNameValueVisibleList();

                using (SqlCommand command = new SqlCommand("select ModName, OriginalValue from StockUnitPriceMods where SKUID = " + SKUID.ToString() + " order by ModOrder", conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            string name = (string)reader["ModName"];
                            string sValue = reader["OriginalValue"].ToString();
                            RetVal.Add(new clsNameValueVisible(name, sValue, true));
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Runs the private overload inside a transaction from the retry wrapper.
        /// </summary>
        public void SavePricingModifiers(int SKUID, clsNameValueVisibleList Mods)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                SavePricingModifiers(SKUID, Mods, conn, trans);
            });
        }

        /// <summary>
        /// Rewrites a unit's StockUnitPriceMods rows to match Mods by position through a DataSet
        /// and SqlDataAdapter. Stored rows, ordered by ModOrder, are overwritten in turn, new rows
        /// are added for extra mods and rows past the mod count are deleted; ModOrder is reset to
        /// the list position. Example: three stored rows and two mods update rows 0 and 1 and
        /// delete row 2, while four mods update three rows and add one.
        /// </summary>
        private void SavePricingModifiers(int SKUID, clsNameValueVisibleList Mods, SqlConnection oConn, SqlTransaction transaction)
        {
            // New IDs are the table-wide max(ID) + 1 counting upward, or 1 when the table is
            // empty; the ID column is filled by this code, not by the database.
            object cmdRet = new SqlCommand("select max(ID) from StockUnitPriceMods", oConn, transaction).ExecuteScalar();
            int iNextId = 1;
            if ((cmdRet != null) && (cmdRet != DBNull.Value))
            {
                iNextId = Convert.ToInt32(cmdRet) + 1;
            }

            using (SqlCommand command = new SqlCommand(string.Format("SELECT * FROM StockUnitPriceMods WHERE SKUID = {0} ORDER BY ModOrder", SKUID.ToString()), oConn, transaction))
            {
                // Creating the SqlCommandBuilder attaches it to the adapter, so Update below can
                // generate INSERT, UPDATE and DELETE commands from the SELECT; the builder object
                // needs no variable.
                SqlDataAdapter sqlDataAdapter = new SqlDataAdapter(command);
                new SqlCommandBuilder(sqlDataAdapter);

                DataSet dataSet = new DataSet("StockUnitPriceMods");
                sqlDataAdapter.Fill(dataSet);

                DataTable table = dataSet.Tables[0];

                for (int j = 0; j < Mods.Count; j++)
                {
                    clsNameValueVisible clsNameValueVisible = Mods[j];

                    if (j >= table.Rows.Count)
                    {
                        DataRow dataRow = table.NewRow();
                        dataRow["ID"] = iNextId++;
                        dataRow["SKUID"] = SKUID;
                        dataRow["ModOrder"] = j;
                        dataRow["ModName"] = clsNameValueVisible.Name;
                        // ValueD is stored in OriginalValue, which GetPricingModifiers reads back
                        // as text.
                        dataRow["OriginalValue"] = clsNameValueVisible.ValueD;
                        table.Rows.Add(dataRow);
                    }
                    else
                    {
                        DataRow dataRow = table.Rows[j];
                        dataRow["ModOrder"] = j;
                        dataRow["ModName"] = clsNameValueVisible.Name;
                        dataRow["OriginalValue"] = clsNameValueVisible.ValueD;
                    }
                }
                // Delete only marks the rows; the adapter's Update sends the DELETE statements
                // together with the updates and inserts.
                for (int j = Mods.Count; j < table.Rows.Count; j++)
                {
                    //delete any extra mods
                    table.Rows[j].Delete();
                }

                sqlDataAdapter.Update(dataSet);
            }
        }

        /// <summary>
        /// Sets each child unit's original description from LineDescriptions by position: index i
        /// goes to the child at line number i + 1. Gaps in line numbers give -1 slots, which are
        /// skipped, and entries past the shorter of the two lists are ignored.
        /// </summary>
        public void UpdateLineOriginalDescriptions(int ParentSKUID, List<string> LineDescriptions)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                // A row changes only when its text differs, so LastModified moves only for real
                // changes; a stored NULL description does not satisfy <> and is left as it is.
                string cmdString = "update StockUnits set LastModified = GetDate(), OriginalDescription = @pOriginalDescription where ID = @pSKUID and OriginalDescription <> @pOriginalDescription";

                List<int> childSKUIDs = GetChildSKUIDs(ParentSKUID, conn, trans);

                using (SqlCommand command = new SqlCommand(cmdString, conn, trans))
                {
                    for (int i = 0; i < childSKUIDs.Count && i < LineDescriptions.Count; i++)
                    {
                        if (childSKUIDs[i] > 0)
                        {
                            command.Parameters.Clear();
                            command.Parameters.AddWithValue("pSKUID", childSKUIDs[i]);
                            command.Parameters.AddWithValue("pOriginalDescription", LineDescriptions[i]);
                            command.ExecuteNonQuery();
                        }
                    }
                }
            });
        }

        /// <summary>
        /// Saves each child unit's price modifier list by line position, using the same child
        /// mapping, in one transaction shared with every SavePricingModifiers call.
        /// </summary>
        public void UpdateLinePriceMods(int ParentSKUID, List<clsNameValueVisibleList> LineModLists)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                List<int> ChildSKUIDs = GetChildSKUIDs(ParentSKUID, conn, trans);

                for (int i = 0; i < ChildSKUIDs.Count && i < LineModLists.Count; i++)
                {
                    if (ChildSKUIDs[i] > 0)
                    {
                        SavePricingModifiers(ChildSKUIDs[i], LineModLists[i], conn, trans);
                    }
                }
            });
        }

        private List<int> GetChildSKUIDs(int ParentSKUID, SqlConnection conn, SqlTransaction trans)
        {
            List<int> ChildSKUIDs = new List<int>();
            SqlCommand command = new SqlCommand("select ChildSKUID, LineNumber from StockUnitsToStockUnits where (Deleted is null or Deleted = 0) and ParentSKUID = " + ParentSKUID.ToString() + " order by LineNumber", conn, trans);
            SqlDataReader reader = command.ExecuteReader();
            while (reader.Read())
            {
                int sku = reader.GetInt32(0);
                // i is the zero-based slot for this line number and j the next free slot; -1 is
                // appended until they meet.
                for (int i = reader.GetInt32(1) - 1, j = ChildSKUIDs.Count; j < i; j++)
                {
                    ChildSKUIDs.Add(-1);
                }
                ChildSKUIDs.Add(sku);
            }
            // The reader is closed here so the same connection and transaction can run the next
            // command.
            reader.Close();
            return ChildSKUIDs;
        }

        /// <summary>
        /// Returns the non-deleted direct child clients of ParentClientID with name, ID and
        /// IntegrationID; a NULL name or IntegrationID becomes an empty string.
        /// </summary>
        public ClientSearchInformationList GetChildClientIDsNamesIIDs(Guid ParentClientID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                ClientSearchInformationList RetVal = new ClientSearchInformationList();

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("SELECT Clients.ClientName,Clients.ClientID,Clients.IntegrationID ");
                cmdString.Append("FROM ClientsToClients ");
                cmdString.Append("INNER JOIN Clients ON ClientsToClients.ChildClientID = Clients.ClientID ");
                cmdString.Append("WHERE (ClientsToClients.Deleted IS NULL OR ClientsToClients.Deleted = 0) AND ClientsToClients.ClientID = '" + ParentClientID.ToString() + "'");

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ClientSearchInformation oClientInfo = new ClientSearchInformation();
                            oClientInfo.ClientID = (Guid)reader["ClientID"];
                            if (reader["IntegrationID"] != DBNull.Value)
                            {
                                oClientInfo.IntegrationID = (string)reader["IntegrationID"];
                            }
                            else
                            {
                                oClientInfo.IntegrationID = "";
                            }

                            if (reader["ClientName"] != DBNull.Value)
                            {
                                oClientInfo.ClientName = (string)reader["ClientName"];
                            }
                            else
                            {
                                oClientInfo.ClientName = "";
                            }
                            RetVal.Add(oClientInfo);
                        }
                    }
                }

                return RetVal;
            });
        }

        /// <summary>
        /// Locks one unit for a user with a conditional update that succeeds when the unit is
        /// unlocked or already locked by the same user, which refreshes LockDate. Returns true only
        /// when exactly one row changed, so a unit locked by another user or a missing ID gives
        /// false.
        /// </summary>
        public bool LockStockUnit(int SKUID, Guid UserIDToLockWith)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                int Changes = 0;
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("Update StockUnits SET LockID = @pLockID,LockDate = @pLockDate");
                cmdString.Append(" WHERE ID = @pSKUID");
                cmdString.Append(" AND (LockID IS NULL OR LockID = @pLockID)");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pLockID", UserIDToLockWith);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLockDate", DateTime.Now);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pSKUID", SKUID);
                    command.Parameters.Add(parameter);

                    Changes = command.ExecuteNonQuery();
                }//Using
                return (Changes == 1);
            });
        }

        /// <summary>
        /// Clears the lock whoever holds it; returns false only when no single unit row with this
        /// ID was updated.
        /// </summary>
        public bool UnLockStockUnit(int SKUID)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                int Changes = 0;
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("Update StockUnits SET LockID = NULL,LockDate = NULL");
                cmdString.Append(" WHERE ID = @pSKUID");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pSKUID", SKUID);
                    command.Parameters.Add(parameter);

                    Changes = command.ExecuteNonQuery();
                }//Using
                return (Changes == 1);
            });
        }

        /// <summary>
        /// Marks every link in which the unit is parent or child as deleted; true when any row
        /// changed.
        /// </summary>
        public bool DeleteAllAssociatedSKUtoSKUs(int SKUID)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                int Changes = 0;
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("UPDATE StockUnitsToStockUnits SET Deleted = 1,LastModified = @pLastModified WHERE ParentSKUID = @pSKUID OR ChildSKUID = @pSKUID");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pSKUID", SKUID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLastModified", DateTime.Now);
                    command.Parameters.Add(parameter);

                    Changes = command.ExecuteNonQuery();
                }//Using
                return (Changes > 0);
            });
        }

        /// <summary>
        /// Marks the unit and its version rows deleted in one batch; the result is true when the
        /// batch reports any affected row.
        /// </summary>
        public bool DeleteSKU(int SKUID)
        {
            return m_retry.ExecuteWithRetry((conn, trans) =>
            {
                int Changes = 0;
                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("UPDATE StockUnits SET Deleted = 1,LastModified = @pLastModified WHERE ID = @pSKUID;");
                cmdString.Append(" UPDATE StockUnitVersions SET Deleted = 1,LastModified = @pLastModified WHERE SKUID = @pSKUID");
                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn, trans))
                {
                    SqlParameter parameter = new SqlParameter("pSKUID", SKUID);
                    command.Parameters.Add(parameter);

                    parameter = new SqlParameter("pLastModified", DateTime.Now);
                    command.Parameters.Add(parameter);

                    Changes = command.ExecuteNonQuery();
                }//Using
                return (Changes > 0);
            });
        }

        /// <summary>
        /// Calls the AdvanceStockUnitVersion stored procedure for the unit inside the retry
        /// wrapper's transaction.
        /// </summary>
        public void AdvanceStockUnitVersion(int SKUID)
        {
            m_retry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand command = new SqlCommand("AdvanceStockUnitVersion", conn, trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@SKUID", SKUID);
                    command.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Copies a unit to a new client through the CopyStockUnit stored procedure and returns the
        /// new unit's ID from its output parameter; it runs without a transaction.
        /// </summary>
        public int CopyStockUnit(int SKUID, Guid NewClientID)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                string CommandString = "CopyStockUnit";
                int iRetVal = 0;
                using (SqlCommand command = new SqlCommand(CommandString, conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    SqlParameter parameter = new SqlParameter("OriginalSKUID", SKUID);
                    command.Parameters.Add(parameter);
                    parameter = new SqlParameter("NewClientID", NewClientID);
                    command.Parameters.Add(parameter);
                    parameter = new SqlParameter("NewSKUID", iRetVal);
                    parameter.Direction = ParameterDirection.Output;
                    command.Parameters.Add(parameter);
                    command.ExecuteNonQuery();
                    // Parameters[2] is NewSKUID because it was added third; the (int) unboxing
                    // needs the procedure to set it to an int.
                    iRetVal = (int)command.Parameters[2].Value;
                }
                return iRetVal;
            });
        }

        /// <summary>
        /// Finds the ID of an active, effective, non-deleted unit whose stored hash matches
        /// HashCode and whose owner is the client, one of its vendor clients, a parent client or a
        /// parent's vendor client. Returns 0 when there is no client, the client ID is empty, or
        /// nothing matches. When override rows exist, a unit is excluded if this client's override
        /// has a status other than Active.
        /// </summary>
        public int GetFirstHashCodeMatchID(StockUnitHashCode HashCode, ClientInfo Client, int BrandID, DateTime EffectiveDate)
        {
            return m_retry.ExecuteWithRetry((conn) =>
            {
                ValidateBrand(BrandID);

                List<Guid> lstClientIDs = new List<Guid>();
                List<Guid> lstClientParentIDs = new List<Guid>();
                if (Client != null)
                {
                    if (Client.ClientID != Guid.Empty)
                    {
                        lstClientIDs.Add(Client.ClientID);
                    }
                    if (Client.ParentClientIDs != null && Client.ParentClientIDs.Count > 0)
                    {
                        lstClientParentIDs.AddRange(Client.ParentClientIDs.Cast<NameGUID>().Select(oParentClient => oParentClient.ID).ToList());
                    }
                }

                //If there is a override client then only search it
                if (m_oOverrideClient != null)
                {
                    Client = m_oOverrideClient;
                }

                int iRetVal = 0;
                if (Client == null || Client.ClientID == Guid.Empty)
                {
                    return iRetVal;
                }

                StringBuilder cmdString = new StringBuilder();
                cmdString.Append("select top 1 su.ID from StockUnitHashes suh ");
                cmdString.Append("inner join StockUnits su on suh.SKUID = su.ID ");

                // The override table is joined with LEFT OUTER JOIN for this client only, so units
                // without an override row still match; the join is left out when the table holds
                // no rows.
                if (HasClientOverrides())
                {
                    cmdString.Append("LEFT OUTER JOIN dbo.StockUnitClientOverrides SUC ON (SUC.SKUID = SU.ID AND SUC.ChildClientID = '" + Client.ClientID.ToString() + "')");
                }

                cmdString.Append(" where ");
                cmdString.Append(" suh.HashingMethod = " + ((int)HashCode.HashMethod).ToString());
                cmdString.Append(" and suh.HashCode = @HashCode");
                cmdString.Append(" and suh.Checksum = " + HashCode.Checksum.ToString());
                // Brand 0 matches units with a NULL or 0 BrandID; any other brand must match
                // exactly.
                if (BrandID == 0)
                {
                    cmdString.Append(" and (su.BrandID is null or su.BrandID = 0)");
                }
                else
                {
                    cmdString.Append(" and su.BrandID = " + BrandID.ToString());
                }

                // The client's own ID is added once, then the vendor IDs mapped from the list.
                if (!lstClientIDs.Contains(Client.ClientID))
                    lstClientIDs.Add(Client.ClientID);

                lstClientIDs.AddRange(MapLocalClientIDsToVendorClientIDs(lstClientIDs, conn));

                cmdString.Append(" and (su.ClientID " + SQLHelper.BuildInStatement(lstClientIDs));
                
                // Parent IDs are added to the list gathered before the override swap without
                // repeats, widened with their vendor mappings, and OR-ed with the client filter
                // inside the same brackets.
                if (Client.ParentClientIDs != null && Client.ParentClientIDs.Count > 0){

                    foreach(NameGUID oParentClient in Client.ParentClientIDs)
                    {
                        if (!lstClientParentIDs.Contains(oParentClient.ID))
                            lstClientParentIDs.Add(oParentClient.ID);
                    }

                    lstClientParentIDs.AddRange(MapLocalClientIDsToVendorClientIDs(lstClientParentIDs, conn));

                    cmdString.Append(" or su.ClientID " + SQLHelper.BuildInStatement(lstClientParentIDs));
                }

                cmdString.Append(")");
                // The bounds are compared with the full date and time; NULL bounds are open.
                string sDate = EffectiveDate.ToString("yyyy-MM-dd HH:mm:ss");
                cmdString.Append(" AND (EffectiveFrom IS NULL OR EffectiveFrom <= '" + sDate + "')");
                cmdString.Append(" AND (EffectiveTo IS NULL OR EffectiveTo >= '" + sDate + "')");
                cmdString.Append(" AND (SU.Deleted IS NULL OR SU.Deleted = 0) ");
                cmdString.Append(" AND (SUH.Deleted IS NULL OR SUH.Deleted = 0) ");
                // A NULL unit status counts as Active here.
                cmdString.Append(" AND (SU.StockUnitStatus IS NULL OR SU.StockUnitStatus = " + ((byte)StockUnitStatuses.Active) + ") ");

                if (HasClientOverrides())
                {
                    cmdString.Append(" AND (SUC.ChildClientID IS NULL OR ISNULL(SUC.StockUnitClientOverrideStatus," + ((byte)StockUnitStatuses.Active) + ") = " + ((byte)StockUnitStatuses.Active) + ") ");
                }

                using (SqlCommand command = new SqlCommand(cmdString.ToString(), conn))
                {
                    // A null hash code is sent as an empty string so the parameter always carries
                    // a value.
                    command.Parameters.AddWithValue("@HashCode", (object)HashCode.HashCode ?? string.Empty);
                    object cmdRet = command.ExecuteScalar();
                    if (cmdRet != null && cmdRet != DBNull.Value)
                    {
                        // With several matches, top 1 returns one of them; the query sets no
                        // order.
                        iRetVal = (int)cmdRet;
                    }
                }
                return iRetVal;
            });
        }
    }
}
