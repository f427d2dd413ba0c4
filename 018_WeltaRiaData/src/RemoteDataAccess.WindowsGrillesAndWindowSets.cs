#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.PKError;

#endregion Using Directives

namespace WeltaRia.Data
{
  /// <summary>
  /// Provides access to the Paradigm Plus database to stream data to and from the Paradigm
  /// application.  Is responsible for determining what data to present to the client.
  /// </summary>
  public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
  {
    /// <summary>
    /// Every path runs under m_sLocker, so the shared caches and m_iWSID are read and written by
    /// one caller at a time. Cache lookups go in this order: the PK data cache first, then oCache,
    /// then the database. Whichever path is taken, the window that comes back is always a separate
    /// instance from any window held in a cache.
    /// </summary>
    public object GetWindow(int WID)
    {
      lock (m_sLocker)
      {
        bool bUseProductGroupDates = (m_oAppConfig != null) ? m_oAppConfig.UseProductGroupDates : false;
        ProductGroupKey oKey = (bUseProductGroupDates) ? new ProductGroupKey() : null;

        System.Data.SqlClient.SqlConnection pplusConn;
        PKCachedData oPKCachedData = GetPKDataCache();
        AWindow oWindow = null;

        // A PK cache hit counts only when the PK cache is not being built. While CreatingPKCache
        // is set, every window is loaded from the database so that the cache is filled with
        // freshly built objects.
        if ((!CreatingPKCache) && (oPKCachedData != null) &&
            (((Dictionary<int, WindowCacheInfo>)oPKCachedData.WindowCacheClass).ContainsKey(WID)))
        {
          oWindow = ((Dictionary<int, WindowCacheInfo>)oPKCachedData.WindowCacheClass)[WID].Window;

          // Here CreatingPKCache is always false, because the outer condition already required it.
          // Stamping the entry with the current MRU number marks it as recently used, so
          // EvictLeastRecentlyUsedWindows removes it later than windows that have gone untouched
          // longer.
          if (!CreatingPKCache)
          {
            ((Dictionary<int, WindowCacheInfo>)oPKCachedData.WindowCacheClass)[WID].MRUNumber =
              m_oPKDataCache.CurrentWindowMRUNumber;
            DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Window, WID.ToString(), true,
                                                 oWindow, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID,
                                                 m_oPKDataCache.PKCacheUsedExclusions,
                                                 ((Dictionary<int, WindowCacheInfo>)oPKCachedData.WindowCacheClass)[
                                                   WID].MRUNumber);
            m_oPKDataCache.WindowHits++;
          }
        }
        else if ((oPKCachedData != null) && (oCache == null))
        {
          // oCache is created lazily, and only on this branch. If oPKCachedData is null, oCache
          // must already exist, or the GetData call below will fail on null.
          oCache = new ZALDETIACache();
        }

        // A PK cache hit returns the cached instance itself. Its properties and product groups are
        // refreshed here, before the clone in the final else branch copies it.
        if (oWindow != null)
        {
          DataAccessStatic.FillWindowProperties(oWindow, this);
          DataAccessStatic.LoadWindowProductGroups(oWindow, (int)m_iWSID, bUseProductGroupDates, oKey, this);
        }
        else
        {
          oWindow = (AWindow)oCache.GetData(WID);
        }

        if (oWindow == null)
        {
          // The database path only. The connection is disposed when this block ends, so every
          // helper below must finish using it inside the block.
          using (pplusConn = GetSQLConnection())
          {
            if (ePKDataMethod == PKDataMethods.DBDriven)
            {
              if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
              {
                // On AutoPK1 and later schemas, a stored procedure returns the moniker, the wrap ID
                // and the object type in a single row. An empty result throws instead of producing
                // a window.
                SqlCommand oSQLCommand = new SqlCommand("dbo.GetMonikerAndWrapForWindow", pplusConn);
                oSQLCommand.CommandType = CommandType.StoredProcedure;
                oSQLCommand.Parameters.AddWithValue("@WindowID", WID);
                SqlDataReader oSQLReader = oSQLCommand.ExecuteReader();
                string sMoniker;
                object oWrapID;
                object oObjectTypeID;

                if (oSQLReader.Read()) {
                  sMoniker = Convert.ToString(oSQLReader["Moniker"]);
                  oWrapID = oSQLReader["WrapID"];
                  oObjectTypeID = oSQLReader["ObjectTypeID"];
                }
                else
                {
                  throw new ApplicationException("No window record exists for WID " + WID.ToString());
                }

                // The reader is closed before GetWindowClass and the loaders that follow reuse
                // pplusConn, since they need the connection free for their own commands.
                oSQLReader.Close();
                oWindow = (AWindow)GetWindowClass(WID, sMoniker);

                if (oWrapID != System.DBNull.Value)
                {
                  oWindow.WrapID = (int)oWrapID;
                }
                if (oObjectTypeID != System.DBNull.Value)
                {
                  oWindow.ObjectType = (WindowObjectTypes)Convert.ToInt32(oObjectTypeID);
                }
              }
              else
              {
                // Older schemas query the table directly. ObjectTypeID exists only from
                // AutoPK1 onward, so it is added to the select list and read back only
                // under that same check.
                string sSQL = "select Moniker, WrapID";
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                {
                  sSQL += ", ObjectTypeID";
                }
                sSQL += " from windows where windowid = " + WID.ToString();

                SqlDataAdapter oSQLAdapter = new SqlDataAdapter(
                  new SqlCommand(sSQL, pplusConn) { CommandType = CommandType.Text });

                DataSet oWindowDataSet = new DataSet();
                oSQLAdapter.Fill(oWindowDataSet, "Window");

                if (oWindowDataSet.Tables[0].Rows.Count < 1)
                {
                  throw new ApplicationException("No window record exists for WID " + WID.ToString());
                }

                DataRow oWindowRow = oWindowDataSet.Tables[0].Rows[0];
                string sMoniker = (string)oWindowRow["Moniker"];
                oWindow = (AWindow)GetWindowClass(WID, sMoniker);
                object oWrapID = oWindowRow["WrapID"];
                if (oWrapID != System.DBNull.Value)
                {
                  oWindow.WrapID = (int)oWrapID;
                }
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                {
                  // oWrapID is reused here to hold ObjectTypeID. It no longer refers to the wrap
                  // value.
                  oWrapID = oWindowRow["ObjectTypeID"];
                  if (oWrapID != System.DBNull.Value)
                  {
                    oWindow.ObjectType = (WindowObjectTypes)Convert.ToInt32(oWrapID);
                  }
                }
              }
              oWindow.DimensionGroup = GetWindowDimensionGroup(pplusConn);
              oWindow.WrappingQAGroup = GetWrappingQAGroup(pplusConn);

              // Window questions
              DataAccessStatic.LoadWindowQuestions(oWindow, pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator,
                                                   m_oTranslator, true, m_oAppConfig);
              oWindow.Dimensions = GetWindowDimensions(oWindow.WID, m_iWSID, pplusConn);
              oWindow.SystemSettings = GetWindowSystemSettings(WID, pplusConn);
            }
            else if (ePKDataMethod == PKDataMethods.FromPK)
            {
              string sMoniker = "com.asicode://paradigmplus//Window//" + WID.ToString();
              oWindow = (AWindow)GetWindowClass(WID, sMoniker);
              oWindow.DimensionGroup = GetWindowDimensionGroup(pplusConn);
              oWindow.WrappingQAGroup = GetWrappingQAGroup(pplusConn);
              DataAccessStatic.LoadWindowPKGeneratedQA(oWindow, m_oAppConfig);
            }
            else
            {
              throw new Exception("ERROR - no DB method? " + ePKDataMethod.ToString());
            }

            // Only top-level Normal windows get standards. The filtered overload is used when all
            // four classification IDs are positive; otherwise every standard for the WID is
            // loaded.
            if ((!oWindow.IsSubUnit) && (oWindow.ObjectType == WindowObjectTypes.Normal))
            {
              StandardList oStandards;
              if ((oWindow.SeriesID > 0) && (oWindow.ProductTypeID > 0) &&
                  (oWindow.ShapeID > 0) && (oWindow.BaseProductTypeID > 0))
              {
                oStandards = (StandardList)GetAllWindowStandards(WID, oWindow.SeriesID, oWindow.ProductTypeID, oWindow.ShapeID,
                                                   oWindow.BaseProductTypeID, oWindow.ProductConfigurationID,
                                                   pplusConn);
              }
              else
              {
                oStandards = (StandardList)GetAllWindowStandards(WID, pplusConn);
              }
              // Standards are assigned when the window already has a non-null StandardsCouldBeNull
              // or when the list has entries. Otherwise an empty list is never assigned.
              if ((oWindow.StandardsCouldBeNull != null) || (oStandards.Count > 0))
              {
                oWindow.Standards = oStandards;
              }
            }

            if (oWindow.ObjectType == WindowObjectTypes.Normal)
            {
              // m_oCachedGrilleGroup is passed by ref, so the helper can fill it once and share it
              // across later window and window set loads.
              oWindow.GrilleQuestionGroup = DataAccessStatic.GetGrilleQuestionGroupFull(
                pplusConn, true, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator,
                ref m_oCachedGrilleGroup);
            }

            // Unit subwindows never receive grille apps or grille patterns.
            if (oWindow.ObjectType != WindowObjectTypes.SubUnitTemplate)
            {
              // Grille Apps/Patterns
              oWindow.AllGrilleApps = DataAccessStatic.GetWindowGrilleApps(
                WID, (int)m_iWSID, bUseProductGroupDates, oKey, this, pplusConn);
              oWindow.AllGrillePatterns = DataAccessStatic.GetWindowGrillePatterns(
                WID, (int)m_iWSID, bUseProductGroupDates, oKey, this, pplusConn);
            }
            // InitializeWindow runs after all the data above is attached. Product groups are then
            // loaded a second time, because initialization can change what the groups apply to.
            oWindow.InitializeWindow();
            if (oWindow.ObjectType == WindowObjectTypes.Normal)
            {
              // call this again since some of the other initialization in the InitializeWindow might
              // depend on the groups defined.
              DataAccessStatic.LoadWindowProductGroups(oWindow, (int)m_iWSID, bUseProductGroupDates,
                                                       oKey, this);
              // Tell the window to track changes once it gets loaded. However, we have to do this now
              // because we need to remember the original state of the question.
              oWindow.TrackQuestionChange();
            }

            // The window goes to oCache when there is no PK cache or when windows are excluded
            // from it. Both caches store a clone, so later changes to the returned object do not
            // reach the cached copy. This condition reads m_oAppConfig without a null check
            // whenever oPKCachedData is non-null.
            if (((oPKCachedData == null) || (m_oAppConfig.PKCacheExclusion.Contains(PKDLLTypes.Window))))
            {
              oCache.AddData(oWindow.Clone(), WID);
            }
            else
            {
              // Misses are logged and counted only outside PK cache creation, and only when
              // windows are not in the used-exclusions list.
              if (!CreatingPKCache && (m_oAppConfig != null) && (oPKCachedData != null) &&
                  (!m_oPKDataCache.PKCacheUsedExclusions.Contains(PKDLLTypes.Window)))
              {
                DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Window, WID.ToString(), false,
                                                     oWindow, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID,
                                                     m_oPKDataCache.PKCacheUsedExclusions);
                // A WindowLimit of zero or less disables adding windows to the PK cache, although
                // the miss is still counted.
                if (m_oPKDataCache.WindowLimit > 0)
                {
                  // The MRU number read here is used for both the entry and the log.
                  // Dictionary.Add throws if WID is already present, so a concurrent insert of the
                  // same WID would fail here.
                  int iMRUNumber = m_oPKDataCache.CurrentWindowMRUNumber;
                  ((Dictionary<int, WindowCacheInfo>)oPKCachedData.WindowCacheClass).Add(WID,
                    new WindowCacheInfo((AWindow)oWindow.Clone(),
                                        Assembly.GetAssembly(((object)oWindow).GetType()), iMRUNumber, WID,
                                        m_iCurrentBrandID));
                  DataAccessStatic.LogPKCacheClassAdd(PKDLLTypes.Window, WID.ToString(),
                                                      oWindow, m_oAppConfig, m_iCurrentBrandID, iMRUNumber);
                  m_oPKDataCache.AllCachedWindows.Add(
                    ((Dictionary<int, WindowCacheInfo>)oPKCachedData.WindowCacheClass)[WID]);
                  // Eviction runs after the add, so the WindowLimit bound is restored once the new
                  // entry is in.
                  m_oPKDataCache.EvictLeastRecentlyUsedWindows();
                }

                m_oPKDataCache.WindowMisses++;
              }
            }
          }
        }
        else
        {
          // Clone each loaded window in this code block, and not outside of this window
          // so that we can clone just the windows coming from the cache, and not regular
          // windows coming from the database (which already gets created new each time the database
          // is queried).
          oWindow = oWindow.Clone(false, this);
          // A cached window is cloned against this instance and then refilled, so per-session
          // properties come from the current caller and not from whoever loaded it first.
          DataAccessStatic.FillWindowProperties(oWindow, this);
        }

        // Every path ends in InitializeWindowAfterLoad, whether the window came from a cache or
        // from the database.
        oWindow.InitializeWindowAfterLoad();
        return oWindow;
      }
    }

    /// <summary>
    /// This overload attaches the parent window set only when the configuration asks for it. In
    /// every other case windowSet is ignored.
    /// </summary>
    public object GetWindow(int WID, object windowSet)
    {
      AWindow oWindow = (AWindow)GetWindow(WID);

      if ((m_oAppConfig != null) && (m_oAppConfig.SetParentWindowsetOnLoad))
      {
        oWindow.ParentWindowset = (AWindowset)windowSet;
      }

      return oWindow;
    }

    /// <summary>
    /// Loads a window with templates applied and caches the result by WID plus the templates' hash.
    /// A null templates argument falls back to the untemplated load. The lock is re-entrant, so the
    /// nested GetWindow calls can take it again.
    /// </summary>
    public object GetWindow(int WID, object windowSet, WindowTemplateCombo templates)
    {
      lock (m_sLocker)
      {
        AWindow oWindow;

        if (templates == null)
        {
          return GetWindow(WID, windowSet);
        }

        // Two different template combos whose hashes collide would share a cached entry. For
        // example, WID 7 with hash 12345 gives the key "7 12345".
        string sCacheKey = WID + " " + templates.GetHashCode();   // Not foolproof,
        // since different templates could
        // come out with roughly same hash,
        // but close enough for now

        oWindow = m_TemplatedWindowCache.GetData(sCacheKey);

        if (oWindow == null)
        {
          bool bUseProductGroupDates = (m_oAppConfig != null) ? m_oAppConfig.UseProductGroupDates : false;
          ProductGroupKey oKey = (bUseProductGroupDates) ? new ProductGroupKey() : null;

          oWindow = (AWindow)GetWindow(WID);
          oWindow.LoadFromTemplates(templates);

          // Grab the product group for just this window, because we need its
          // product group assignment in order to do question filtering for Products.
          DataAccessStatic.LoadWindowProductGroups(oWindow, (int)m_iWSID, bUseProductGroupDates, oKey, this);

          // The templated instance itself is stored in the cache, and the caller receives a clone.
          // For that reason the stored object must not be changed after this point.
          m_TemplatedWindowCache.AddData(oWindow, sCacheKey);

          oWindow = (AWindow)oWindow.Clone();
          DataAccessStatic.FillWindowProperties(oWindow, this);
        }
        else
        {
          oWindow = oWindow.Clone(false, this);
          DataAccessStatic.FillWindowProperties(oWindow, this);
        }

        if ((m_oAppConfig != null) && (m_oAppConfig.SetParentWindowsetOnLoad))
        {
          oWindow.ParentWindowset = (AWindowset)windowSet;
        }

        return oWindow;
      }
    }

    public object GetGrillePattern(int GPI)
    {
      return GetGrillePattern(GPI, -1, -1);
    }

    /// <summary>
    /// WID and WSID are passed as -1 when the caller has no window or window set context.
    /// </summary>
    public object GetGrillePattern(int GPI, int WID, int WSID)
    {
      lock (m_sLocker)
      {
        // ExecuteWithRetry supplies the connection and retries the whole helper call if a read
        // fails.
        return m_Retry.ExecuteWithRetry((pplusConn) =>
          DataAccessStatic.GetGrillePattern(GPI, WID, WSID, this, pplusConn));
      }
    }

    /// <summary>
    /// A new connection is opened per call and no lock is taken, unlike GetGrillePattern.
    /// </summary>
    public QuestionList GetGrillePatternQuestions(int GPI, int WID, int WSID)
    {
      bool bUseProductGroupDates = (m_oAppConfig != null) ? m_oAppConfig.UseProductGroupDates : false;
      ProductGroupKey oKey = (bUseProductGroupDates) ? new ProductGroupKey() : null;
      using (System.Data.SqlClient.SqlConnection pplusConn = GetSQLConnection())
      {
        return DataAccessStatic.GetGrillePatternQuestions(GPI, WID, WSID, bUseProductGroupDates, oKey,
                                                          pplusConn, this);
      }
    }

    public object GetGrillePatternClass(int GPI, string monikeranddll)
    {
      return GetGrillePatternClass(GPI, monikeranddll, false);
    }

    public object GetGrillePatternClass(int GPI, string monikeranddll, bool useBaseClass)
    {
      return DataAccessStatic.GetGrillePatternClass(GPI, monikeranddll, useBaseClass, this);
    }

    public object GetGrilleApp(int GAI, int WID, int WSID)
    {
      lock (m_sLocker)
      {
        return m_Retry.ExecuteWithRetry((pplusConn) => DataAccessStatic.GetGrilleApp(GAI, WID, WSID, this, pplusConn));
      }
    }

    public object GetGrilleApp(int GAI)
    {
      return GetGrilleApp(GAI, -1, -1);
    }

    /// <summary>
    /// Marked obsolete with error=true, so any call to it fails at compile time.
    /// </summary>
    [Obsolete("This has never worked correctly, or not worked correctly in recent history", true)]
    public void GetGrillePatternToQuestionEntry(int GPI, QuestionList alQuestions)
    {
    }

    [Obsolete("This has never worked correctly, or not worked correctly in recent history", true)]
    public void GetGrilleAppToQuestionEntry(int GAI, QuestionList alQuestions)
    {
    }

    public QuestionList GetGrilleAppQuestions(int GAI, int WID, int WSID)
    {
      bool bUseProductGroupDates = (m_oAppConfig != null) ? m_oAppConfig.UseProductGroupDates : false;
      ProductGroupKey oKey = (bUseProductGroupDates) ? new ProductGroupKey() : null;
      using (System.Data.SqlClient.SqlConnection pplusConn = GetSQLConnection())
      {
        return DataAccessStatic.GetGrilleAppQuestions(GAI, WID, WSID, bUseProductGroupDates,
                                              oKey, pplusConn, this, FilteringTypes.NotFiltered);
      }
    }

    public object GetGrilleAppClass(int GAI, string monikeranddll)
    {
      return GetGrilleAppClass(GAI, monikeranddll, false);
    }

    public object GetGrilleAppClass(int GAI, string monikeranddll, bool useBaseClass)
    {
      return DataAccessStatic.GetGrilleAppClass(GAI, monikeranddll, useBaseClass, this);
    }

    public object GetWindowSet(int WSID)
    {
      return GetWindowSet(WSID, false);
    }

    /// <summary>
    /// With checkProductFilters set and client info present, a window set hidden by product
    /// filtering throws FilteredWindowsetException instead of loading.
    /// </summary>
    public object GetWindowSet(int WSID, bool checkProductFilters)
    {
      AWindowset oWindowSet;

      lock (m_sLocker)
      {
        if ((checkProductFilters) && (oClientInfo != null) && ((GetFilteredWindowSetIDs().Contains(WSID))))
        {
          string sWindowSetFullName = GetWindowSetFullName(WSID);
          string sMessage = string.Format(Strings.WindowSetHidden, sWindowSetFullName, WSID);
          throw new FilteredWindowsetException(sMessage);
        }

        PKCachedData oPKCachedData = GetPKDataCache();

        oWindowSet = null;

        // A PK cache hit returns a clone filled for this instance, and the cached object stays
        // untouched.
        if ((!CreatingPKCache) && (oPKCachedData != null) && oPKCachedData.WindowSetCacheClass.ContainsKey(WSID))
        {
          AWindowset windowSet = oPKCachedData.WindowSetCacheClass[WSID];
          oWindowSet = windowSet.Clone(this);
          DataAccessStatic.FillWindowSetProperties(oWindowSet, this);
          DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Windowset, WSID.ToString(), true, windowSet,
                                               m_oAppConfig, CreatingPKCache, m_iCurrentBrandID,
                                               m_oPKDataCache.PKCacheUsedExclusions);
        }
        else
        {
          // The first call only creates m_WindowSetCache, so the lookup is skipped and the set
          // always loads from the database.
          if (m_WindowSetCache == null)
          {
            m_WindowSetCache = new ZALDETIACacheGeneric<int, AWindowset>();
          }
          else
          {
            AWindowset oCachedWindowset = m_WindowSetCache.GetData(WSID);

            if (oCachedWindowset != null)
            {
              oWindowSet = oCachedWindowset.Clone(this);
              DataAccessStatic.FillWindowSetProperties(oWindowSet, this);
            }
          }

          if (oWindowSet == null)
          {
            string sql = "select Moniker, DISPNAME, NAME, TreeID, Facing, Stackable, KeepGrowVisible, CenterStack, MullsDefineStandard";
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
            {
              sql += ", ShapeID, ProductTypeID, SeriesID, ProductConfigurationID, BaseProductTypeID, ObjectTypeID";
            }
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowSetFlankerCallSizeAvailability)
            {
              sql += ", FlankerCallSizeAvailability";
            }
            // The WSID is bound as a SqlDbType.Int parameter. Columns added in later schemas are
            // requested only when the schema version supports them.
            sql += " from windowsets where windowsetid = @WindowSetID";
            using (System.Data.SqlClient.SqlConnection pplusConn = GetSQLConnection())
            {
              DataSet oWindowSetDataSet = new DataSet();

              using (SqlCommand oCmd = new SqlCommand(sql, pplusConn))
              {
                SqlParameter oParamWindowSetID = new SqlParameter("@WindowSetID", SqlDbType.Int);
                oParamWindowSetID.Value = WSID;
                oCmd.Parameters.Add(oParamWindowSetID);

                using (SqlDataAdapter oSQLAdapter = new SqlDataAdapter(oCmd))
                {
                  oSQLAdapter.Fill(oWindowSetDataSet, "WindowSet");
                }
              }

              // When no row matches, oWindowSet stays null and the method returns null without
              // throwing, unlike GetWindow.
              if (oWindowSetDataSet.Tables[0].Rows.Count > 0)
              {
                DataRow oWindowSetRow = oWindowSetDataSet.Tables[0].Rows[0];
                string sMoniker = (string)oWindowSetRow["Moniker"];
                oWindowSet = (AWindowset)GetWindowSetClass(WSID, sMoniker);
                if (oPKCachedData != null)
                {
                  DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Windowset, WSID.ToString(), false, oWindowSet,
                    m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                }

                oWindowSet.DisplayName = DataAccessStatic.Translate(oWindowSetRow["DISPNAME"].ToString(),
                                                                    TranslationTables.Windows, oWindowSet.WSID.ToString(),
                                                                    "DispName", m_bEnableTranslator, m_oTranslator);
                oWindowSet.Name = DataAccessStatic.Translate(oWindowSetRow["Name"].ToString(),
                                                             TranslationTables.Windows, oWindowSet.WSID.ToString(),
                                                             "Name", m_bEnableTranslator, m_oTranslator);
                oWindowSet.TreeID = (int)oWindowSetRow["TreeID"];
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                {
                  object oAttributeValue = oWindowSetRow["ProductConfigurationID"];
                  if (oAttributeValue != System.DBNull.Value)
                  {
                    oWindowSet.ProductConfiguration = (ProductConfigurations)Convert.ToInt32(oAttributeValue);
                  }
                  oAttributeValue = oWindowSetRow["ShapeID"];
                  if (oAttributeValue != System.DBNull.Value)
                  {
                    oWindowSet.Shape = (WindowTypes)(int)oAttributeValue;
                  }
                  oAttributeValue = oWindowSetRow["ProductTypeID"];
                  if (oAttributeValue != System.DBNull.Value)
                  {
                    oWindowSet.ProductType = (ProductTypes)(int)oAttributeValue;
                  }
                  oAttributeValue = oWindowSetRow["SeriesID"];
                  if (oAttributeValue != System.DBNull.Value)
                  {
                    oWindowSet.SeriesID = (int)oAttributeValue;
                  }
                  oAttributeValue = oWindowSetRow["BaseProductTypeID"];
                  if (oAttributeValue != System.DBNull.Value)
                  {
                    oWindowSet.BaseProductType = (ProductTypes)(int)oAttributeValue;
                  }
                  oAttributeValue = oWindowSetRow["ObjectTypeID"];
                  if (oAttributeValue != System.DBNull.Value)
                  {
                    oWindowSet.ObjectType = (WindowObjectTypes)Convert.ToInt32(oAttributeValue);
                  }
                }
                oWindowSet.Facing = (FacingTypes)oWindowSetRow["Facing"];
                // Paired facing must be answered by the left-hand window. Every other facing can
                // be answered by either side.
                oWindowSet.FacingAnsweredBy = (oWindowSet.Facing == FacingTypes.Paired) ? AnsweredBy.LeftHand : AnsweredBy.Either;
                // These columns are read as int and converted to bool, so a DBNull in any of them
                // throws InvalidCastException.
                oWindowSet.Stackable = Convert.ToBoolean((int)oWindowSetRow["Stackable"]);
                oWindowSet.KeepGrowVisible = Convert.ToBoolean((int)oWindowSetRow["KeepGrowVisible"]);
                oWindowSet.AllowCenterStack = Convert.ToBoolean((int)oWindowSetRow["CenterStack"]);
                if ((m_eCurrentSchemaVersion >= DBSchemaVersions.WindowSetFlankerCallSizeAvailability) &&
                    (oWindowSetRow["FlankerCallSizeAvailability"] != System.DBNull.Value))
                {
                  // FlankerCallSizeAvailability is read as a byte before the enum cast. It is
                  // skipped when the value is null.
                  oWindowSet.FlankerCallSizeAvailability = (FlankerCallSizeAvailability)
                                                           (int)Convert.ToByte(oWindowSetRow["FlankerCallSizeAvailability"]);
                }

                if (oWindowSet.ObjectType == WindowObjectTypes.Normal)
                {
                  DataAccessStatic.SetWindowsetParentTreeInfo(oWindowSet, null, m_eCurrentSchemaVersion, pplusConn);

                  //query the database
                  oWindowSet.Standards = (StandardList)GetAllWindowSetStandards(WSID, null, pplusConn);
                  // A set stays stackable only when it has at least one inclusion. A count of zero
                  // turns stacking off.
                  if (oWindowSet.Stackable)
                  {
                    oWindowSet.Stackable = (GetWindowSetInclusionCount(WSID, pplusConn) != 0);
                  }
                }
                // The cast to int compares the schema version against 4 numerically. ExecuteScalar
                // returns the first WID only, so with several skeleton windows any extra ones are
                // ignored.
                if ((m_oAppConfig != null) && (m_oAppConfig.UseProductGroupDates) && (4 <= (int)m_eCurrentSchemaVersion) &&
                    (oWindowSet.ObjectType == WindowObjectTypes.Normal))
                {
                  // Normal window sets should no longer have multiple skeleton windows, but just
                  // to prevent backward compatibility problems b/t dox and legacy data, we'll leave
                  // this legacy check in.  Plus, we don't really need to differentiate handling for
                  // this based on window versus window set.
                  sql = "select WID from WindowsToWindowSets where WSID = @WindowSetID";
                  using (SqlCommand oCmd = new SqlCommand(sql, pplusConn))
                  {
                    SqlParameter oParamWindowSetID = new SqlParameter("@WindowSetID", SqlDbType.Int);
                    oParamWindowSetID.Value = WSID;
                    oCmd.Parameters.Add(oParamWindowSetID);

                    object oTempWID = oCmd.ExecuteScalar();
                    if ((oTempWID != System.DBNull.Value) && (oTempWID != null))
                    {
                      oWindowSet.AssociatedWID = (int)oTempWID;
                    }
                  }
                }

                // Any error while reading MullsDefineStandard is swallowed, and the value keeps
                // its default.
                try
                {
                  if (oWindowSetRow["MullsDefineStandard"] != System.DBNull.Value)
                  {
                    oWindowSet.MullsDefineStandard = Convert.ToBoolean((int)oWindowSetRow["MullsDefineStandard"]);
                  }

                }
                catch
                {
                  // we don't want anything to break no matter what.
                  // (this try/catch block is a quick fix for a customer db defect.  afterwards,
                  // it might be a good idea to make sure no additional processing in this method
                  // needs to go even when an error occurs here.  most likely there is no other code that needs this,
                  // it was just placed right in the middle of other code.)
                }

                if (ePKDataMethod == PKDataMethods.DBDriven)
                {
                  // Dimension Stuff
                  oWindowSet.Dimensions = GetWindowSetDimensions(oWindowSet.WSID, pplusConn);

                  oWindowSet.LayoutQuestions = DataAccessStatic.GetWindowSetLayoutQuestions(oWindowSet.WSID, m_eCurrentSchemaVersion, true, null, m_bEnableTranslator, m_oTranslator, pplusConn, m_oAppConfig);

                  // System setting stuff
                  oWindowSet.SystemSettings = GetWindowSetSystemSettings(WSID, pplusConn);
                }
                else if (ePKDataMethod == PKDataMethods.FromPK)
                {
                  DataAccessStatic.LoadWindowsetPKGeneratedQA(oWindowSet, m_oAppConfig);
                }
                else
                {
                  throw new Exception("ERROR - no DB method? " + ePKDataMethod.ToString());
                }

                // Merging with template window sets can call GetWindowSet recursively through the
                // delegate that is passed in.
                DataAccessStatic.MergeWithTemplateWindowSets(pplusConn, oWindowSet, WSID,
                                                             GetWindowSet, this);

                if (oWindowSet.ObjectType == WindowObjectTypes.Normal)
                {
                  oWindowSet.GrilleQuestionGroup = DataAccessStatic.GetGrilleQuestionGroupFull(pplusConn, true,
                    m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator, ref m_oCachedGrilleGroup);
                }

                // A clone is cached, so the returned instance can be changed without affecting the
                // cache.
                m_WindowSetCache.AddData((AWindowset)oWindowSet.Clone(), WSID);
              }
            }
          }
        }
        // Update the window set display name with any alternate display names:
        if ((oWindowSet != null) && (oWindowSet.ObjectType == WindowObjectTypes.Normal))
        {

          // The alternate description replaces DisplayName only when it is non-null. This applies
          // to cached window sets as well as freshly loaded ones.
          m_Retry.ExecuteWithRetry((pplusConn) =>
          {
            string sAltDescription = DataAccessStatic.GetWindowSetAltDescription(m_gClientID, WSID, pplusConn,
              m_eCurrentSchemaVersion, null, m_oCache, m_oCacheSettings);
            if (sAltDescription != null)
            {
              oWindowSet.DisplayName = sAltDescription;
            }
            return;
          });

          // Get the relevant product filtering info for the window set.
          DataAccessStatic.LoadWindowSetProductGroups(oWindowSet,
                                                      (m_oAppConfig != null) ? m_oAppConfig.UseProductGroupDates :
                                                                               false,
                                                      UsedProductGroupObjectFilterTypes, m_oProductGroupHelper,
                                                      ProductGroups,
                                                      m_gClientID, m_sBizSegmentCode, CentralizedProductFilterRules);
          // Must only call this if, at the end of applying all the window set product groups, we have finished
          // indeed with the product group FILTERING -- i.e. the window set still is allowed to exist after
          // applying all the product groups.
          // So, we must call this AFTER we apply the product groups.
          try
          {
            oWindowSet.InitializeWrap();
          }
          catch (Exception e)
          {
            // Errors from InitializeWrap are rethrown unless clsPKError.HandleError reports them
            // handled.
            if (!clsPKError.HandleError(e))
            {
              throw;
            }
          }
        }

        // m_iWSID is updated even when the result is null. Later GetWindow calls use it to load
        // product groups.
        m_iWSID = WSID;
        return oWindowSet;
      }
    }

    /// <summary>
    /// Returns the collection of Window Set IDs that should be filtered out based on
    /// multiple product groups/ prices.
    /// </summary>
    /// <returns></returns>
    public HashSet<int> GetFilteredWindowSetIDs()
    {
      // Filtered IDs are computed once per instance, and the lack of a lock allows concurrent
      // first calls to compute them twice. After that the result is reused until
      // m_FilteredWindowSetsCache is reset.
      if (m_FilteredWindowSetsCache == null)
      {
        m_Retry.ExecuteWithRetry((pplusConn) =>
          m_FilteredWindowSetsCache = DataAccessStatic.GetFilteredWindowsets(pplusConn, null,
          oClientInfo, oUser,
          m_eWebContext, m_eCurrentSchemaVersion,
          m_oCache, m_oCacheSettings,
          CentralizedProductFilterRules));
      }
      return m_FilteredWindowSetsCache;
    }

    /// <summary>
    /// Get the name of a series from its ID.
    /// </summary>
    /// <param name="seriesID">The ID of the series for which a name is requested</param>
    /// <returns>The series name</returns>
    public string GetSeriesNameFromID(int seriesID)
    {
      using (System.Data.SqlClient.SqlConnection pplusConn = GetSQLConnection())
      {
        return GetSeriesNameFromID(seriesID, pplusConn);
      }
    }

    /// <summary>
    /// Get the name of a series from its ID using an externally provided connection.
    /// </summary>
    /// <param name="seriesID">The ID of the series for which a name is requested</param>
    /// <param name="pplusConn">The database connection to use</param>
    /// <returns>The series name</returns>
    private string GetSeriesNameFromID(int seriesID, System.Data.SqlClient.SqlConnection pplusConn)
    {
      // An empty string is returned when no row matches or when BackendName is null.
      string tempName = string.Empty;

      // Type 1 selects the series rows in Templates. The ID is an int, so joining it into the
      // query text cannot add SQL syntax.
      using (SqlCommand oCmd = new SqlCommand("SELECT BackendName FROM Templates WHERE [Type] = 1 AND ID = " + seriesID.ToString(), pplusConn))
      {
        using (IDataReader oReader = oCmd.ExecuteReader())
        {
          if (oReader.Read())
          {
            object oTemp = oReader["BackendName"];
            if (oTemp != System.DBNull.Value)
            {
              tempName = (string)oTemp;
            }
          }
        }
      }
      return tempName;
    }

    /// <summary>
    /// Gets the name of the specified TokenNode.
    /// </summary>
    /// <param name="tokenNodeID">ID of the token node.</param>
    /// <returns></returns>
    public string GetTokenNodeName(int tokenNodeID)
    {
      return m_Retry.ExecuteWithRetry((pplusConn) => DataAccessStatic.GetTokenNodeName(tokenNodeID, pplusConn,
        m_eCurrentSchemaVersion, null, m_oCache, m_oCacheSettings));
    }

    /// <summary>
    /// Gets the id of the specified TokenNode.
    /// </summary>
    /// <param name="tokenNodeName">Name of the token node.</param>
    /// <returns></returns>
    public int GetTokenNodeID(string tokenNodeName)
    {
      return m_Retry.ExecuteWithRetry((pplusConn) => DataAccessStatic.GetTokenNodeID(tokenNodeName, pplusConn,
        m_eCurrentSchemaVersion, null, m_oCache, m_oCacheSettings));
    }

    /// <summary>
    /// Retrieve a list of dimensions that a window contains.
    /// </summary>
    /// <param name="WID">WID (windowID) of the Window, from whose
    /// database data the dimensions are fetched</param>
    /// <returns>List of dimensions</returns>
    public DimensionList GetWindowDimensions(int WID, int WSID)
    {
      using (System.Data.SqlClient.SqlConnection pplusConn = GetSQLConnection())
      {
        return GetWindowDimensions(WID, WSID, pplusConn);
      }
    }

    /// <summary>
    /// Retrieve a list of dimensions that a window contains.
    /// </summary>
    /// <param name="WID">WID of the Window, from whose database data the dimensions are fetched</param>
    /// <param name="pplusConn">The database connection to use.</param>
    /// <returns>List of dimensions</returns>
    private DimensionList GetWindowDimensions(int WID, int WSID, System.Data.SqlClient.SqlConnection pplusConn)
    {
      DimensionList dimensions = new DimensionList();

      // Grab the window's dimensions (as many as there are)
      using (SqlCommand oCmd = new SqlCommand(
        "select WindowDimensions.*, WindowsToDimensions.DefinesStandard " +
        "FROM WindowDimensions INNER JOIN WindowsToDimensions ON WindowDimensions.DimensionID = WindowsToDimensions.DimensionID " +
        "where WindowsToDimensions.WindowID = @WID " +
        "order by DimensionOrder",
        pplusConn))
      {
        oCmd.Parameters.AddWithValue("@WID", WID);
        oCmd.CommandType = CommandType.Text;

        using (SqlDataReader oSQLReader = oCmd.ExecuteReader())
        {
          while (oSQLReader.Read())
          {
            // Rows arrive ordered by DimensionOrder, and that order is preserved in the list.
            // DefinesStandard is true only for the value 1.
            Dimension dim = LoadDimensionReader(oSQLReader, TranslationTables.WindowDimensions, true);
            dim.DefinesStandard = ((int)oSQLReader["DefinesStandard"] == 1);
            dimensions.Add(dim);
          }
        }
      }

      // We might have to update the Window Dimension Lists with window set dimension answers
      // depending on what Parameter was set during the database configuration.
      // Wrapped inside function that gets called here as well as PKLL.
      DataAccessStatic.LoadDimensionAnswers(WID, dimensions, TranslationTables.WindowDimensionAnswers, true,
                                            pplusConn, m_eCurrentSchemaVersion, m_bEnableTranslator,
                                            m_oTranslator);

      return dimensions;
    }


    /// <summary>
    /// Get all the dimensions for a particular window set.
    /// </summary>
    /// <param name="WSID">Database key for the window set</param>
    /// <returns>List of dimensions for the windowset WSID</returns>
    public DimensionList GetWindowSetDimensions(int WSID)
    {
      using (System.Data.SqlClient.SqlConnection pplusConn = GetSQLConnection())
      {
        return GetWindowSetDimensions(WSID, pplusConn);
      }
    }
  }
}
