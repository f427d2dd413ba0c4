/*
 * Builds the objects a quote calculation works with (common, window group, grille engine,
 * wrapping, window set, window, grille pattern, grille app, parametric and PK library objects) and
 * reads some related database rows. Each Get method asks the data access's ClassFactory for an
 * instance, keyed by a type string, an ID or class name, a moniker and the current brand, or falls
 * back to a built-in concrete class when NoPkDLLs is set. It then copies the data access's context
 * onto the instance, through a Fill*Properties helper or, for the window group, directly. PK
 * library objects also go through a per-brand typed cache that logs hits and misses and evicts
 * least recently used entries. The query methods run only when the schema version reaches a set
 * threshold, and they return empty results below it.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using System.Text;
using WeltaRia;

namespace WeltaRia.Data
{
  internal partial class DataAccessStatic
  {
    internal static MIREVELCommon GetCommon(IInternalDataAccess dataAccess)
    {
      // The cast is direct, so a factory result of another type throws InvalidCastException here
      // instead of producing null.
      MIREVELCommon mirevelCommon = !dataAccess.NoPkDLLs ? (MIREVELCommon) dataAccess.ClassFactory.GetObject("common", dataAccess.CurrentBrandID) : (MIREVELCommon) new VSACommon();
      DataAccessStatic.FillCommonProperties(mirevelCommon, dataAccess);
      return mirevelCommon;
    }

    internal static AWindowGroup GetWindowGroup(IInternalDataAccess dataAccess)
    {
      // Holds any failure the factory reports so the final error can carry it as the inner
      // exception.
      Exception exception = (Exception) null;
      object obj;
      if (dataAccess.NoPkDLLs)
        obj = (object) new WindowGroup();
      else
        obj = dataAccess.ClassFactory.GetObject("windowgroup", dataAccess.CurrentBrandID, out exception);
      // Uses a type test instead of a cast so that a null or wrongly typed factory result falls
      // through to the descriptive PK error at the end rather than failing with a cast error.
      if (obj is AWindowGroup)
      {
        AWindowGroup window = (AWindowGroup) obj;
        // The dimensions and generated data are loaded only from schema version 12 on, and only
        // for the DBDriven and FromPK data methods. Any other method raises an error.
        if ((int) dataAccess.CurrentSchemaVersion >= 12)
        {
          if (dataAccess.PKDataMethod == PKDataMethods.DBDriven)
            window.Dimensions = dataAccess.GetWindowGroupDimensions(1);
          else if (dataAccess.PKDataMethod == PKDataMethods.FromPK)
          {
            // In this branch Dimensions is not assigned here; the window group is loaded through
            // LoadWindowGroupPKGeneratedQA instead.
            DataAccessStatic.LoadWindowGroupPKGeneratedQA(window);
          }
          else
            throw new Exception("ERROR - no DB method? " + dataAccess.PKDataMethod.ToString());
        }
        // From here on the data access's runtime context is copied onto the window group,
        // whichever branch above was taken and at every schema version.
        window.DataAccess = (IDataAccess) dataAccess;
        window.ParadigmPlusAppConfig = ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig;
        window.DebugMode = dataAccess.DebugMode;
        window.paradigmPerformanceList = ((IAppDataAccess) dataAccess).ParadigmPerformanceList;
        window.PropertyBag = dataAccess.PropertyBag;
        window.MarkupDate = dataAccess.MarkupDate;
        window.LibraryObject = DataAccessStatic.GetLibrary(dataAccess);
        window.PricingVersion = dataAccess.PricingVersion;
        window.Quote = dataAccess.Quote;
        window.WebContext = dataAccess.WebContext;
        // Without an app config these two values are left as the window group already had them.
        if (((IAppDataAccess) dataAccess).ParadigmPlusAppConfig != null)
        {
          window.CommentRoomField = ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig.CommentDefaultValue;
          window.CalculateStartYsVersion = ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig.CalculateStartYsVersion;
        }
        // Each null check keeps the window group's own collection rather than overwriting it with
        // null when the data access has none.
        if (dataAccess.AvailableDiscounts != null)
          window.AvailableDiscountInfos = dataAccess.AvailableDiscounts;
        if (dataAccess.AvailablePromotions != null)
          window.AvailablePromotions = dataAccess.AvailablePromotions;
        if (dataAccess.WarrantiesAvailable != null)
          window.WarrantiesAvailable = dataAccess.WarrantiesAvailable;
        // Extra field values are initialized after the context above has been assigned.
        window.InitializeQuestionExtraFieldValues((IEnumerable<QuestionExtraField>) dataAccess.GetExtraFields());
        return window;
      }
      // Reached when the factory returned null or an object that is not an AWindowGroup; the
      // message names the current PK version and puts the hint on a new line.
      string message = string.Format("Error creating WindowGroup object with your current PK ({0}).{1}HINT: You could try using PK management to delete and re-download this PK to fix it.", (object) dataAccess.PKVersion.ToString(), (object) Environment.NewLine);
      // The factory's exception is wrapped only when one was reported, so callers see the root
      // cause when it exists.
      if (exception != null)
        throw new Exception(message, exception);
      throw new Exception(message);
    }

    internal static AGrilleEngine GetGrilleEngine(IInternalDataAccess dataAccess)
    {
      // Unlike the other factory lookups, the grille engine passes null as its second key, so it
      // is looked up by type string and brand only.
      AGrilleEngine grilleEngine = !dataAccess.NoPkDLLs ? (AGrilleEngine) dataAccess.ClassFactory.GetObject("grilleengine", (string) null, dataAccess.CurrentBrandID) : (AGrilleEngine) new clsGrilleEngine();
      DataAccessStatic.FillGrilleEngineProperties(grilleEngine, dataAccess);
      return grilleEngine;
    }

    internal static MIREVELWrapping GetWrappingClass(int wrapID, IInternalDataAccess dataAccess)
    {
      // The factory key is "mullwindowgroup", with the wrap ID as a string as the second key.
      MIREVELWrapping mirevelWrapping = !dataAccess.NoPkDLLs ? (MIREVELWrapping) dataAccess.ClassFactory.GetObject("mullwindowgroup", wrapID.ToString(), dataAccess.CurrentBrandID) : (MIREVELWrapping) new VSAWrapping();
      DataAccessStatic.FillWrappingProperties(mirevelWrapping, wrapID, dataAccess);
      return mirevelWrapping;
    }

    internal static AWindowset GetWindowSetClass(int WSID, string moniker, IInternalDataAccess dataAccess)
    {
      // Window sets are looked up by WSID and moniker; the identity fields below are set before
      // FillWindowSetProperties runs.
      AWindowset awindowset = !dataAccess.NoPkDLLs ? (AWindowset) dataAccess.ClassFactory.GetObject("windowset", WSID.ToString(), moniker, dataAccess.CurrentBrandID) : (AWindowset) new Windowset();
      awindowset.Moniker = moniker;
      // A new Guid on every call, so two window sets built from the same WSID and moniker still
      // get distinct IDs.
      awindowset.ID = Guid.NewGuid();
      awindowset.WSID = WSID;
      DataAccessStatic.FillWindowSetProperties(awindowset, dataAccess);
      return awindowset;
    }

    internal static AWindow GetWindowClass(int WID, string moniker, IInternalDataAccess dataAccess)
    {
      AWindow awindow = !dataAccess.NoPkDLLs ? (AWindow) dataAccess.ClassFactory.GetObject("window", WID.ToString(), moniker, dataAccess.CurrentBrandID) : (AWindow) new WeltaRia.Window();
      awindow.Moniker = moniker;
      awindow.ID = Guid.NewGuid();
      awindow.WID = WID;
      DataAccessStatic.FillWindowProperties(awindow, dataAccess);
      return awindow;
    }

    internal static AGrillePattern GetGrillePatternClass(int GPI, string moniker, bool useBaseClass, IInternalDataAccess dataAccess)
    {
      // useBaseClass forces the built-in clsGrillePattern even when PK DLLs are available.
      AGrillePattern grillePattern = !dataAccess.NoPkDLLs && !useBaseClass ? (AGrillePattern) dataAccess.ClassFactory.GetObject("grillepattern", GPI.ToString(), moniker, dataAccess.CurrentBrandID) : (AGrillePattern) new clsGrillePattern();
      grillePattern.Moniker = moniker;
      grillePattern.GPI = GPI;
      DataAccessStatic.FillGrillePatternProperties(grillePattern, dataAccess);
      return grillePattern;
    }

    internal static AGrilleApp GetGrilleAppClass(int GAI, string moniker, bool useBaseClass, IInternalDataAccess dataAccess)
    {
      // As with grille patterns, useBaseClass bypasses the factory and yields the built-in
      // clsGrilleApp.
      AGrilleApp grilleApp = !dataAccess.NoPkDLLs && !useBaseClass ? (AGrilleApp) dataAccess.ClassFactory.GetObject("grilleapp", GAI.ToString(), moniker, dataAccess.CurrentBrandID) : (AGrilleApp) new clsGrilleApp();
      grilleApp.Moniker = moniker;
      grilleApp.GAI = GAI;
      DataAccessStatic.FillGrilleAppProperties(grilleApp, dataAccess);
      return grilleApp;
    }

    internal static AParametric GetParametricClass(string className, string moniker, IInternalDataAccess dataAccess)
    {
      // className serves both as the factory key and as the value stored in Class.
      AParametric aparametric = !dataAccess.NoPkDLLs ? (AParametric) dataAccess.ClassFactory.GetObject("parametric", className, moniker, dataAccess.CurrentBrandID) : (AParametric) new Parametric();
      aparametric.Moniker = moniker;
      aparametric.Class = className;
      DataAccessStatic.FillParametricProperties(aparametric, dataAccess);
      return aparametric;
    }

    internal static AVSAPKLibrary GetPKLibrary(int ID, string className, IInternalDataAccess dataAccess)
    {
      AVSAPKLibrary avsapkLibrary = (AVSAPKLibrary) null;
      PKCachedData pkDataCacheTyped = DataAccessStatic.GetPKDataCache(dataAccess.PKDataCacheTyped, dataAccess.CurrentBrandID);
      // A cache hit needs three things: cache creation is not in progress, a per-brand cache
      // exists and it already holds the (ID, className) pair. For example, with ID 7 and class
      // "X", the first call misses and stores [7]["X"], and a later call returns that same
      // instance.
      if (!dataAccess.CreatingPKCache && pkDataCacheTyped != null && pkDataCacheTyped.PKLibraryCacheClass.ContainsKeyPair(ID, className))
      {
        avsapkLibrary = pkDataCacheTyped.PKLibraryCacheClass[ID][className].PKLibrary;
        DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.PKLibrary, ID.ToString() + "/" + className, true, (object) avsapkLibrary, ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig, dataAccess.CreatingPKCache, dataAccess.CurrentBrandID, dataAccess.PKDataCacheTyped.PKCacheUsedExclusions);
        // A reused instance is refilled so that it carries the current data access's context
        // rather than that of the call that created it.
        DataAccessStatic.FillPKLibraryProperties(avsapkLibrary, dataAccess);
      }
      else
      {
        // Built and filled by GetPKLibraryClass, so no extra fill is needed on this path.
        avsapkLibrary = DataAccessStatic.GetPKLibraryClass(ID, className, dataAccess);
        // Storing happens only when a cache exists and lacks the pair. While the cache is being
        // created and the pair is already present, a fresh instance is returned but the cached one
        // is left as it is.
        if (pkDataCacheTyped != null && !pkDataCacheTyped.PKLibraryCacheClass.ContainsKeyPair(ID, className))
        {
          DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.PKLibrary, ID.ToString() + "/" + className, false, (object) avsapkLibrary, ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig, dataAccess.CreatingPKCache, dataAccess.CurrentBrandID, dataAccess.PKDataCacheTyped.PKCacheUsedExclusions);
          // The inner list for an ID is created, with a null assembly, on the first class name
          // seen for that ID.
          if (!pkDataCacheTyped.PKLibraryCacheClass.ContainsKey(ID))
            pkDataCacheTyped.PKLibraryCacheClass.Add(ID, new PKLibraryCacheInfoList((Assembly) null));
          // The entry records the library under its ID, class name and brand, with a null assembly
          // and -1 as its numeric argument.
          pkDataCacheTyped.PKLibraryCacheClass[ID].Add(className, new PKLibraryCacheInfo(avsapkLibrary, (Assembly) null, -1, ID, className, dataAccess.CurrentBrandID));
          DataAccessStatic.LogPKCacheClassAdd(PKDLLTypes.PKLibrary, ID.ToString() + "/" + className, avsapkLibrary, ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig, dataAccess.CurrentBrandID, -1);
          dataAccess.PKDataCacheTyped.AllCachedPKLibraries.Add(pkDataCacheTyped.PKLibraryCacheClass[ID][className]);
          // The new entry is registered in AllCachedPKLibraries before eviction runs, so it is
          // counted in the least-recently-used pass.
          dataAccess.PKDataCacheTyped.EvictLeastRecentlyUsedPKLibraries();
        }
      }
      return avsapkLibrary;
    }

    private static AVSAPKLibrary GetPKLibraryClass(int ID, string className, IInternalDataAccess dataAccess)
    {
      AVSAPKLibrary avsapkLibrary = !dataAccess.NoPkDLLs ? (AVSAPKLibrary) dataAccess.ClassFactory.GetObject("pklibrary", ID.ToString(), className, dataAccess.CurrentBrandID) : (AVSAPKLibrary) new VSAPKLibrary();
      DataAccessStatic.FillPKLibraryProperties(avsapkLibrary, dataAccess);
      return avsapkLibrary;
    }

    /// <summary>
    /// Shared by the creation path and the cache-hit path, so every returned library gets the
    /// current client, user, mode and library objects; a null library is ignored.
    /// </summary>
    private static void FillPKLibraryProperties(AVSAPKLibrary lib, IInternalDataAccess dataAccess)
    {
      if (lib == null)
        return;
      lib.clientInfo = dataAccess.SourceClient;
      lib.DataAccess = (IDataAccess) dataAccess;
      lib.DebugMode = dataAccess.DebugMode;
      lib.LibraryObject = (MIREVELLibrary) dataAccess.GetLibrary();
      lib.ParadigmPlusAppConfig = (object) ((IAppDataAccess) dataAccess).ParadigmPlusAppConfig;
      lib.RemoteMode = dataAccess.RemoteMode;
      lib.UserObject = dataAccess.UserObject;
    }

    internal static List<TransformationMapping> GetTransformationMappings(List<int> SourceWSIDs, IDbConnection Connection)
    {
      List<TransformationMapping> mappingList = new List<TransformationMapping>();
      // Builds an IN list from the source IDs, then trims the trailing comma. For example, [3, 5]
      // gives "in (3,5," and then "in (3,5)".
      string text = "SELECT * FROM TransformWindowSets WHERE SourceWSID in (";
      foreach (int sourceWsid in SourceWSIDs)
        text = text + sourceWsid.ToString() + ",";
      if (text[text.Length - 1] == ',')
        text = text.Substring(0, text.Length - 1);
      string str = text + ")";
      using (IDbCommand command = Connection.CreateCommand())
      {
        command.CommandText = str;
        using (IDataReader dataReader = command.ExecuteReader())
        {
          while (dataReader.Read())
          {
            TransformationMapping transformationMapping = new TransformationMapping();
            // The three columns are read with Convert.ToInt32, and every row becomes one mapping,
            // so a source can map to several targets.
            transformationMapping.SourceWSID = Convert.ToInt32(dataReader["SourceWSID"]);
            transformationMapping.TargetBrandID = Convert.ToInt32(dataReader["TargetBrand"]);
            transformationMapping.TargetWSID = Convert.ToInt32(dataReader["TargetWSID"]);
            mappingList.Add(transformationMapping);
          }
        }
      }
      return mappingList;
    }

    internal static Dictionary<string, string> LoadAllConfiguratorSettingsValues(IDbConnection oConnection, DBSchemaVersions SchemaVersion, bool RemoteMode, bool EnableTranslator, WeltaRia.Translator Translator)
    {
      Dictionary<string, string> dictionary = new Dictionary<string, string>();
      // Below schema version 42 no query runs and the empty dictionary is returned.
      if ((int) SchemaVersion >= 42)
      {
        using (IDbCommand command = oConnection.CreateCommand())
        {
          string str = "SELECT ID,Value,Name FROM ConfiguratorSettings ";
          command.CommandText = str;
          using (IDataReader dataReader = command.ExecuteReader())
          {
            while (dataReader.Read())
            {
              object obj = dataReader["Value"];
              string key = dataReader["Name"].ToString();
              // Rows with a null or DBNull value are skipped, so such a setting is absent from the
              // dictionary rather than present as an empty string.
              if (obj != null && obj != DBNull.Value)
              {
                string value = obj.ToString();
                // Translation needs all three conditions: translation enabled, schema version 49
                // or higher and a setting name that is translatable. The lookup uses the row's ID
                // and the "Value" column.
                if (EnableTranslator && (int) SchemaVersion >= 49 && WeltaRia.Translator.IsTranslatableConfiguratorSetting(key))
                  value = Translate(value, TranslationTables.ConfiguratorSettings, dataReader["ID"].ToString(), "Value", EnableTranslator, Translator);
                // Dictionary.Add throws ArgumentException if two rows share the same Name.
                dictionary.Add(key, value);
              }
            }
          }
        }
      }
      return dictionary;
    }

    internal static List<int> GetWindowSetIDsForTemplateInfo(IDbConnection Connection, bool RemoteMode, DBSchemaVersions SchemaVersion, List<ProductTypes> ProductTypes, List<WindowTypes> Shapes, List<ProductConfigurations> ProductConfigurations, List<ProductTypes> BaseProductTypes, List<int> Series)
    {
      List<int> intList = new List<int>();
      // Below schema version 6 the empty list is returned without a query.
      if ((int) SchemaVersion >= 6)
      {
        string commandText = "SELECT WindowSetID FROM Windowsets ";
        // Records whether WHERE has been written, so the first non-empty filter starts with WHERE
        // and each later one with AND. A null or empty list adds no filter, and with no filters at
        // all every window set is returned.
        bool flag = false;
        if (ProductTypes != null && ProductTypes.Count > 0)
        {
          if (flag)
            commandText += "AND ";
          else
          {
            commandText += "WHERE ";
            flag = true;
          }
          // Marks the first element so that commas go only between values. For example, product
          // types with numeric values 2 and 4 plus Series [10] give "WHERE ProductTypeID IN (2,4)
          // AND SeriesID IN (10) ".
          bool boolean = false;
          commandText += "ProductTypeID IN (";
          foreach (ProductTypes productType in ProductTypes)
          {
            if (boolean)
              commandText += ",";
            else
              boolean = true;
            commandText += Convert.ToInt32((object) productType).ToString();
          }
          commandText += ") ";
        }
        if (Shapes != null && Shapes.Count > 0)
        {
          if (flag)
            commandText += "AND ";
          else
          {
            commandText += "WHERE ";
            flag = true;
          }
          bool boolean = false;
          commandText += "ShapeID IN (";
          foreach (WindowTypes window in Shapes)
          {
            if (boolean)
              commandText += ",";
            else
              boolean = true;
            commandText += Convert.ToInt32((object) window).ToString();
          }
          commandText += ") ";
        }
        if (ProductConfigurations != null && ProductConfigurations.Count > 0)
        {
          if (flag)
            commandText += "AND ";
          else
          {
            commandText += "WHERE ";
            flag = true;
          }
          // The parentheses keep the optional IS NULL alternative from binding with the
          // neighbouring AND filters.
          commandText += "(";
          // Asking for ProductConfigurations.NotSpecified also matches rows whose configuration is NULL,
          // besides the numeric value of NotSpecified in the IN list.
          if (ProductConfigurations.Contains(WeltaRia.ProductConfigurations.NotSpecified))
            commandText += "ProductConfigurationID IS NULL OR ";
          bool boolean = false;
          commandText += "ProductConfigurationID IN (";
          foreach (ProductConfigurations productConfiguration in ProductConfigurations)
          {
            if (boolean)
              commandText += ",";
            else
              boolean = true;
            commandText += Convert.ToInt32((object) productConfiguration).ToString();
          }
          commandText += ")) ";
        }
        if (BaseProductTypes != null && BaseProductTypes.Count > 0)
        {
          if (flag)
            commandText += "AND ";
          else
          {
            commandText += "WHERE ";
            flag = true;
          }
          bool boolean = false;
          commandText += "BaseProductTypeID IN (";
          foreach (ProductTypes baseProductType in BaseProductTypes)
          {
            if (boolean)
              commandText += ",";
            else
              boolean = true;
            commandText += Convert.ToInt32((object) baseProductType).ToString();
          }
          commandText += ") ";
        }
        if (Series != null && Series.Count > 0)
        {
          if (flag)
            commandText += "AND ";
          else
          {
            commandText += "WHERE ";
            flag = true;
          }
          bool boolean = false;
          commandText += "SeriesID IN (";
          foreach (int num in Series)
          {
            if (boolean)
              commandText += ",";
            else
              boolean = true;
            commandText += num.ToString();
          }
          commandText += ") ";
        }
        using (IDbCommand command = Connection.CreateCommand())
        {
          command.CommandText = commandText;
          using (IDataReader dataReader = command.ExecuteReader())
          {
            while (dataReader.Read())
              intList.Add(Convert.ToInt32(dataReader[0]));
          }
        }
      }
      return intList;
    }

    internal static List<int> GetWindowSetIDsForPKAttributeRecords(IDbConnection pplusConnection, bool remoteMode, DBSchemaVersions schemaVersion, HashSet<WBCProductTypeToPKAttributeRecord> pkAttributes)
    {
      List<int> intList = new List<int>();
      if ((int) schemaVersion >= 6)
      {
        StringBuilder stringBuilder = new StringBuilder();
        stringBuilder.Append("SELECT WindowSetID FROM Windowsets ");
        // Starts with a false condition so that each attribute record can add " OR (...)" and the
        // result is the union of all records. With an empty set no rows match.
        stringBuilder.AppendLine("WHERE 1=0 ");
        foreach (WBCProductTypeToPKAttributeRecord attribute in pkAttributes)
        {
          StringBuilder oSqlWhereClause = new StringBuilder();
          // Tracks whether the record set any field. A record with no values would produce " OR
          // ()", so its clause is dropped.
          bool flag = false;
          oSqlWhereClause.Append(" OR (");
          if (attribute.BasePKProductTypeID.HasValue)
          {
            oSqlWhereClause.Append("BaseProductTypeID = " + attribute.BasePKProductTypeID.Value.ToString());
            flag = true;
          }
          if (attribute.PKProductTypeID.HasValue)
          {
            if (flag)
              oSqlWhereClause.Append(" AND ");
            oSqlWhereClause.Append("ProductTypeID = " + attribute.PKProductTypeID.Value.ToString());
            flag = true;
          }
          if (attribute.ProductConfigurationID.HasValue)
          {
            if (flag)
              oSqlWhereClause.Append(" AND ");
            oSqlWhereClause.Append("(");
            int? productConfigurationId = attribute.ProductConfigurationID;
            // A configuration ID of 0 also matches rows whose ProductConfigurationID is NULL.
            if (productConfigurationId == 0)
              oSqlWhereClause.Append("ProductConfigurationID IS NULL OR ");
            oSqlWhereClause.Append("ProductConfigurationID = " + attribute.ProductConfigurationID.Value.ToString() + ")");
            flag = true;
          }
          if (attribute.ShapeID.HasValue)
          {
            if (flag)
              oSqlWhereClause.Append(" AND ");
            oSqlWhereClause.Append("ShapeID ");
            // ShapeIsExclusion turns the shape test into a not-equal test. For example, base 3,
            // product 5 and excluded shape 2 give " OR (BaseProductTypeID = 3 AND ProductTypeID =
            // 5 AND ShapeID <>2)".
            if (attribute.ShapeIsExclusion)
              oSqlWhereClause.Append("<>");
            else
              oSqlWhereClause.Append("=");
            oSqlWhereClause.Append(attribute.ShapeID.Value);
            flag = true;
          }
          oSqlWhereClause.Append(")");
          // Clauses are joined with OR, so the order in which the HashSet yields its records does
          // not change the matched IDs.
          if (flag)
            stringBuilder.AppendLine(oSqlWhereClause.ToString());
        }
        using (IDbCommand command = pplusConnection.CreateCommand())
        {
          command.CommandText = stringBuilder.ToString();
          using (IDataReader dataReader = command.ExecuteReader())
          {
            while (dataReader.Read())
              intList.Add(Convert.ToInt32(dataReader[0]));
          }
        }
      }
      return intList;
    }
  }
}
