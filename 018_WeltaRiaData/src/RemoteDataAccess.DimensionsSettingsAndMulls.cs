/*
 * Reads dimensions, system settings, mull definitions and extra question fields for window sets
 * and window groups from SQL Server, and turns the rows into Dimension, SystemSetting and Mull
 * objects. Many command choices and column reads depend on m_eCurrentSchemaVersion, so older
 * databases get different procedure names or inline SQL, or simply skip newer columns. Dimension
 * loading maps rows through LoadDimensionReader and then attaches answers through DataAccessStatic
 * on the same connection. Mull requests from GetWindowSetHMull or GetWindowSetVMull go through a
 * per-orientation cache keyed by window set ID. A cache miss queries the mull bounds and calls
 * LoadMullAnswers, which sets each answer's FilterType from product-group and centralized rules,
 * and any non-null result is cloned before it is returned. Extra-field lookups run through m_Retry
 * rather than GetSQLConnection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.ProductGroups;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ProductVisibilityJoin = ZALDETIA.CommonLibrary.ProductGroups.LinkedObjectsForProductGroupsFlags;
using ProductVisibilityType = ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        #region IDataAccess Members


        /// <summary>
        /// Loads all Dimensions associated with a given WindowSet
        /// </summary>
        /// <param name="WSID">WindowSetID to query</param>
        /// <returns>A DimensionList containing associated dimensions</returns>
        /// <param name="pplusConn">A connection used to query the database</param>
        private DimensionList GetWindowSetDimensions(int WSID, SqlConnection pplusConn)
        {
            DimensionList myList = new DimensionList();

            // Joins through WindowSetsToDimensions so only dimensions linked to WSID come back,
            // and orders them by DimensionOrder ascending, so the list keeps that order.
            string selectCmd = "select Dimensions.* FROM Dimensions INNER JOIN WindowSetsToDimensions" +
                " as wstd ON Dimensions.DimensionID = wstd.DimensionID WHERE wstd.WindowSetID = @WSID" +
                " order by DimensionOrder";

            using (SqlCommand cmd = new SqlCommand(selectCmd, pplusConn))
            {

                cmd.Parameters.AddWithValue("@WSID", WSID);
                // The reader is disposed at the end of this using, before LoadDimensionAnswers
                // reuses pplusConn. A SqlConnection without MARS allows only one open reader at a
                // time, so answer loading has to wait until this block ends.
                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // LoadRequireAllUnits is false here, so RequireAllUnitsInWindowSetSelected
                        // is never read for window set dimensions.
                        myList.Add(LoadDimensionReader(reader, TranslationTables.Dimensions, false));
                    }
                }
            }

            // Answers are loaded only after the dimension list is complete, keyed by the same WSID
            // and using the DimensionAnswers translation table. The caller keeps ownership of
            // pplusConn, which is not closed here.
            DataAccessStatic.LoadDimensionAnswers(WSID, myList, TranslationTables.DimensionAnswers, true,
                pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);

            return myList;
        }

		/// <summary>
		/// Maps the reader's current row to a Dimension; the caller owns the reader and advances
		/// it. Required columns such as DimensionID, uomConvert, locked, DimensionValue, Visible
		/// and DimensionOrder are cast directly, so a NULL or a different type there throws
		/// InvalidCastException. Optional columns are checked for DBNull first.
		/// </summary>
		Dimension LoadDimensionReader(SqlDataReader reader, TranslationTables eTranslationTable, bool LoadRequireAllUnits)
		{
			Dimension ToReturn = new Dimension();
			ToReturn.DimensionID = (Guid)reader["DimensionID"];

			// uomConvert is stored as an int. Convert.ToBoolean maps 0 to false and any other
			// value, for example 1 or -1, to true.
			ToReturn.ConvertUOM = Convert.ToBoolean((int)reader["uomConvert"]);
			// DisplayName is translated with the dimension ID string as key and the caller's
			// table, so window set and window group dimensions use different translation tables.
			ToReturn.DisplayName = DataAccessStatic.Translate(reader["DisplayName"].ToString(),
				eTranslationTable,
				ToReturn.DimensionID.ToString(),
				"DisplayName",
				m_bEnableTranslator,
				m_oTranslator);

			ToReturn.Locked = Convert.ToBoolean((int)reader["locked"]);
			ToReturn.MeasurementKind = (MeasurementTypes)reader["MeasurementType"];
			ToReturn.QuestionType = (QuestionTypes)reader["QuestionType"];

			if (reader["CommonLogicValue"] != DBNull.Value)
			{
				ToReturn.CommonLogicValue = (CommonLogicValues)reader["CommonLogicValue"];
			}
			// Columns added by later schemas are read only when the database is at or above that
			// version. The name indexer throws IndexOutOfRangeException for a column the result
			// set lacks.
			if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay)
			{
				if (reader["IncludeInAttributeDisplay"] != DBNull.Value)
				{
					ToReturn.IncludeInAttributeDisplay = Convert.ToBoolean(reader["IncludeInAttributeDisplay"]);
				}
			}
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
            {
                if (reader["ConsistencyCheck"] != DBNull.Value)
                {
                    ToReturn.CheckConsistency = Convert.ToBoolean(reader["ConsistencyCheck"]);
                }
                if (reader["ConsistencyCheckLockedForExternal"] != DBNull.Value)
                {
                    ToReturn.InconsistencyCheckLocked = Convert.ToBoolean(reader["ConsistencyCheckLockedForExternal"]);
                }
            }
            // Both callers in this file pass false, so this branch is skipped on both paths shown
            // here.
            if (LoadRequireAllUnits && (m_eCurrentSchemaVersion >= DBSchemaVersions.AllDimensionsUsedInPerformance))
            {
                if (reader["RequireAllUnitsInWindowSetSelected"] != DBNull.Value)
                {
                    ToReturn.RequireAllUnitsInWindowSetSelected = Convert.ToBoolean(reader["RequireAllUnitsInWindowSetSelected"]);
                }
            }
			// The try covers the case where the result has no BackendName column and the indexer
			// throws. In that case, and when the value is NULL, the untranslated DisplayName
			// column is used as the backend name.
			try
			{
				if (reader["BackendName"] != DBNull.Value)
				{
					ToReturn.BackendName = (string)reader["BackendName"];
				}
				else
				{
					ToReturn.BackendName = reader["DisplayName"].ToString();
				}
			}
			catch
			{
				ToReturn.BackendName = reader["DisplayName"].ToString();
			}
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.DimensionStopTypes)
			{
				if (reader["UnansweredStopType"] != DBNull.Value)
				{
					ToReturn.UnansweredStopType = (ZALDETIA.CommonLibrary.StopTypeEnum)((int)reader["UnansweredStopType"]);
				}
			}
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShowAlternateUOM)
			{
				if (reader["ShowAlternateUOM"] != DBNull.Value)
				{
                    ToReturn.ShowAlternateUOM = Convert.ToBoolean(reader["ShowAlternateUOM"]);
				}
			}

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
            {
                // From the ShortSideAndRadiusDimensionFiltering schema on, info links are read
                // from the same row and get the same translation table, ID key and translator
                // settings as DisplayName.
                DataAccessStatic.AddInfoLinks(ToReturn, reader, eTranslationTable, 
                    ToReturn.DimensionID.ToString(), m_bEnableTranslator, m_oTranslator);
            }
            
            // DimensionValue must be a non-null float column, which the reader returns as double.
            // It is narrowed to float, so 36.5 stays 36.5 but digits beyond float precision are
            // dropped, and it is marked as answered by SpecSource.
            double tempValue = (double)reader["DimensionValue"];
			ToReturn.SetValueAndAnsweredBy((float)tempValue, AnsweredBy.SpecSource);

			ToReturn.Visible = Convert.ToBoolean((int)reader["Visible"]);
			ToReturn.Order = (int)reader["DimensionOrder"];
			return ToReturn;
		}

        /// <summary>
        /// Loads all Dimensions associated with a given WindowGroup
        /// </summary>
        /// <param name="WGID">WindowGroupID to query</param>
        /// <returns>A DimensionList containing associated dimensions</returns>
        public DimensionList GetWindowGroupDimensions(int WGID)
        {
            // On schemas before AllDimensionsUsedInPerformance the window group tables are not
            // queried at all, and an empty list, not null, is returned.
            DimensionList myList = new DimensionList();
            if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.AllDimensionsUsedInPerformance)
            {
                // This overload owns its connection and keeps it open across both the dimension
                // query and the answer load.
                using (var pplusConn = GetSQLConnection())
                {
                    string selectCmd = "select wgd.* FROM WindowGroupDimensions wgd INNER JOIN WindowGroupsToDimensions" +
                        " wgtd ON wgd.DimensionID = wgtd.DimensionID WHERE wgtd.WindowGroupID = @WGID" +
                        " order by DimensionOrder";

                    using (var cmd = new SqlCommand(selectCmd, pplusConn))
                    {

                        cmd.Parameters.AddWithValue("@WGID", WGID);
                        using (var reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // Window group dimensions use the WindowGroupDimensions
                                // translation table and skip the RequireAllUnits column, just like
                                // window set dimensions.
                                myList.Add(LoadDimensionReader(reader, TranslationTables.WindowGroupDimensions, false));
                            }
                        }
                    }

                    DataAccessStatic.LoadDimensionAnswers(WGID, myList, TranslationTables.WindowGroupDimensionAnswers, true,
                        pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);
                }
            }
            return myList;
        }

        #region window set layout
        public QuestionList GetWindowSetLayoutQuestions(int WSID)
        {
            // The connection lives only for the duration of the static call, which receives the
            // schema version, translator and app config of this instance.
            using (var pplusConn = GetSQLConnection())
            {
				return DataAccessStatic.GetWindowSetLayoutQuestions(WSID, m_eCurrentSchemaVersion, 
                    true, null, 
                    m_bEnableTranslator, m_oTranslator, 
                    pplusConn, m_oAppConfig);
            }
        }
		#endregion window set layout

		#region SystemSettings
		public float GetGlobalSystemSetting(string Name)
        {
            // Looks up Name in m_oCache under the GlobalSystemSetting cache type. The lambda is
            // the loader handed to RunCachedLookup, and it holds m_sLocker while it opens a
            // connection and queries, so loaders on this instance run one at a time.
            return DataAccessStatic.RunCachedLookup(m_oCache, m_oCacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.GlobalSystemSetting,
                Name,
                ()=> { 
                    lock (m_sLocker)
                    {
                        using (var pplusConn = GetSQLConnection())
                        {
                            return DataAccessStatic.GetGlobalSystemSetting(Name, pplusConn);
                        }
                    }
            });
        }

        public SystemSettingList GetWindowSystemSettings(int WID)
        {
            // The public overload opens and disposes its own connection; the private overload
            // works on a connection the caller supplies.
            using (var pplusConn = GetSQLConnection())
            {
                return GetWindowSystemSettings(WID, pplusConn);
            }
        }

        private SystemSettingList GetWindowSystemSettings(int WID, SqlConnection pplusConn)
        {
            string sp;
            // From the NonSP schema version the procedure name drops the sp_ prefix. Both
            // procedures take a single int @WID parameter.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.NonSP)
                sp = "GetWindowSystemSettings";
            else
                sp = "sp_GetWindowSystemSettings";
            SqlCommand myCommand = new SqlCommand(sp, pplusConn);
            SystemSettingList ToReturn = null;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add("@WID", SqlDbType.Int).Value = WID;

            // SqlDataAdapter.Fill opens the connection if it is closed and restores its state
            // afterwards, so this works whether or not the caller has opened pplusConn.
            using (SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand))
            {
                DataSet myDataSet = new DataSet();
                myAdapter.Fill(myDataSet, "Settings");
                // When the procedure returns no rows the method returns null rather than an empty
                // list, so callers must check for null.
                if (myDataSet.Tables[0].Rows.Count > 0)
                {
                    ToReturn = new SystemSettingList();
                    foreach (DataRow r in myDataSet.Tables[0].Rows)
                    {
                        // sys settings
                        SystemSetting tSys = new SystemSetting();
                        // ID, Name and SysValue are cast directly, so a NULL in any of them
                        // throws. SysValue must be a float column and is narrowed to float.
                        tSys.ID = (Guid)r["ID"];
                        tSys.Name = (string)r["Name"];
                        double tempValue = (double)r["SysValue"];
                        tSys.Value = (float)tempValue;
                        ToReturn.Add(tSys);
                    }
                }
                return ToReturn;
            } // using
        }

        public SystemSettingList GetWindowSetSystemSettings(int WSID)
        {
            using (var pplusConn = GetSQLConnection())
            {
                return GetWindowSetSystemSettings(WSID, pplusConn);
            }
        }

        private SystemSettingList GetWindowSetSystemSettings(int WSID, SqlConnection pplusConn)
        {
            // Window set settings are built by DataAccessStatic on the caller's connection, unlike
            // the window settings above, which are filled here.
            return DataAccessStatic.GetWindowSetSystemSettings(WSID, m_eCurrentSchemaVersion,
                true, pplusConn);
		}
		#endregion SystemSettings

		#region Mulls & GTMulls
		#region VMulls

        /// <summary>
        /// Builds one vertical mull per vertical spacer in a grid of NumberWide by NumberHigh
        /// units. Each row has NumberWide-1 gaps, so 3 wide by 2 high gives 2*(3-1)=4 mulls. A
        /// width of 0 gives a negative count, which is clamped to 0 and leaves the list empty.
        /// </summary>
        public object GetWindowSetVMulls(int WSID, int NumberWide, int NumberHigh)
        {
            // GetWindowSetMullByOrientation takes m_sLocker again on the same thread. C# lock is
            // reentrant, so this nesting does not deadlock.
            lock (m_sLocker)
            {
                int NumberSpacers = NumberHigh * (NumberWide - 1);
                if (NumberSpacers < 0)
                    NumberSpacers = 0;

                // Capacity is the total unit count. When both sizes are positive this is at least
                // the spacer count.
                MullList ToReturn = new MullList(NumberWide * NumberHigh);
                for (int counter = 0; counter < NumberSpacers; counter++)
                {
                    // Each call returns a separate clone with its own MullID. Null results are
                    // skipped, so the list can hold fewer entries than NumberSpacers.
                    Mull newMull = (Mull)GetWindowSetVMull(WSID);
                    if (newMull != null)
                    {
                        ToReturn.Add(newMull);
                    }
                }
                return ToReturn;
            } // lock
        }

        /// <summary>
        /// Loads the mull options from the extended mull database structure.
        /// </summary>
        /// <param name="mull"></param>
        /// <param name="WSID"></param>
        /// <param name="type"></param>
        /// <param name="bUseProductGroups"></param>
        /// <param name="oProductGroupKey"></param>
        void LoadExtensibleMullAnswers(Mull mull, int WSID, MullOrientations type, bool bUseProductGroups, ProductGroupKey oProductGroupKey)
        {
            // Opens its own connection and hands the mull, together with all product-group and
            // centralized filter state of this instance, to DataAccessStatic.
            using (var connection = GetSQLConnection())
            {
                DataAccessStatic.LoadExtensibleMullOptions(mull, WSID, type, bUseProductGroups, oProductGroupKey,
                    connection, UsedProductGroupObjectFilterTypes, m_eCurrentSchemaVersion, m_gClientID,
                    m_sBizSegmentCode, m_oProductGroupHelper, ProductGroups, m_bEnableTranslator, m_oTranslator,
                    CentralizedProductFilterRules);
            }
        }

        /// <summary>
        /// Loads the mull answers of a window set for the given orientation.
        /// </summary>
        /// <param name="oMull"></param>
        /// <param name="WSID"></param>
        /// <param name="eType"></param>
        /// <param name="bUseProductGroups"></param>
        /// <param name="oProductGroupKey"></param>
        void LoadMullAnswers(Mull oMull, int WSID, MullOrientations eType, bool bUseProductGroups, ProductGroupKey oProductGroupKey)
        {
            // Original code just checks this, which results in an extra data reader
            // for other cases. Keeping it the same to match the original behavior.
            if ((m_oAppConfig.UseExtendedMullDatabaseStructure
                && (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtendedMulls)))
            {
                LoadExtensibleMullAnswers(oMull, WSID, eType, bUseProductGroups, oProductGroupKey);
            }

            using (SqlConnection Connection = GetSQLConnection())
            {
                SqlCommand myCommand;
                // From ExtendedMulls on, a stored procedure takes @Type as the int value of the
                // orientation. Older schemas use inline SQL with that number written into the
                // text. Both forms share the @WindowSetID parameter added below.
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtendedMulls)
                {
                    myCommand = new SqlCommand("LoadMullAnswers", Connection);
                    myCommand.CommandType = CommandType.StoredProcedure;
                    SqlParameter myTypeP = new SqlParameter("@Type", SqlDbType.Int);
                    myTypeP.Value = (int)eType;
                    myCommand.Parameters.Add(myTypeP);
                }
                else
                {
                    string commandText = "SELECT mullvalues.* " +
                    "FROM MullValues INNER JOIN (WindowSets INNER JOIN WindowSetsToMulls ON WindowSets.WindowSetID = WindowSetsToMulls.WindowSetID) ON MullValues.MullID = WindowSetsToMulls.MullID " +
                    "where WindowSetsToMulls.WindowSetID = @WindowSetID and " +
                    "Mullvalues.MullOrientation = " + Convert.ToInt32(eType).ToString() + " " +
                    "order by mullorder";
                    myCommand = new SqlCommand(commandText, Connection);
                    myCommand.CommandType = CommandType.Text;
                }
                SqlParameter WSIDParam = new SqlParameter("@WindowSetID", SqlDbType.Int);
				WSIDParam.Value = WSID;
				myCommand.Parameters.Add(WSIDParam);

                // CloseConnection closes Connection when the reader is disposed; the outer using
                // also disposes it.
                using (SqlDataReader myReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection))
                {
                    ProductVisibilityType eProductGroupObjectType;

                    // The orientation picks the window-set-to-mull link type once, before the
                    // loop, so every answer in this call uses the same link.
                    LinkedObjectsForProductGroups oProductGroupObjectType = eType == MullOrientations.Hmull
                        ? LinkedObjectsForProductGroups.WSIDToMullH
                        : LinkedObjectsForProductGroups.WSIDToMullV;
                    // Both product-group checks are off when bUseProductGroups is false. Otherwise
                    // each is on only when its filter type appears in
                    // UsedProductGroupObjectFilterTypes, which avoids a helper call per answer for
                    // filters that are not in use.
                    bool bCheckProductGroupObjectFilter = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                        eType == MullOrientations.Hmull
                        ? ProductVisibilityJoin.WSIDToMullH
                        : ProductVisibilityJoin.WSIDToMullV,
                        UsedProductGroupObjectFilterTypes);
                    bool bCheckProductGroupObject = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                        ProductVisibilityJoin.MullAnswer,
                        UsedProductGroupObjectFilterTypes);
                    bool bCheckCentralRules_EntityToProdGrp = false;
                    bool bCheckCentralRules_EntityAndValueToProdGrp = false;
                    CommonLibrary.CentralizedProductFiltering.CentralizedProductFilterRuleSet oCentralRuleSet = null;
                    if (!(this.CentralizedProductFilterRules is null) && this.CentralizedProductFilterRules.Count > 0)
                    {
                        // We only want to have the filter rules if they exist. Saves time from doing this otherwise.
                        oCentralRuleSet = this.CentralizedProductFilterRules;
                        if (eType == MullOrientations.Hmull)
                        {
                            bCheckCentralRules_EntityToProdGrp = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                                ProductVisibilityJoin.MullValueH,
                                this.CentralizedProductFilterRules.UsedFilterTypes);
                            bCheckCentralRules_EntityAndValueToProdGrp = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                                ProductVisibilityJoin.MullValueAnswerH,
                                this.CentralizedProductFilterRules.UsedFilterTypes);
                        }
                        else
                        {
                            bCheckCentralRules_EntityToProdGrp = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                                ProductVisibilityJoin.MullValueV,
                                this.CentralizedProductFilterRules.UsedFilterTypes);
                            bCheckCentralRules_EntityAndValueToProdGrp = LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
                                ProductVisibilityJoin.MullValueAnswerV,
                                this.CentralizedProductFilterRules.UsedFilterTypes);
                        }

                        // The parts that deal with an individual answer will only be done if the rules involve those objects.
                        // Why bother rebuilding the same key each time then, when we can build it correctly once.
                        if (bCheckCentralRules_EntityToProdGrp || bCheckCentralRules_EntityAndValueToProdGrp)
                        {
                            // The key is passed by ref, so BuildProductFilterRulesHash can replace
                            // oProductGroupKey. All later SetData calls then work on whatever key
                            // it leaves there.
                            DataAccessStatic.BuildProductFilterRulesHash(oCentralRuleSet, ref oProductGroupKey);
                        }
                    }
                    var oMullAnswers = new AnswerList();
                    MullAnswer oAnswer;

                    while (myReader.Read())
                    {
                        oAnswer = new MullAnswer();

                        // A NULL MullID leaves ID unset, and that unset ID is then used for
                        // translation and filter keys.
                        if (myReader["MullID"] != DBNull.Value)
                            oAnswer.ID = (Guid)myReader["MullID"];

                        if (myReader["DisplayName"] != DBNull.Value)
                        {
                            // Translated with the answer ID as key in the Mulls table. A NULL
                            // DisplayName leaves the name unset, which also affects the
                            // BackendName fallback below.
                            oAnswer.DisplayName = DataAccessStatic.Translate(myReader["DisplayName"].ToString(),
                                TranslationTables.Mulls,
                                oAnswer.ID.ToString(),
                                "DisplayName",
                                m_bEnableTranslator,
                                m_oTranslator);
                        }

                        if (myReader["MullValue"] != DBNull.Value)
                        {
                            double tempValue = (double)myReader["MullValue"];
                            oAnswer.FloatValue = (float)tempValue;
                        }

                        // Each answer starts NotFiltered with no active product group, so results
                        // from the previous answer do not carry over.
                        eProductGroupObjectType = ProductVisibilityType.NotFiltered;
                        oAnswer.ActiveProductGroup = null;

                        // The order of these checks matters. First the value-level product-group
                        // filter runs. Next the window-set-to-mull filter runs, but only while the
                        // answer is still shown. Then the central entity rule replaces any earlier
                        // result. Finally the entity-and-value rule runs only while the answer is
                        // NotFiltered or ShowedByCentralizedProductRules.
                        if (bCheckProductGroupObject==true)
                        {

                            // One key object is rewritten for every answer and every check, so
                            // each SetData has to fully describe its lookup before the helper
                            // reads the key.
                            oProductGroupKey.SetData(
                                LinkedObjectsForProductGroups.MullAnswer,
                                oAnswer.ID
                                );
                            eProductGroupObjectType = m_oProductGroupHelper.GetObjectFilterType(ProductGroups, oProductGroupKey, m_gClientID, m_sBizSegmentCode, oAnswer);

                        }

                        // If the MullAnswer check already returned anything other than
                        // NotFiltered, this window-set link check is skipped and that earlier
                        // result stands.
                        if (bCheckProductGroupObjectFilter==true && eProductGroupObjectType == ProductVisibilityType.NotFiltered)
                        {
                            oProductGroupKey.SetData(
                                oProductGroupObjectType,
                                WSID,
                                oAnswer.ID
                                );
                            eProductGroupObjectType = m_oProductGroupHelper.GetObjectFilterType(ProductGroups, oProductGroupKey, m_gClientID, m_sBizSegmentCode, oAnswer);

                        }                        

                        // Load Central Rules by Entity without a value. These rules always apply to all values.
                        if (bCheckCentralRules_EntityToProdGrp)
                        {
                            // This key carries only the orientation's MullValue type and no IDs,
                            // so it gives the same rule result for every answer, and that result
                            // replaces any product-group result.
                            oProductGroupKey.SetData(eType == MullOrientations.Hmull ? LinkedObjectsForProductGroups.MullValueH : LinkedObjectsForProductGroups.MullValueV,
                                null,
                                null,
                                null,
                                null);
                            eProductGroupObjectType = oCentralRuleSet.DetermineObjectRuleFilterType(oProductGroupKey);
                        }

                        // Override any object only filtering with and Entity AND Value filter.
                        if ((eProductGroupObjectType == ProductVisibilityType.NotFiltered
                            || eProductGroupObjectType == ProductVisibilityType.ShowedByCentralizedProductRules)
                            && bCheckCentralRules_EntityAndValueToProdGrp)
                        {
                            // This key adds the answer ID, so a rule here can target a single mull
                            // value. Any result other than NotFiltered or
                            // ShowedByCentralizedProductRules skips this step and is kept.
                            oProductGroupKey.SetData(eType == MullOrientations.Hmull ? LinkedObjectsForProductGroups.MullValueAnswerH : LinkedObjectsForProductGroups.MullValueAnswerV,
                                null,
                                oAnswer.ID,
                                null,
                                null);
                            eProductGroupObjectType = oCentralRuleSet.DetermineObjectRuleFilterType(oProductGroupKey);
                        }

                        oAnswer.FilterType = eProductGroupObjectType;

                        // Visible is cast straight to int, so the column must be a non-null int. A
                        // non-zero value means visible.
                        oAnswer.Visible = Convert.ToBoolean((int)myReader["Visible"]);
                        if (myReader["MullType"] != DBNull.Value)
                        {
                            // MullType goes through Convert.ToInt32, so any numeric column type is
                            // accepted. A NULL falls back to Unknown.
                            oAnswer.mullType = (MullTypes)Convert.ToInt32(myReader["MullType"]);
                        }
                        else
                        {
                            oAnswer.mullType = MullTypes.Unknown;
                        }

                        // Unlike the dimension path, a missing or NULL BackendName falls back to
                        // the translated DisplayName, which can itself be unset.
                        try
                        {
                            if (myReader["BackendName"] != DBNull.Value)
                            {
                                oAnswer.BackendName = (string)myReader["BackendName"];
                            }
                            else
                            {
                                oAnswer.BackendName = oAnswer.DisplayName;
                            }
                        }
                        catch
                        {
                            oAnswer.BackendName = oAnswer.DisplayName;
                        }

                        // The help columns exist only from the MullHelpImages schema on. HelpImage
                        // is taken as stored, while HelpDescription is translated under its own
                        // field name.
                        if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.MullHelpImages)
                        {
                            if (myReader["HelpImage"] != DBNull.Value)
                            {
                                oAnswer.HelpImage = (string)myReader["HelpImage"];
                            }
                            if (myReader["HelpDescription"] != DBNull.Value)
                            {
                                oAnswer.HelpDescription = DataAccessStatic.Translate(myReader["HelpDescription"].ToString(),
                                    TranslationTables.Mulls,
                                    oAnswer.ID.ToString(),
                                    "HelpDescription",
                                    m_bEnableTranslator,
                                    m_oTranslator);
                            }
                        }
                        oMullAnswers.Add(oAnswer);
                    }
                    // The list replaces oMull.Answers even when it is empty.
                    oMull.Answers = oMullAnswers;
                }
            }
        }


        /// <summary>
        /// Returns a clone of the window set's mull for one orientation, loading and caching it the
        /// first time it is needed.
        /// </summary>
        private Mull GetWindowSetMullByOrientation(int WSID, MullOrientations eOrientation)
        {
            lock (m_sLocker)
            {
                // Get cached object reference only
                ZALDETIACacheGeneric<int, Mull> CacheAdapter = eOrientation == MullOrientations.Hmull ? m_HMullCache : m_VMullCache;
                Mull oMullInCache = CacheAdapter.GetData(WSID);
                // Only a miss touches the database. If the query returns no rows nothing is
                // cached, so every later call for that WSID queries again and returns null.
                if (oMullInCache is null)
                {
                    using (SqlConnection Connection = GetSQLConnection())
                    {
                        SqlCommand myCommand;
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtendedMulls)
                        {
                            bool bH = MullOrientations.Hmull == eOrientation;
                            string s = MullOrientations.Hmull.ToString();
                            s = bH ? "H" : "V";
                            myCommand = new SqlCommand("GetWindowSetMullByOrientation", Connection);
                            myCommand.CommandType = CommandType.StoredProcedure;
                            // The procedure receives the orientation as the string "H" or "V".
                            SqlParameter OrientationParam = new SqlParameter("@Orientation", SqlDbType.VarChar, 2);
                            OrientationParam.Value = s;
                            myCommand.Parameters.Add(OrientationParam);
                        }
                        else
                        {
                            // The inline SQL selects the maximum, the minimum and the question
                            // type of the requested orientation from the windowsets row.
                            myCommand = new SqlCommand("select " + (eOrientation == MullOrientations.Hmull ?
                                "MaximumHMull,MinimumHMull,HMullType" :
                                "MaximumVMull,MinimumVMull,VMullType") + " from windowsets where windowsetID = @WindowSetID"
                                , Connection);
                            myCommand.CommandType = CommandType.Text;
                        }

                        SqlParameter WSIDParam = new SqlParameter("@WindowSetID", SqlDbType.Int);
                        WSIDParam.Value = WSID;
                        myCommand.Parameters.Add(WSIDParam);

                        using (SqlDataReader MyReader = myCommand.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            // Each returned row builds a new Mull and stores it under the same
                            // WSID, so when there are several rows the last one is both cached and
                            // returned.
                            while (MyReader.Read())
                            {
                                // Variables for each iteration.
                                bool bUseProductGroupDates = m_oAppConfig is object && m_oAppConfig.UseProductGroupDates;
                                ProductGroupKey oProductGroupKey = bUseProductGroupDates ? new ProductGroupKey() : null;
                                oMullInCache = new Mull(eOrientation);

                                oMullInCache.MaxValue = (float)Convert.ToDouble(MyReader[0]);
                                oMullInCache.MinValue = (float)Convert.ToDouble(MyReader[1]);
                                oMullInCache.DisplayName = "Mull";
                                oMullInCache.ConvertUOM = true;

                                // Locked according to Paradigm should default to false.
                                oMullInCache.Locked = false;
                                oMullInCache.MullType = MullTypes.Unknown;
                                oMullInCache.MullTypeAnsweredBy = AnsweredBy.SpecSource;
                                oMullInCache.QuestionType = (MullQuestionTypes)MyReader[2];
                                oMullInCache.WSID = WSID;

                                // Answers must be loaded first, because the checks below read
                                // Answers.Count and Answers[0].
                                LoadMullAnswers(oMullInCache, WSID, eOrientation, bUseProductGroupDates, oProductGroupKey);

                                if (oMullInCache.QuestionType == MullQuestionTypes.FreeNumeric)
                                {
                                    // A free numeric mull starts at its minimum, so a MinValue of
                                    // 0.5 gives a Value of 0.5.
                                    oMullInCache.Value = oMullInCache.MinValue;
                                }
                                else if (oMullInCache.QuestionType == MullQuestionTypes.MultiChoiceNumeric)
                                {
                                    // A multi-choice mull defaults to the first answer in query
                                    // order and takes its FloatValue. With no answers, an H mull
                                    // is left with no current answer and no value set, while a V
                                    // mull either becomes AlignedWith or throws.
                                    if (oMullInCache.Answers.Count > 0)
                                    {
                                        oMullInCache.CurrentAnswer = oMullInCache.Answers[0];
                                        oMullInCache.Value = oMullInCache.CurrentAnswer.FloatValue;
                                        oMullInCache.AnsweredBy = AnsweredBy.SpecSource;
                                        oMullInCache.MullValueAnsweredBy = AnsweredBy.SpecSource;
                                    }
                                    else if (eOrientation == MullOrientations.Vmull)
                                    {
                                        // VMull, no answers
                                        if (m_oAppConfig.ShowAlignedWithMull)
                                        {
                                            oMullInCache.MullType = MullTypes.AlignedWith;
                                            oMullInCache.MullTypeAnsweredBy = AnsweredBy.SpecSource;
                                            oMullInCache.AnsweredBy = AnsweredBy.SpecSource;
                                        }
                                        else
                                        {
                                            // The exception leaves the lock and the using blocks
                                            // before AddData runs, so nothing is cached for this
                                            // WSID.
                                            throw new Exception("There are no available Mull Answers in this Windowset.");
                                        }
                                    }
                                }
                                // The cache stores this instance itself; callers receive a clone
                                // of it, never this object.
                                CacheAdapter.AddData(oMullInCache, WSID);
                            }
                        }
                    } // using
                }

                var oResult = oMullInCache;
                if (oResult is object)
                {
                    // Callers receive a clone with a fresh MullID, so repeated calls for the same
                    // WSID, as made by GetWindowSetVMulls, give distinct IDs.
                    oResult = (Mull)oResult.Clone();
                    oResult.MullID = Guid.NewGuid();
                }
                return oResult;
            }
        }

        /// <summary>
        /// Returns a copy of the horizontal mull of a window set.
        /// </summary>
        /// <param name="WSID">An integer specifying the index of a Windowset</param>
        /// <returns>A Mull object, or null if the window set has none</returns>
        public object GetWindowSetHMull(int WSID)
        {
            return GetWindowSetMullByOrientation(WSID, MullOrientations.Hmull);
        }

        /// <summary>
        /// Returns a copy of the vertical mull of a window set.
        /// </summary>
        /// <param name="WSID">An integer specifying the index of a Windowset</param>
        /// <returns>A Mull object, or null if the window set has none</returns>
        public object GetWindowSetVMull(int WSID)
        {
            return GetWindowSetMullByOrientation(WSID, MullOrientations.Vmull);
        }
        #endregion VMulls
		#endregion Mulls & GTMulls

		#region DimensionExtraFields
		public KeyValuePair<string,string>[] GetExtraFields(Guid id, QuestionExtraFieldType questionType)
		{
            // The query runs inside m_Retry.ExecuteWithRetry, which supplies the
            // OnDemandConnection the delegate uses in place of a connection from GetSQLConnection.
            return m_Retry.ExecuteWithRetry(new Func<FENMERO.ParadigmSqlRetry.OnDemandConnection, KeyValuePair<string,string>[]>(
                pplusConn => DataAccessStatic.GetExtraFields(this, pplusConn, id, questionType)));
        }

        public KeyValuePair<string, string>[] GetExtraFields(int questionIntID, QuestionExtraFieldType questionType)
        {
            return m_Retry.ExecuteWithRetry(new Func<FENMERO.ParadigmSqlRetry.OnDemandConnection, KeyValuePair<string, string>[]>(
                pplusConn => DataAccessStatic.GetExtraFields(this, pplusConn, questionIntID, questionType)));
        }

        /// <summary>
        /// This is an explicit interface implementation, so it can be reached only through an
        /// IInternalDataAccess reference.
        /// </summary>
        List<QuestionExtraField> IInternalDataAccess.GetExtraFields()
        {
            return m_Retry.ExecuteWithRetry(new Func<FENMERO.ParadigmSqlRetry.OnDemandConnection, List<QuestionExtraField>>(
                pplusConn => DataAccessStatic.GetExtraFields(this, pplusConn)));
        }

		public List<string> GetExtraFieldValues(string fieldName)
        {
            // Uses the same retry wrapper as the other extra-field lookups and passes this
            // instance to the static query along with the field name.
            return m_Retry.ExecuteWithRetry(new Func<FENMERO.ParadigmSqlRetry.OnDemandConnection, List<string>>(
                (pplusConn) =>
            {
                return DataAccessStatic.GetExtraFieldValues(pplusConn, fieldName, this);
            }));
        }
        #endregion DimensionExtraFields

        #region Groups

        [Obsolete]
        public System.Collections.ArrayList GetAllGroups()
        {
            // Returns a new empty list without touching the database, so callers get an empty
            // result rather than null.
            return new System.Collections.ArrayList();
        }

        #endregion Groups

        #region Standards

        [Obsolete]
        public ZALDETIA.CommonLibrary.ZALDETIAArrayList3 GetAllStandards(Guid GroupID)
        {
            // Returns an empty StandardList typed as ZALDETIAArrayList3, whatever GroupID is
            // passed.
            return new StandardList();
        }

        [Obsolete]
        public String GetStandardSerialization(Guid StandardID)
        {
            // Always returns an empty string for any StandardID.
            return string.Empty;
        }


        [Obsolete]
        public DataSet GetWindowSetStandards(int WindowSetID, int NumberWide)
        {
            // Returns an empty DataSet with no tables, so a caller that indexes Tables[0] gets an
            // exception.
            return new DataSet();
        }


        #endregion Standards

        #endregion IDataAccess Members
    }
}
