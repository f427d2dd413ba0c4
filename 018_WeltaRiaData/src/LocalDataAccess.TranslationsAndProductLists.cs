using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using WeltaRia.DoorModels;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SqlTypes;
using System.Linq;
using System.Runtime.Caching;
using FENMERO.ParadigmSqlRetry;
using WeltaRia.Data.Cache;

namespace WeltaRia.Data;

// Ignore Spelling: Icq Pplus

/// <summary>
/// Manages all interactions with database tables
/// </summary>
/// <remarks>Implements <see cref="WeltaRia.Data.IInternalDataAccess" /></remarks>
/// Modification Notes: Instead of directly using the Hashtabale in the data access create a Cache object and use it
/// instead that way the rest of the code calling it doesn't know that we are using a specific caching method. Will make
/// in the future easier to improve caching inside the data classes.

public partial class LocalDataAccess
   : IAppDataAccess,
     IInternalDataAccess,
     IDataAccess,
     ICloneable,
     IDisposable
{
   #region GetNFRCValues

   public List<NFRCAnswerValues> GetNFRCValues(Dictionary<NFRCFields, NFRCFieldInfo> dFields,
                                               int ReturnAmbiguousEntriesLimit,
                                               out Boolean Ambiguous)
   {
      // The connection is wrapped in a using block, so it is disposed as soon as the lookup
      // returns.
      using (var connection = new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn, false))
      {
         // m_oNFRCRatingsDynamicTableColumnList is passed by ref, so the static helper can set or
         // replace the column list stored on this instance. Ambiguous is set by the helper, and
         // the entries limit caps how many ambiguous rows come back.
         return DataAccessStatic.GetNFRCRatingsValuesUsingCacheCurrentImplementation(connection,
            dFields, NFRC_Cache, ref m_oNFRCRatingsDynamicTableColumnList,
            false, ReturnAmbiguousEntriesLimit, out Ambiguous, m_iPKVersion);
      }
   }

   #endregion GetNFRCValues

   /// <summary>
   ///  Translates display text from one language to another.
   /// </summary>
   /// <param name="keyColumnValue"></param>
   /// <param name="translationTable"></param>
   /// <returns></returns>
   [Obsolete(
      "You should use the overloaded method which requires to pass in key column and translate column parameters",
      false)]
   ///Modification Notes: TranslateMessage should call the Translator's TranslateMessage function instead of Translator's cache. Translator
   ///should call ChildBrands cache to do the translation.
   public string TranslateMessage(string keyColumnValue, TranslationTables translationTable)
   {
      if (m_oTranslator != null)
      {
         List<string> columns = Translator.GetTranslationColumnsForTable(translationTable);
         // Only a table with exactly one translation column is translated. With zero or several
         // columns, or when no translator is set, the key text itself comes back unchanged.
         if (columns != null && columns.Count == 1)
         {
            string translateKeyColumn = columns[0];
            // This is wrong since we do not know which column is the translation key, and it is different for different tables.
            // HardwareGroup is ID, while other tables could have different columns, including last translate column.
            return DataAccessStatic.Translate(keyColumnValue, translationTable, keyColumnValue, translateKeyColumn,
               m_bEnableTranslator, m_oTranslator);
         }
      }

      return keyColumnValue;
   }

   /// <summary>
   /// Translate display text from one language to another.
   /// </summary>
   /// <param name="defaultValue"></param>
   /// <param name="keyColumnValue"></param>
   /// <param name="translationTable"></param>
   /// <param name="toTranslateColumnName"></param>
   /// <returns></returns>
   ///Modification Notes: TranslateMessage should call the Translator's TranslateMessage function instead of Translator's cache. Translator
   ///should call ChildBrands cache to do the translation.
   public string TranslateMessage(string defaultValue,
                                  string keyColumnValue, TranslationTables translationTable,
                                  string toTranslateColumnName)
   {

      // Without a translator the default text is returned. Translation is never attempted,
      // whatever m_bEnableTranslator says.
      if (m_oTranslator != null)
      {
         return DataAccessStatic.Translate(defaultValue, translationTable, keyColumnValue, toTranslateColumnName,
            m_bEnableTranslator, m_oTranslator);
      }

      return defaultValue;

   }

   public string GetStandardPKMessageTranslation(int messageId, string defaultValue)
   {
      // The message ID is turned into text because translation keys are strings. Example: message
      // 42 is looked up under key "42" in StandardPKMessages.DisplayMessage.
      return TranslateMessage(defaultValue, messageId.ToString(),
         TranslationTables.StandardPKMessages, "DisplayMessage");
   }

   /// <summary>
   /// Returns a LayerID for an action type text
   /// </summary>
   /// <param name="displayName">Action type display text</param>
   /// <returns>LayerID matching the action type provided</returns>
   public string GetLayerIDByName(string displayName)
   {
      string isMsgId = string.Empty;

      // Schemas older than version 74 skip the query and always return an empty string.
      if (m_eCurrentSchemaVersion >= DBSchemaVersions.UITranslations)
      {
         string selectStr = "SELECT ID FROM StandardPKMessages WHERE DisplayMessage = @DisplayMsssage";
         using (var cmd = DBFactory.GetCommand(m_ProviderType, selectStr, pplusConn))
         {
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@DisplayMsssage", displayName));

            using (var reader = cmd.ExecuteReader())
            {
               // Rows with a null ID are skipped. The first non-null ID is returned, so when
               // several messages share the same display text, the one the reader yields first
               // wins.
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

      // An empty string, not null, means no match or an unsupported schema.
      return isMsgId;
   }

   /// <summary>
   ///   Gets the series image.
   /// </summary>
   /// <param name="iWindowsetID">The i windowset identifier.</param>
   /// <param name="iSeriesID">The i series identifier.</param>
   /// <returns></returns>
   public string GetSeriesImage(int iWindowsetID, out int iSeriesID)
   {
      return DataAccessStatic.GetSeriesImage(pplusConn, iWindowsetID, out iSeriesID, m_eCurrentSchemaVersion);
   }

   /// <summary>
   /// Gets the series family.
   /// </summary>
   /// <param name="seriesFamilyID">The series family identifier.</param>
   /// <returns></returns>
   public Template GetSeriesFamily(int seriesFamilyID)
   {
      // The series family cache is filled on first use and then reused for the life of this
      // instance. Later database changes are not seen until it is reset.
      if (m_oSeriesFamilyCache == null)
      {
         m_oSeriesFamilyCache = DataAccessStatic.GetSeriesFamilyCache(pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);
      }
      Template returnSeriesFamily = null;
      // An unknown ID gives null rather than throwing, because TryGetValue leaves the out value at
      // its default.
      m_oSeriesFamilyCache.TryGetValue(seriesFamilyID, out returnSeriesFamily);
      return returnSeriesFamily;
   }

   public IEnumerable<Template> GetAllSeriesFamilies()
   {
      if (m_oSeriesFamilyCache == null)
      {
         m_oSeriesFamilyCache = DataAccessStatic.GetSeriesFamilyCache(pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);
      }

      // This returns the live Values collection of the cache, not a copy.
      return m_oSeriesFamilyCache.Values;
   }

   public int GetSeriesFamilyIDForWindowSet(int windowsetID)
   {
      return DataAccessStatic.GetSeriesFamilyIDForWindowSet(pplusConn, m_eCurrentSchemaVersion, windowsetID);
   }

   public string GetLocalSqlToAccessDBFullPath(string sqlToAccessDbRelativePath)
   {
      return DataAccessStatic.GetLocalSqlToAccessDBFullPath(sqlToAccessDbRelativePath, m_oAppConfig, m_sAppMDBPath);
   }

   public IDbConnection GetLocalSQLToAccessDBConnection(string sqlToAccessDbRelativePath,
                                                          string sqlToAccessPasswordAccessKey)
   {
      return DataAccessStatic.GetLocalSQLToAccessDBConnection(sqlToAccessDbRelativePath,
         sqlToAccessPasswordAccessKey, m_oAppConfig, m_sAppMDBPath);
   }

   #region A/B Testing

   private object ABTestingEvalutatorState { get; set; }
   private IsTestCodeActiveHandler ABTestingTestCodeHandler { get; set; }
   private IsActionCodeActiveHandler ABTestingActionCodeHandler { get; set; }

   /// <summary>
   /// Each handler is called with the evaluator state stored here, so the state and the handlers
   /// should be set together in one call.
   /// </summary>
   public void SetABTestCodeEvaluator(object evalutatorState, IsTestCodeActiveHandler testCodeHandler,
      IsActionCodeActiveHandler actionCodeHandler)
   {
      this.ABTestingEvalutatorState = evalutatorState;
      this.ABTestingTestCodeHandler = testCodeHandler;
      this.ABTestingActionCodeHandler = actionCodeHandler;
   }

   public bool IsTestCodeActive(IProductDefinition windowset, IProductDefinition window, string testCode)
   {
      // With no handler registered, every test code counts as inactive.
      return ABTestingTestCodeHandler != null && ABTestingTestCodeHandler(ABTestingEvalutatorState, windowset, window, testCode);
   }

   public bool IsActionCodeActive(IProductDefinition windowset, IProductDefinition window, string actionCode)
   {
      // With no handler registered, every action code counts as inactive.
      return ABTestingActionCodeHandler != null && ABTestingActionCodeHandler(this.ABTestingEvalutatorState, windowset, window, actionCode);
   }

   #endregion

   public DoorModel GetDoorModel(string backendName, bool loadPresets)
   {
      return DataAccessStatic.GetDoorModel(pplusConn, m_ProviderType, m_eCurrentSchemaVersion, backendName, loadPresets, m_bEnableTranslator, m_oTranslator);
   }

   public List<ProductListInfo> GetProductLists()
   {
      // The OnDemandConnection made here is not disposed in this method, unlike the one in
      // GetNFRCValues.
      return DataAccessStatic.GetProductLists(new OnDemandConnection(pplusConn, false), CurrentBrandID, m_bEnableTranslator, m_oTranslator, ConfiguratorImagesRelativePath,
         m_eCurrentSchemaVersion, m_ProviderType, m_oCache, m_oCacheSettings, oClientInfo, oUser, m_eWebContext);
   }

   /// <summary>
   /// Gets a ProductList with all it's child tiles and header images.
   /// </summary>
   /// <param name="productListID">The product list identifier.</param>
   /// <param name="productListTileBackendName">Name of the product list tile backend.</param>
   /// <param name="tiles"></param>
   /// <param name="questions"></param>
   public void LoadProductList(int productListID, string productListTileBackendName, out List<ProductListTile> tiles, out List<ProductListQuestion> questions)
   {
      DataAccessStatic.LoadProductListUnfiltered(productListID, productListTileBackendName, out tiles, out questions, new OnDemandConnection(pplusConn, false), m_ProviderType, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings,
         m_bEnableTranslator, m_oTranslator, m_iCurrentBrandID, m_sConfiguratorImagesRelativePath);

      // When the load yields no tiles, the filter lookup is skipped entirely.
      if (tiles.Count != 0)
      {
         var windowsetFilter = GetFilteredWindowSetIDs();
         // A null or empty filter leaves every loaded tile in place.
         if (windowsetFilter != null && windowsetFilter.Count > 0)
         {
            // Remove tiles whose window set IDs are all in the filter
            tiles.RemoveAll(t => !t.WindowSetIds.Any(w => !windowsetFilter.Contains(w)));
         }
      }
   }

   public HashSet<int> GetProductListTilesMatchingKeywordText(int productListId, string textToMatch)
   {
      return DataAccessStatic.GetProductListTilesMatchingKeywordText(productListId, textToMatch, new OnDemandConnection(pplusConn, false), m_ProviderType, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oCache, m_oCacheSettings);
   }

   #region Private members

   /// <summary>
   /// The NFRC lock wait is capped at thirty seconds.
   /// </summary>
   private static readonly TimeSpan NFRC_MUTEX_TIMEOUT = TimeSpan.FromSeconds(30);

   #endregion Private members
}
