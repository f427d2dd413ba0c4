using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.IO;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using WeltaRia.Data.Cache;

using FENMERO.ParadigmSqlRetry;

using DBFactory = ZALDETIA.LocalDataAccess.DBFactory;
namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{
		/// <summary>
		/// Returns Attr3 -&gt; AttrValue for one group and Attr1/Attr2 pair. An empty dictionary is
		/// returned when no row matches. Null attr1 or attr2 are sent as empty strings, so they
		/// never match a NULL column.
		/// </summary>
		internal static System.Collections.Generic.IDictionary<string, string> LookupAttributesByAttr1And2(string attr1,
			string attr2, int groupID, IDbConnection connection, DBSchemaVersions schemaVersion, DateTime effectiveDate,
			FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			IDictionary<string, string> dict = new Dictionary<string, string>();

			AttributesTableFormat tableFormat = GetAttributeTableFormat(connection, AttributesTableType.Attributes,
				groupID, schemaVersion, cache, cacheSettings);

			using (IDbCommand cmd = connection.CreateCommand())
			{
				cmd.CommandType = CommandType.Text;
				string txt = "SELECT Attr3,AttrValue FROM {0} WHERE GroupID = @GroupID AND Attr1 = @Attr1 AND Attr2 = @Attr2";
				// The effective-date filter and the descending order apply only to the Original
				// table on schema 2.0 or later. The Internationalized table gets no date filter, so every
				// row for each key is read.
				if (schemaVersion >= DBSchemaVersions.AttributeEffectiveDates && tableFormat == AttributesTableFormat.Original)
				{
					// PARADIGM PLUS: FILTER BY EFFECTIVE DATE
					txt += " AND (EffectiveDate <= @EffectiveDate OR EffectiveDate is null) ORDER BY EffectiveDate DESC";
				}
				// The table name is filled into the {0} placeholder only after the optional clause
				// is appended, so both forms of the query get the same name.
				if (tableFormat == AttributesTableFormat.Internationalized)
				{
					txt = string.Format(txt, "AttributesN");
				}
				else
				{
					txt = string.Format(txt, "Attributes");
				}
				cmd.CommandText = txt;
				DBFactory.AddParameterInt32(cmd, "@GroupID", groupID);
				// The @EffectiveDate parameter is added only in the Original branch. That matches
				// the only case where the query text refers to it.
				if (tableFormat == AttributesTableFormat.Internationalized)
				{
					// UNICODE NVARCHAR TABLE REQUIRES UNICODE PARAMETERS
					DBFactory.AddParameterUnicodeString(cmd, "@Attr1", attr1 ?? string.Empty, 254, false);
					DBFactory.AddParameterUnicodeString(cmd, "@Attr2", attr2 ?? string.Empty, 254, false);
				}
				else
				{
					// ANSI VARCHAR TABLE REQUIRES ANSI PARAMTERS
					DBFactory.AddParameterAnsiString(cmd, "@Attr1", attr1 ?? string.Empty, 254, false);
					DBFactory.AddParameterAnsiString(cmd, "@Attr2", attr2 ?? string.Empty, 254, false);

					// LOOK UP ONLY VALUES VALID FOR EFFECTIVE DATE
					if (schemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
					{
						DBFactory.AddParameterDate(cmd, "@EffectiveDate", effectiveDate);
					}
				}
				using (IDataReader reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						object attr3fromdb = reader[0];
						object attrvaluefromdb = reader[1];

						// Rows where either column is NULL are skipped, so a key whose only rows
						// are NULL never appears in the result.
						if (attr3fromdb != DBNull.Value && attrvaluefromdb != DBNull.Value)
						{
							string attr3 = attr3fromdb.ToString();

							// PARADIGM PLUS: WE'RE ALREADY FILTERING BY EFFECTIVEDATE AND ORDER BY DESC, SO THE FIRST ROW IS THE MOST RECENT
							if (!dict.ContainsKey(attr3))
							{
								dict[attr3] = attrvaluefromdb.ToString();
							}
						}
					}
				}
			}

			return dict;
		}

		/// <summary>
		/// Returns null when there is no cache object or no entry for the brand. Callers treat null
		/// as "no caching for this brand".
		/// </summary>
		internal static PKCachedData GetPKDataCache(PKDataCache PKDataCache, int CurrentBrandID)
		{
			PKCachedData currentCache = null;
			if (PKDataCache is not null && PKDataCache.BrandCache.ContainsKey(CurrentBrandID))
			{
				currentCache = PKDataCache.BrandCache[CurrentBrandID];
			}
			return currentCache;
		}

		/// <summary>
		/// Returns a GrilleApp for GAI, from the brand cache or from the database. Product-group
		/// and CPFR filters decide its FilterType. Returns null when GAI has no row.
		/// </summary>
		internal static AGrilleApp GetGrilleApp(int GAI, int WID, int WSID, IInternalDataAccess DataAccess, OnDemandConnection OnDemandConnection)
		{
			var PKDataCache = DataAccess.PKDataCacheTyped;
			AGrilleApp ga = null;

			bool useProductGroupDates = DataAccess.ParadigmPlusAppConfig is not null && DataAccess.ParadigmPlusAppConfig.UseProductGroupDates;

			// If appropriate, build the product group object filter key
			ProductGroupKey searchKey = useProductGroupDates ? new() : null;

			bool useRegisteredLinkageTypes = useProductGroupDates && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGA, DataAccess.UsedProductGroupObjectFilterTypes);
			bool useRawFormTypes = useProductGroupDates && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleApp, DataAccess.UsedProductGroupObjectFilterTypes);
			bool useCPFR = DataAccess.CPFRs is not null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleApp, DataAccess.CPFRs.UsedFilterTypes);
			bool useCPFR_FBC = DataAccess.CPFRs is not null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleAppAnswer, DataAccess.CPFRs.UsedFilterTypes);
			bool useCPFR_FBW = DataAccess.CPFRs is not null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleType, DataAccess.CPFRs.UsedFilterTypes);
			bool useCPFR_GBW = DataAccess.CPFRs is not null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleType, DataAccess.CPFRs.UsedFilterTypes);

			if (useCPFR || useCPFR_FBC || useCPFR_FBW || useCPFR_GBW)
			{
				// Runs before any filter check, so the CPFR rule data is in the key before SetData
				// is called below.
				BuildProductFilterRulesHash(DataAccess.CPFRs, ref searchKey);
			}

			PKCachedData currentCache = GetPKDataCache(PKDataCache, DataAccess.CurrentBrandID);
			// While the PK cache is being built, lookups always go to the database, so entries are
			// created from fresh data.
			bool found = !DataAccess.CreatingPKCache && currentCache is not null && currentCache.GrilleAppCacheClass.ContainsClass(GAI);
			if (found)
			{
				// A clone is handed out so the caller's changes to filter, visibility and
				// questions do not alter the cached copy.
				ga = currentCache.GrilleAppCacheClass[GAI].GrilleApp.Clone(DataAccess);
				++PKDataCache.GrilleAppHits;
				// Stamping the current MRU number marks the entry as recently used, so
				// EvictLeastRecentlyUsedGrilleApps keeps it.
				currentCache.GrilleAppCacheClass[GAI].MRUNumber = PKDataCache.CurrentGrilleAppMRUNumber;

				LogPKCacheHitOrMiss(PKDLLTypes.GrilleApp, GAI.ToString(), true, ga, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, PKDataCache.PKCacheUsedExclusions, currentCache.GrilleAppCacheClass[GAI].MRUNumber);
			}
			else
			{
				// INJECTED WILL ALWAYS USE THE PARADIGM PLUS SELECT
				string sqlTxt = "SELECT DisplayName,BarThickness,ExteriorOffset,InteriorOffset,InternalOffset,LightSpeedOffsetHead,LightSpeedOffsetSide,MinDistance,TDL,Moniker,GrilleAppOrder";
				// Help columns exist only from HelpImages. CreateGrilleAppFromDataReader must
				// read them only in that case.
				if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.HelpImages)
				{
					sqlTxt += ",HelpImage,HelpDescription";
				}
				sqlTxt += " FROM GrilleApp ";
				sqlTxt += "WHERE GAI = @GrilleAppID";

				using (IDbCommand cmd = OnDemandConnection.Connection.CreateCommand())
				{
					cmd.CommandText = sqlTxt;
					cmd.CommandType = CommandType.Text;
					IDbDataParameter param = cmd.CreateParameter();
					param.ParameterName = "@GrilleAppID";
					param.DbType = DbType.Int32;
					param.Value = GAI;
					cmd.Parameters.Add(param);
					using (IDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							ga = CreateGrilleAppFromDataReader(GAI, reader, false, DataAccess, false);

							if (currentCache is not null)
							{
								LogPKCacheHitOrMiss(PKDLLTypes.GrilleApp, GAI.ToString(), false, ga, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, PKDataCache.PKCacheUsedExclusions);
							}
						}
					}
				}
			}

			if (ga is not null)
			{
				FillGrilleAppProperties(ga, DataAccess);

				FilteringTypes filterType = FilteringTypes.NotFiltered;
				// The reset is needed because a cached clone may carry the product group from an
				// earlier check.
				ga.ActiveProductGroup = null;

				// NOTE: (Server Only) - If ProductGroupDates are active, make sure this GE passes PG object filters.
				//    This method gets used by SaveQuote to verify cached objects.
				if (useRegisteredLinkageTypes)
				{
					// NOTE: Have to reset here, since we could be using this same object several
					// times and this could be a repeat check with different data.
					searchKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGA, WSID, WID, GAI);
					filterType = GetObjectFilterType(DataAccess, searchKey, ga);
				}

				// The form-list check runs only when the registered-linkage check left the default
				// NotFiltered value.
				if (useRawFormTypes && filterType == FilteringTypes.NotFiltered)
				{
					// If the GrilleApp did not match the custom Registered linkage types
					//    , let's try to match it as part of the system form list.
					searchKey.SetData(LinkedObjectsForProductGroups.GrilleApp, GAI);
					filterType = GetObjectFilterType(DataAccess, searchKey, ga);
				}

				// this isn't available on the client side since they won't have/never need CPFR rule sets.
				if (useCPFR)
				{
					// NOTE: Have to reset here, since we could be using this same object several
					// times and this could be a repeat check with different data.
					searchKey.SetData(LinkedObjectsForProductGroups.GrilleApp, null, null, null, GAI);
					// The CPFR result overrides whatever the product-group checks produced.
					filterType = DataAccess.CPFRs.DetermineObjectRuleFilterType(searchKey);
				}
				// The by-count rule is checked only while the object is still NotFiltered or
				// ShowedByCentralizedProductRules. Any other result from the earlier rules is final.
				if ((filterType == FilteringTypes.NotFiltered || filterType == FilteringTypes.ShowedByCentralizedProductRules) && useCPFR_FBC)
				{
					// NOTE: Have to reset here, since we could be using this same object several
					// times and this could be a repeat check with different data.
					searchKey.SetData(LinkedObjectsForProductGroups.GrilleAppAnswer, null, null, null, ga.GAI);
					filterType = DataAccess.CPFRs.DetermineObjectRuleFilterType(searchKey);
				}

				ga.FilterType = filterType;

				ga.Visible = true;

				// A cache hit already has its questions, so only their product-group filtering is
				// redone for this WID and WSID.
				if (found)
				{
					LoadGrilleQuestionProductGroups(ga.Questions, WID, WSID, ga.GAI, true, useProductGroupDates, searchKey, DataAccess, ga.FilterType);
				}
				else
				{
					if (DataAccess.PKDataMethod == PKDataMethods.DBDriven)
					{
						ga.Questions = GetGrilleAppQuestions(ga.GAI, WID, WSID, useProductGroupDates, searchKey, OnDemandConnection.Connection, DataAccess, ga.FilterType);
						SetDefaultAnswer(ga.Questions, ga.ParadigmPlusAppConfigTyped);
					}
					else if (DataAccess.PKDataMethod == PKDataMethods.FromPK)
					{
						// When the embedded Injected.bin is missing, the questions come from
						// InitDatabaseObjects instead. In that case SetDefaultAnswer is not
						// called.
						Stream s = ExtractResource("Injected.bin", System.Reflection.Assembly.GetAssembly(ga.GetType()));
						if (s != null)
						{
							var wrapper = new GrilleAppDataWrapper();
							wrapper.LoadBinarySerialization(s, null);
							ga.Questions = wrapper.Questions;
							SetDefaultAnswer(ga.Questions, ga.ParadigmPlusAppConfigTyped);
						}
						else
						{
							ga.InitDatabaseObjects(WID);
						}
						LoadGrilleQuestionProductGroups(ga.Questions, WID, WSID, ga.GAI, true, useProductGroupDates, searchKey, DataAccess, ga.FilterType);
					}
					else
					{
						// Any PKDataMethod other than DBContent or Injected is a hard error, and
						// no object is returned.
						throw new Exception("ERROR - no DB method? " + DataAccess.PKDataMethod.ToString());
					}

					// Only loads from the database are added to the cache. Hits are not counted as
					// misses. The per-type exclusion list can turn caching off for grille apps
					// alone.
					if (!DataAccess.CreatingPKCache && currentCache is not null && DataAccess.ParadigmPlusAppConfig is not null && !PKDataCache.PKCacheUsedExclusions.Contains(PKDLLTypes.GrilleApp))
					{
						// The injected methods should allow loading up to the maximum.
						if (PKDataCache.GrilleAppLimit > 0)
						{
							var currentMRUNumber = PKDataCache.CurrentGrilleAppMRUNumber;
							// A second clone is stored, so the instance being returned is never
							// the one kept in the cache.
							currentCache.GrilleAppCacheClass.Add(GAI, new GrilleAppCacheInfo((AGrilleApp)ga.Clone(), System.Reflection.Assembly.GetAssembly(ga.GetType()), currentMRUNumber, GAI, DataAccess.CurrentBrandID));

							LogPKCacheClassAdd(PKDLLTypes.GrilleApp, GAI.ToString(), ga, DataAccess.ParadigmPlusAppConfig, DataAccess.CurrentBrandID, currentMRUNumber);

							PKDataCache.AllCachedGrilleApps.Add(currentCache.GrilleAppCacheClass[GAI]);
							// The new entry is registered in the cross-brand list before eviction,
							// so it counts toward GrilleAppLimit.
							PKDataCache.EvictLeastRecentlyUsedGrilleApps();
						}

						++PKDataCache.GrilleAppMisses;
					}
				}
			}

			return ga;
		}

		/// <summary>
		/// Same flow as GetGrilleApp, for patterns, with differences noted below.
		/// </summary>
		internal static AGrillePattern GetGrillePattern(int GPI, int WID, int WSID, IInternalDataAccess DataAccess, OnDemandConnection OnDemandConnection)
		{
			var PKDataCache = DataAccess.PKDataCacheTyped;
			AGrillePattern gp = null;

			bool useProductGroupDates = DataAccess.ParadigmPlusAppConfig is not null && DataAccess.ParadigmPlusAppConfig.UseProductGroupDates;

			// If appropriate, build the product group object filter key
			ProductGroupKey searchKey = useProductGroupDates ? new() : null;

			bool useRegisteredLinkageTypes = useProductGroupDates && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGP, DataAccess.UsedProductGroupObjectFilterTypes);
			bool useRawPatternTypes = useProductGroupDates && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePattern, DataAccess.UsedProductGroupObjectFilterTypes);

			bool useCPFR = DataAccess.CPFRs is not null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePattern, DataAccess.CPFRs.UsedFilterTypes);
			bool useCPFR_GBC = DataAccess.CPFRs is not null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePatternAnswer, DataAccess.CPFRs.UsedFilterTypes);

			if (useCPFR || useCPFR_GBC)
			{
				BuildProductFilterRulesHash(DataAccess.CPFRs, ref searchKey);
			}

			PKCachedData currentCache = GetPKDataCache(PKDataCache, DataAccess.CurrentBrandID);
			bool found = !DataAccess.CreatingPKCache && currentCache is not null && currentCache.GrillePatternCacheClass.ContainsClass(GPI);
			if (found)
			{
				gp = currentCache.GrillePatternCacheClass[GPI].GrillePattern.Clone(DataAccess);
				++PKDataCache.GrillePatternHits;
				currentCache.GrillePatternCacheClass[GPI].MRUNumber = PKDataCache.CurrentGrillePatternMRUNumber;

				LogPKCacheHitOrMiss(PKDLLTypes.GrillePattern, GPI.ToString(), true, gp, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, PKDataCache.PKCacheUsedExclusions, currentCache.GrillePatternCacheClass[GPI].MRUNumber);
			}
			else
			{
				string sqlTxt = "SELECT DisplayName,Moniker,GrillePatternOrder";
				if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.HelpImages)
				{
					sqlTxt += ",HelpImage,HelpDescription";
				}
				// The extra pattern columns exist only from schema 3.1.2. The reader must match
				// this column list.
				if (DataAccess.CurrentSchemaVersion >= DBSchemaVersions.GrilleStandardization) // Version 63
				{
					sqlTxt += ",IsStandardPattern,ParentGrillePatternID,BackendName";
				}
				sqlTxt += " FROM GrillePattern ";
				sqlTxt += "WHERE GPI = @GrillePatternID";

				using (IDbCommand cmd = OnDemandConnection.Connection.CreateCommand())
				{
					cmd.CommandText = sqlTxt;
					cmd.CommandType = CommandType.Text;
					IDbDataParameter param = cmd.CreateParameter();
					param.ParameterName = "@GrillePatternID";
					param.DbType = DbType.Int32;
					param.Value = GPI;
					cmd.Parameters.Add(param);
					using (IDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
						{
							gp = CreateGrillePatternFromDataReader(GPI, reader, false, DataAccess);

							if (currentCache is not null)
							{
								LogPKCacheHitOrMiss(PKDLLTypes.GrillePattern, GPI.ToString(), false, gp, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, PKDataCache.PKCacheUsedExclusions);
							}
						}
					}
				}
			}

			if (gp is not null)
			{
				FillGrillePatternProperties(gp, DataAccess);

				FilteringTypes filterType = FilteringTypes.NotFiltered;
				gp.ActiveProductGroup = null;

				// NOTE: (Server Only) - If ProductGroupDates are active, make sure this GP passes PG object filters.
				//    This method gets used by SaveQuote to verify cached objects.
				if (useRegisteredLinkageTypes)
				{
					// NOTE: Have to reset here, since we could be using this same object several
					// times and this could be a repeat check with different data.
					searchKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGP, WSID, WID, GPI);
					filterType = GetObjectFilterType(DataAccess, searchKey, gp);
				}

				if (useRawPatternTypes && filterType == FilteringTypes.NotFiltered)
				{
					// If the GrillePattern did not match the custom Registered linkage types
					//    , let's try to match it as part of the system pattern list.
					searchKey.SetData(LinkedObjectsForProductGroups.GrillePattern, GPI);
					filterType = GetObjectFilterType(DataAccess, searchKey, gp);
				}

				// this isn't available on the client side since they won't have/ever need CPFR rule sets.
				if (useCPFR)
				{
					// NOTE: Have to reset here, since we could be using this same object several
					// times and this could be a repeat check with different data.
					searchKey.SetData(LinkedObjectsForProductGroups.GrillePattern, null, null, null, GPI);
					filterType = DataAccess.CPFRs.DetermineObjectRuleFilterType(searchKey);
				}
				if ((filterType == FilteringTypes.NotFiltered || filterType == FilteringTypes.ShowedByCentralizedProductRules) && useCPFR_GBC)
				{
					// NOTE: Have to reset here, since we could be using this same object several
					// times and this could be a repeat check with different data.
					searchKey.SetData(LinkedObjectsForProductGroups.GrillePatternAnswer, null, null, null, gp.GPI);
					filterType = DataAccess.CPFRs.DetermineObjectRuleFilterType(searchKey);
				}

				gp.FilterType = filterType;

				gp.Visible = true;

				if (found)
				{
					// Question product groups are always filtered as NotFiltered here, not by
					// gp.FilterType as they are for grille apps.
					LoadGrilleQuestionProductGroups(gp.Questions, WID, WSID, gp.GPI, false, useProductGroupDates, searchKey, DataAccess, FilteringTypes.NotFiltered);
				}
				else
				{
					if (DataAccess.PKDataMethod == PKDataMethods.DBDriven)
					{
						// On the DBDriven path SetDefaultAnswer is not called for patterns.
						gp.Questions = GetGrillePatternQuestions(gp.GPI, WID, WSID, useProductGroupDates, searchKey, OnDemandConnection.Connection, DataAccess);
					}
					else if (DataAccess.PKDataMethod == PKDataMethods.FromPK)
					{
						Stream s = ExtractResource("Injected.bin", System.Reflection.Assembly.GetAssembly(gp.GetType()));
						if (s != null)
						{
							var wrapper = new GrillePatternDataWrapper();
							wrapper.LoadBinarySerialization(s, null);
							gp.Questions = wrapper.Questions;
							SetDefaultAnswer(gp.Questions, gp.ParadigmPlusAppConfigTyped);
						}
						else
						{
							gp.InitDatabaseObjects(WID);
						}
						LoadGrilleQuestionProductGroups(gp.Questions, WID, WSID, gp.GPI, false, useProductGroupDates, searchKey, DataAccess, FilteringTypes.NotFiltered);
					}
					else
					{
						throw new Exception("ERROR - no DB method? " + DataAccess.PKDataMethod.ToString());
					}

					if (!DataAccess.CreatingPKCache && currentCache is not null && DataAccess.ParadigmPlusAppConfig is not null && !PKDataCache.PKCacheUsedExclusions.Contains(PKDLLTypes.GrillePattern))
					{
						// The injected methods should allow loading up to the maximum.
						if (PKDataCache.GrillePatternLimit > 0)
						{
							var currentMRUNumber = PKDataCache.CurrentGrillePatternMRUNumber;
							currentCache.GrillePatternCacheClass.Add(GPI, new GrillePatternCacheInfo((AGrillePattern)gp.Clone(), System.Reflection.Assembly.GetAssembly(gp.GetType()), currentMRUNumber, GPI, DataAccess.CurrentBrandID));

							LogPKCacheClassAdd(PKDLLTypes.GrillePattern, GPI.ToString(), gp, DataAccess.ParadigmPlusAppConfig, DataAccess.CurrentBrandID, currentMRUNumber);

							// The entry is added to the global list before eviction, so
							// GrillePatternLimit is enforced including the new entry.
							PKDataCache.AllCachedGrillePatterns.Add(currentCache.GrillePatternCacheClass[GPI]);
							PKDataCache.EvictLeastRecentlyUsedGrillePatterns();
						}

						++PKDataCache.GrillePatternMisses;
					}
				}
			}

			return gp;
		}
	}
}
