/*
 * Part of the RemoteDataAccess class: it answers catalog, question, answer, NFRC, translation and
 * product list lookups by querying the database on each call instead of reading an in-memory copy.
 * Most methods are thin wrappers that pass a connection to a DataAccessStatic routine. They get
 * that connection in one of two ways: by handing a lambda to m_Retry.ExecuteWithRetry, which
 * supplies it, or by opening one with GetSQLConnection inside a using block so it is disposed when
 * the call returns. Instance state such as the schema version, translator settings, brand, caches
 * and the NFRC column list is passed into those routines as arguments. The series family cache is
 * filled lazily on first use, and the A/B testing handlers stay inactive until
 * SetABTestCodeEvaluator is called.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.DoorModels;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.Data
{
    /// <summary>
    /// This is a "heavier" version of DataAccess designed to work with the ERP/BOM Generator.  Instead of
    /// loading the entire publishdata database into memory, this class fetches data (and caches it, if
    /// necessary) on demand.
    /// </summary>
    /// <remarks>NOTE: The DataAccess and RemoteDataAccess are largely, but not completely, parallel:
    /// if you add a method to one, you have to add it to the other.</remarks>        
    public partial class RemoteDataAccess : IInternalDataAccess
    {
        /// <summary>
        /// Reads the transformation-release rows from the centerpoint database into a
        /// TransformationPKInfoList. The query keeps only rows with ConfiguratorType 0 and
        /// IsTransformationRelease 1, so every returned item has IsTransformationRelease true.
        /// </summary>
        internal static TransformationPKInfoList GetTransformationPKInfo(SqlServerRetry centerPointRetry, ParadigmPlusAppConfig appConfig)
        {
            // With no retry helper there is no centerpoint connection to query, so an empty list
            // is returned rather than null, and callers can iterate the result without a null
            // check.
            if (centerPointRetry == null)
            {
                return new TransformationPKInfoList();
            }

            // The list is created inside the lambda so each run of the delegate starts from an
            // empty list and returns only the rows it read itself.
            return centerPointRetry.ExecuteWithRetry(centerpointConn =>
            {
                TransformationPKInfoList transformationPKInfo = new TransformationPKInfoList();
                const string commandText = "SELECT * FROM SynchronizedPKBrandVersionInfo WHERE ConfiguratorType = 0 AND IsTransformationRelease = 1";
                using (IDbCommand pkInfoCommand = centerpointConn.CreateCommand())
                {
                    pkInfoCommand.CommandType = CommandType.Text;
                    pkInfoCommand.CommandText = commandText;
                    // The timeout comes from the passed-in appConfig rather than instance state,
                    // because this method is static.
                    pkInfoCommand.CommandTimeout = appConfig.CommandTimeOut;

                    using (IDataReader pkInfoReader = pkInfoCommand.ExecuteReader())
                    {
                        while (pkInfoReader.Read())
                        {
                            TransformationPKInfo pkInfo = new TransformationPKInfo();
                            // Convert.ToInt32 accepts any numeric column type the reader returns,
                            // such as a smallint or bigint holding 3.
                            pkInfo.PKVersion = Convert.ToInt32(pkInfoReader["PKVersion"]);
                            pkInfo.BrandID = Convert.ToInt32(pkInfoReader["BrandID"]);
                            pkInfo.IsTransformationRelease = Convert.ToBoolean(pkInfoReader["IsTransformationRelease"]);
                            // DateReleased is unboxed directly, so a DBNull or a non-DateTime
                            // value in that column throws InvalidCastException and aborts the
                            // whole read.
                            pkInfo.DateReleased = (DateTime)pkInfoReader["DateReleased"];

                            transformationPKInfo.Add(pkInfo);
                        }
                    }
                }
                
                return transformationPKInfo;
            });
        }

        /// <summary>
        /// Returns the m_oAvailableDiscounts field as it is currently held; no query is made here.
        /// </summary>
        public DiscountInfoList GetAvailableDiscounts()
        {
            return m_oAvailableDiscounts;
        }

        public List<string> GetAssociatedProductGroups(int wsid, int[] treeIDs)
        {
            // The final null argument is passed through unchanged to
            // DataAccessStatic.GetAssociatedProductGroups.
            return m_Retry.ExecuteWithRetry(conn => DataAccessStatic.GetAssociatedProductGroups(wsid, treeIDs, conn, null));
        }

        /// <summary>
        /// Loads all the translations data from the database into memory
        /// </summary>
        public void LoadTranslationsData()
        {            
            // Opens a connection directly rather than through m_Retry; the using block disposes it
            // after the load finishes or throws.
            using (IDbConnection pplusConn = GetSQLConnection())
            {                
                DataAccessStatic.LoadPriceModsTranslations(pplusConn, true);
            }
        }

        /// <summary>
        /// This method will determine what the centrallized product filteringrule is.
        /// It will use whichever is the most specific rule between WindowSets and Series
        /// </summary>
        /// <param name="iWindowSet">NID for a windowset</param>
        /// <param name="iSeriesID">NID for a series</param>
        public bool DetermineCPRFForWindowsetOrSeries(int? iWindowSet, int? iSeriesID)
        {
            // Only a removal by the centralized rules counts as true. Every other FilteringTypes value
            // maps to false.
            return DataAccessStatic.DetermineCPRFForWindowsetOrSeries(iWindowSet, iSeriesID, CentralizedProductFilterRules).Equals(FilteringTypes.RemovedByCentralizedProductRules);
        }

        /// <summary>
        /// Return the version of the public database
        /// </summary>
        public int GetPublishVersion()
        {
            // Returning from inside the using block still disposes the connection before the
            // caller receives the version number.
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetPublishVersion(m_eCurrentSchemaVersion, pplusConn);
            }
        }

        public InTreeList GetProductCategories(int catalogLevelProductCategoryID)
        {
            // The instance itself is passed along so the static routine can call back into this
            // data access object.
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetProductCategories(pplusConn, catalogLevelProductCategoryID, this));
        }

        public int? GetDefaultStepSetID()
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                // Returns null when the static routine finds no default step set; the int? return
                // type allows that.
                return DataAccessStatic.GetDefaultStepSetID(pplusConn);
            }
        }

        public NameIDList GetStepSetNames()
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                // The schema version is passed because the routine's query depends on which schema
                // the database has.
                return DataAccessStatic.GetStepSetNames(pplusConn, m_eCurrentSchemaVersion);
            }
        }

        public AvailableStepSetInformation GetStepSetInformation(int stepSetID)
        {
            // The result is held in a local so the connection is disposed by the using block
            // before the value is returned.
            AvailableStepSetInformation asinfo = null;
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                // The current brand and translator settings are passed so the returned step set
                // information matches the active brand and language.
                asinfo = DataAccessStatic.GetStepSetInformation(stepSetID, pplusConn, CurrentBrandID, m_bEnableTranslator, m_oTranslator);
            }
            return asinfo;
        }

        public Guid? GetQuestionGroupForWindowQuestion(Guid questionId)
        {
            // Returns null when the static routine finds no group for the question id; the Guid?
            // return type allows that.
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetQuestionGroupForWindowQuestion(pplusConn, questionId, this));
        }

        public NameGuidValueList GetWindowQuestionGroups()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowQuestionGroups(pplusConn, this));
        }

        public NameGuidValueList GetWindowQuestions(Guid groupId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowQuestions(pplusConn, groupId, this));
        }
        
        public NameGuidValueList GetWindowAnswers(Guid questionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowAnswers(pplusConn, questionId, this));
        }

        public ZALDETIA.CommonLibrary.CentralizedProductFiltering.SeriesWindowSetInfoList GetSeries()
        {
            // Unlike the question and answer lookups, this call does not pass the instance, only
            // the connection.
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetSeries(pplusConn));
        }

        public NameGuidValueList GetWrappingQuestionGroups()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWrappingQuestionGroups(pplusConn, this));
        }

        public NameGuidValueList GetWrappingQuestions(Guid groupId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWrappingQuestions(pplusConn, groupId, this));
        }

        public NameGuidValueList GetWrappingAnswers(Guid wrappingQuestionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWrappingAnswers(pplusConn, wrappingQuestionId, this));
        }

        public Guid? GetQuestionGroupForWrappingQuestion(Guid questionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetQuestionGroupForWrappingQuestion(pplusConn, questionId, this));
        }

        public NameGuidValueList GetWindowsetQuestions()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowsetQuestions(pplusConn, this));
        }

        public NameGuidValueList GetWindowsetAnswers(Guid questionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowsetAnswers(pplusConn, questionId, this));
        }

        public NameGuidValueList GetGrilleAppQuestions()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetGrilleAppQuestions(pplusConn, this));
        }

        public NameGuidValueList GetGrilleAppAnswers(Guid questionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetGrilleAppAnswers(pplusConn, questionId, this));
        }

        public NameIDList GetGrilleApps()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetGrilleApps(pplusConn));
        }

        public NameIDList GetGrillePatterns()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetGrillePatterns(pplusConn));
        }

        /// <summary>
        /// The orientation value is forwarded unchanged to choose which mulls are listed.
        /// </summary>
        public NameIDList GetMulls(int orientation)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetMulls(pplusConn, orientation));
        }

        public NameGuidValueList GetMullValues()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetMullValues(pplusConn, this));
        }

        public NameIDList GetMullExtensibleQuestions()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetMullExtensibleQuestions(pplusConn));
        }

        /// <summary>
        /// Mull extensible questions and answers use int ids, while the window and wrapping lookups
        /// above use Guid ids.
        /// </summary>
        public NameIDList GetMullExtensibleAnswers(int questionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetMullExtensibleAnswers(pplusConn, questionId));
        }

        public NameGuidValueList GetWindowDimensions()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowDimensions(pplusConn, this));
        }

        public NameGuidValueList GetWindowDimensionAnswers(Guid windowDimensionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowDimensionAnswers(pplusConn, windowDimensionId, this));
        }

        public NameGuidValueList GetWindowsetDimensions()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowsetDimensions(pplusConn, this));
        }

        public NameGuidValueList GetWindowsetDimensionAnswers(Guid dimensionId)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetWindowsetDimensionAnswers(pplusConn, dimensionId, this));
        }

        public InTreeList GetProductTree()
        {
            return m_Retry.ExecuteWithRetry(pplusConn => DataAccessStatic.GetProductTree(pplusConn));
        }

        /// <summary>
        /// Looks up NFRC ratings for one set of field values, consulting NFRC_Cache before the
        /// database, and reports whether a match was found.
        /// </summary>
        public bool GetNFRCValues(Dictionary<NFRCFields, string> dFields, out float UFactor, out float CR, out float SHGC, out float VT, out string extraFields, out string CPD)
        {
            // Out parameters cannot be captured inside a lambda, so the values are written to
            // these locals first and copied to the out parameters after the call. The initial
            // values are needed because the compiler cannot see that the lambda assigns them.
            float UFactorTemp = 0;
            float CRTemp = 0;
            float SHGCTemp = 0;
            float VTTemp = 0;
            string extraFieldsTemp = string.Empty;
            string CPDTemp = string.Empty;

            // m_oNFRCRatingsDynamicTableColumnList is a field, so it can be passed by ref from
            // inside the lambda. Whatever column list the routine builds there is kept for later
            // calls on this instance.
            bool toReturn = m_Retry.ExecuteWithRetry(connection =>
                DataAccessStatic.GetNFRCRatingsValuesUsingCacheFirstImplementation(connection, dFields, NFRC_Cache, ref m_oNFRCRatingsDynamicTableColumnList, true,
                out UFactorTemp, out CRTemp, out SHGCTemp, out VTTemp, out extraFieldsTemp, out CPDTemp, m_iPKVersion));

            // These assignments run only when ExecuteWithRetry returns normally; if it throws, the
            // exception propagates and the out parameters are never assigned.
            UFactor = UFactorTemp;
            CR = CRTemp;
            SHGC = SHGCTemp;
            VT = VTTemp;
            extraFields = extraFieldsTemp;
            CPD = CPDTemp;
            return toReturn;
        }

        public Dictionary<TipToTipTypes, string> GetCallSizeGridHeaders()
        {
            // The translator settings are passed so the returned header texts can be translated.
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetCallSizeGridHeaders(m_eCurrentSchemaVersion, pplusConn, m_bEnableTranslator, m_oTranslator);
            }
        }

        public bool UsesCallSizeGridForWindow(string shortDescription)
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                // The first argument is passed as null; only the schema version, connection and
                // short description select the result.
                return DataAccessStatic.UsesCallSizeGridForWindow(null, m_eCurrentSchemaVersion, pplusConn, shortDescription);
            }
        }

        public bool UsesCallSizeGridForWindowset(string shortDescription)
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.UsesCallSizeGridForWindowset(null, m_eCurrentSchemaVersion, pplusConn, shortDescription);
            }
        }

        public ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> LoadLook(Guid layoutAnswerID)
        {
            // Looks need schema version 78 or later and AllowLooks enabled in the app config. For
            // example, schema 77 returns null even when looks are allowed, so callers must handle
            // a null result.
            if ((int)m_eCurrentSchemaVersion < 78 || !m_oAppConfig.AllowLooks)
            {
                return null;
            }
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                // GetLibrary(this) builds the library argument from this instance before the look
                // is loaded.
                return DataAccessStatic.LoadLook(layoutAnswerID, pplusConn, DataAccessStatic.GetLibrary(this));
            }
        }

        public List<IStandardSizeRecommendationAward> LoadAwards()
        {
            // Awards require a higher schema than looks: version 81. At schema 79 LoadLook can
            // return data while this returns null.
            if ((int)m_eCurrentSchemaVersion < 81 || !m_oAppConfig.AllowLooks)
            {
                return null;
            }
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.LoadAwards(pplusConn, ConfiguratorImagesPath, m_bEnableTranslator, m_oTranslator);
            }
        }

        /// <summary>
        /// Returns the NFRC entries that match the given field infos, up to
        /// ReturnAmbiguousEntriesLimit. Ambiguous reports whether the match was ambiguous.
        /// </summary>
        public List<NFRCAnswerValues> GetNFRCValues(Dictionary<NFRCFields, NFRCFieldInfo> dFields, int ReturnAmbiguousEntriesLimit, out bool Ambiguous)
        {
            // This is a local for the same reason as in the other overload: an out parameter
            // cannot be assigned from inside the lambda.
            bool AmbiguousTemp = false;
            List<NFRCAnswerValues> toReturn = m_Retry.ExecuteWithRetry(connection =>
                DataAccessStatic.GetNFRCRatingsValuesUsingCacheCurrentImplementation(connection, dFields, NFRC_Cache, ref m_oNFRCRatingsDynamicTableColumnList, true, ReturnAmbiguousEntriesLimit, out AmbiguousTemp, m_iPKVersion));
            Ambiguous = AmbiguousTemp;
            return toReturn;            
        }

        /// <summary>
        /// Translates the specified message using the default translation table and the
        /// translation column defined for the translation table.
        /// </summary>
        /// <param name="keyColumnValue">The key column value used to lookup the translation</param>
        /// <param name="translationTable">The translation table into which to lookup the value</param>
        [Obsolete("You should use the overloaded method which requires to pass in key column and translate column parameters")]
        public string TranslateMessage(string keyColumnValue, TranslationTables translationTable)
        {
            // Translation happens only when a translator exists and the table defines exactly one
            // translation column. With zero or several columns the default column would be
            // undefined, so keyColumnValue is returned unchanged.
            if (m_oTranslator != null)
            {
                List<string> columns = Translator.GetTranslationColumnsForTable(translationTable);
                if (columns != null && columns.Count == 1)
                {
                    string defaultColumn = columns[0];
                    // keyColumnValue is used both as the text to fall back on and as the lookup
                    // key. For example, key "Close" with a single column "Text" looks up "Close"
                    // in that column and returns "Close" if no translation exists.
                    return DataAccessStatic.Translate(keyColumnValue, translationTable, keyColumnValue, defaultColumn, m_bEnableTranslator, m_oTranslator);
                }
            }

            return keyColumnValue;
        }

        /// <summary>
        /// Translates the specified message using the default translation table and the
        /// translation column defined for the translation table.
        /// </summary>
        /// <param name="defaultValue">The default value to be translated</param>
        /// <param name="keyColumnValue">The value of the column that uniquely identifies the item to translate</param>
        /// <param name="translationTable">The translation table into which to look up the value</param>
        /// <param name="toTranslateColumnName">The name of the column to translate</param>
        public string TranslateMessage(string defaultValue, string keyColumnValue, TranslationTables translationTable, string toTranslateColumnName)
        {
            // m_bEnableTranslator is not checked here; it is passed to Translate along with the
            // translator, and only a null translator short-circuits to defaultValue.
            if (m_oTranslator != null)
            {
                return DataAccessStatic.Translate(defaultValue, translationTable, keyColumnValue, toTranslateColumnName, m_bEnableTranslator, m_oTranslator);
            }

            return defaultValue;
        }

        public string GetStandardPKMessageTranslation(int messageId, string defaultValue)
        {
            // The numeric id becomes the key string, so messageId 42 is looked up as "42" in the
            // DisplayMessage column of StandardPKMessages.
            return TranslateMessage(defaultValue, messageId.ToString(), TranslationTables.StandardPKMessages, "DisplayMessage");
        }

        /// <summary>
        /// This is only used for SQL Data access by DataWizard to look up layer ID by name
        /// </summary>
        public string GetLayerIDByName(string displayName)
        {
            // Stays empty when the schema is older than 74 or no row has a non-null ID, so callers
            // receive an empty string rather than null in both cases.
            string layerId = string.Empty;

            if ((int)m_eCurrentSchemaVersion >= 74)
            {
                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    // The display name is sent as a parameter rather than concatenated into the
                    // SQL. The parameter name in the text and in the SqlParameter must match
                    // exactly.
                    SqlCommand cmd = 
                        new SqlCommand("SELECT ID FROM StandardPKMessages WHERE DisplayMessage = @DisplayMsssage", pplusConn) { CommandType = CommandType.Text };
                    SqlParameter sqlParam =
                        new SqlParameter("@DisplayMsssage", SqlDbType.NVarChar, 255) { Value = displayName };

                    cmd.Parameters.Add(sqlParam);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // Rows are read only until the first non-null ID, which is returned at
                        // once; when several rows share the display name, the others are ignored.
                        while (reader.Read())
                        {
                            if (reader["ID"] != DBNull.Value)
                            {
                                return reader["ID"].ToString();
                            }
                        }
                    }
                }
            }
            return layerId;
        }

        public string GetSeriesImage(int iWindowsetID, out int iSeriesID)
        {            
            // iSeriesID is assigned by the static routine, so it has a value whenever this method
            // returns normally.
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetSeriesImage(pplusConn, iWindowsetID, out iSeriesID, m_eCurrentSchemaVersion);
            }
        }

        /// <summary>
        /// The first call of this method or GetAllSeriesFamilies loads every series family into
        /// m_oSeriesFamilyCache with one query; later calls reuse that dictionary without querying.
        /// </summary>
        public Template GetSeriesFamily(int seriesFamilyID)
        {
            if (m_oSeriesFamilyCache == null)
            {
                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    m_oSeriesFamilyCache = DataAccessStatic.GetSeriesFamilyCache(pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);
                }
            }

            Template seriesFamily = null;
            // TryGetValue leaves seriesFamily null for an unknown id, so a missing family yields
            // null rather than an exception.
            m_oSeriesFamilyCache.TryGetValue(seriesFamilyID, out seriesFamily);
            return seriesFamily;
        }

        public IEnumerable<Template> GetAllSeriesFamilies()
        {
            // Shares the same lazy load as GetSeriesFamily, so whichever method is called first
            // fills the cache for both.
            if (m_oSeriesFamilyCache == null)
            {
                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    m_oSeriesFamilyCache = DataAccessStatic.GetSeriesFamilyCache(pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);
                }
            }

            // Returns the dictionary's live Values collection, not a snapshot.
            return m_oSeriesFamilyCache.Values;
        }

        public int GetSeriesFamilyIDForWindowSet(int windowsetID)
        {           
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetSeriesFamilyIDForWindowSet(pplusConn, m_eCurrentSchemaVersion, windowsetID);
            }
        }

        public string GetLocalSqlToAccessDBFullPath(string sqlToAccessDbRelativePath)
        {
            // Combines the relative path with m_oAppConfig and m_sAppMDBPath to produce a local
            // path; no connection is opened.
            return DataAccessStatic.GetLocalSqlToAccessDBFullPath(sqlToAccessDbRelativePath, m_oAppConfig, m_sAppMDBPath);
        }

        public IDbConnection GetLocalSQLToAccessDBConnection(string sqlToAccessDbRelativePath, string sqlToAccessPasswordAccessKey)
        {
            // The returned connection is not disposed here, so the caller owns it and must dispose
            // it.
            return DataAccessStatic.GetLocalSQLToAccessDBConnection(
                sqlToAccessDbRelativePath, sqlToAccessPasswordAccessKey, m_oAppConfig, m_sAppMDBPath);
        }

        #region ABTesting

        /// <summary>
        /// Opaque state supplied by the caller of SetABTestCodeEvaluator and passed back unchanged
        /// to each handler call.
        /// </summary>
        private object ABTestingEvalutatorState { get; set; }
        private IsTestCodeActiveHandler ABTestingTestCodeHandler { get; set; }
        private IsActionCodeActiveHandler ABTestingActionCodeHandler { get; set; }

        /// <summary>
        /// Until this is called, both handlers are null and every test and action code check
        /// returns false. Calling it again replaces all three values together.
        /// </summary>
        public void SetABTestCodeEvaluator(object evalutatorState,
            IsTestCodeActiveHandler testCodeHandler, IsActionCodeActiveHandler actionCodeHandler)
        {
            ABTestingEvalutatorState = evalutatorState;
            ABTestingTestCodeHandler = testCodeHandler;
            ABTestingActionCodeHandler = actionCodeHandler;
        }

        public bool IsTestCodeActive(IProductDefinition windowset, IProductDefinition window, string testCode)
        {
            // The && short-circuits, so a missing handler is never invoked and the check simply
            // returns false.
            return (ABTestingTestCodeHandler != null
                && ABTestingTestCodeHandler(ABTestingEvalutatorState, windowset, window, testCode));
        }

        public bool IsActionCodeActive(IProductDefinition windowset, IProductDefinition window, string actionCode)
        {
            // This works like IsTestCodeActive but uses the action code handler, which is set
            // independently and may be null while the other is not.
            return (ABTestingActionCodeHandler != null
                && ABTestingActionCodeHandler(ABTestingEvalutatorState, windowset, window, actionCode));
        }

        #endregion

        /// <summary>
		/// Gets a Door Model object populated with all data (excluding Presets)
		/// necessary to build and reconstruct the Door Model object from XML.  We
		/// do not include the presets here because those are loaded separately by
		/// the DataWizard.
		/// </summary>
		/// <param name="backendName">The row in the Door Models table that we want to fetch from the database.
		/// This parameter can simply be a hardcoded string, if we only want to support one "Door Model" type at this time.</param>
        /// <param name="loadPresets">Whether to load the presets for the door model.</param>
        public DoorModel GetDoorModel(string backendName, bool loadPresets)
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                // The null argument and loadPresets are passed through; translator settings are
                // included so door model texts can be translated.
                return DataAccessStatic.GetDoorModel(
                    pplusConn, null, m_eCurrentSchemaVersion, backendName, loadPresets,
                    m_bEnableTranslator, m_oTranslator);
            }
        }

        public List<ProductListInfo> GetProductLists()
        {
            // Passes brand, translator, cache and client context to the static routine, so the
            // result depends on this instance's current settings as well as the database.
            return m_Retry.ExecuteWithRetry(conn =>
                DataAccessStatic.GetProductLists(
                    conn, CurrentBrandID, m_bEnableTranslator, m_oTranslator, ConfiguratorImagesRelativePath,
                    m_eCurrentSchemaVersion, null, m_oCache, m_oCacheSettings, oClientInfo, oUser, m_eWebContext)
            );
        }

        /// <summary>
        /// Loads the tiles and questions of one product list, then drops tiles according to the
        /// filtered windowset ids. Both outputs are always assigned, even when the list is empty.
        /// </summary>
        public void LoadProductList(int productListID, string productListTileBackendName,
            out List<ProductListTile> tiles, out List<ProductListQuestion> questions)
        {
            // These locals are initialized because out parameters cannot be assigned inside the
            // lambda and the compiler cannot see that the lambda runs.
            List<ProductListTile> tilesTemp = new List<ProductListTile>();
            List<ProductListQuestion> questionsTemp = new List<ProductListQuestion>();
            
            m_Retry.ExecuteWithRetry((FENMERO.ParadigmSqlRetry.OnDemandConnection conn) =>
            {
                DataAccessStatic.LoadProductListUnfiltered(productListID, productListTileBackendName,
                    out tilesTemp, out questionsTemp, conn, null, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings,
                    m_bEnableTranslator, m_oTranslator, m_iCurrentBrandID, m_sConfiguratorImagesRelativePath);

                // a wee tedious, but preform the CFRF outside of the backend layer
                if (tilesTemp.Count > 0)
                {
                    // fetch a complete hashset of CFRF specific windowsets
                    var filteredWindowsets = GetFilteredWindowSetIDs();

                    // then remove any tile for non-CFRF specific windowsets
                    if (filteredWindowsets != null && filteredWindowsets.Count > 0)
                    {
                        // A tile is removed when every one of its windowset ids is in the filtered
                        // set. With filtered ids {5, 7}, a tile with {5, 7} is removed, one with
                        // {5, 9} is kept, and one with no ids is removed because Any over an empty
                        // list is false.
                        tilesTemp.RemoveAll(t => !t.WindowSetIds.Any(w => !filteredWindowsets.Contains(w)));
                    }
                }

            });
                    
            // break off references
            tiles = tilesTemp;
            // The questions come back exactly as loaded; only tiles are filtered.
            questions = questionsTemp;
        }

        public HashSet<int> GetProductListTilesMatchingKeywordText(int productListId, string textToMatch)
        {
            // Returns the set of tile ids whose keyword text matches textToMatch. Unlike
            // LoadProductList, no windowset filtering is applied here, so the set may contain
            // tiles that LoadProductList removes.
            return m_Retry.ExecuteWithRetry(conn => DataAccessStatic.GetProductListTilesMatchingKeywordText(
                productListId, textToMatch, conn,
                null, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oCache, m_oCacheSettings));
        }
    }
}
