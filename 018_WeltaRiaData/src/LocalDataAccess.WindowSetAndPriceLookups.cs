using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SQLite;
using System.Data.SqlServerCe;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.LocalDataAccess;

using ZALDETIA.User;

using RaptorDB;
using FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
    /// <summary>
    /// Provides default Data Access for Local configurator
    /// </summary>
    public partial class LocalDataAccess : IInternalDataAccess
    {
        #region GetWindowSet methods
        /// <summary>
        /// Get a windowset object
        /// </summary>
        /// <param name="WSID">WSID of window</param>
        /// <param name="checkProductFilters">Should we check product filters?</param>
        /// <returns>Windowset Object</returns>
        public object GetWindowSet(int WSID, bool checkProductFilters)
        {
            // The whole load runs under m_oLocker because it reads and fills the shared caches
            // (m_WindowSetCache, the grille group) and sets m_iWSID.
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSet");

                // filter products, if needed
                if (checkProductFilters && oClientInfo != null)
                {
                    // The filtered set is built once per instance and cached. A hidden window set
                    // throws instead of returning null, so callers can tell "filtered" apart from
                    // "not found".
                    if (GetFilteredWindowSetIDs().Contains(WSID))
                    {
                        string cFullName = this.GetWindowSetFullName(WSID);
                        throw new FilteredWindowsetException(String.Format(Strings.WindowSetHidden, cFullName, WSID));
                    }
                }

                PKCachedData oCachedData = DataAccessStatic.GetPKDataCache(m_oPKDataCache, m_iCurrentBrandID);

                AWindowset oWS = null;
                // The prebuilt PK cache is skipped while that cache is itself being created, so
                // the load comes from the database rather than from a half-built cache.
                if ((!CreatingPKCache) && (oCachedData != null) && (oCachedData.WindowSetCacheClass.ContainsKey(WSID)))
                {
                    AWindowset oPKCachedWS = oCachedData.WindowSetCacheClass[WSID];

                    // clone it
                    oWS = (AWindowset)oPKCachedWS.Clone(this);

                    DataAccessStatic.FillWindowSetProperties(oWS, this);

                    DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.LocalDLL, WSID.ToString(), true, oPKCachedWS, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                }
                else
                {
                    // On the first call the local cache is only created, not queried, because it
                    // is known to be empty.
                    if (m_WindowSetCache == null)
                    {
                        m_WindowSetCache = new ZALDETIACacheGeneric<int, AWindowset>();
                    }
                    else
                    {
                        AWindowset oWSFromCache = m_WindowSetCache.GetData(WSID);
                        if (oWSFromCache != null)
                        {
                            oWS = (AWindowset)oWSFromCache.Clone(this);
                            DataAccessStatic.FillWindowSetProperties(oWS, this);
                        }
                    }

                    if (oWS == null)
                    {
                        //Get the specific window Info
                        int iTreeID = -1;
                        string cMoniker = null, cDispName = null, cName = null;
                        object ProductConfigurationID = DBNull.Value, ShapeID = DBNull.Value, ProductTypeID = DBNull.Value;
                        object SeriesID = DBNull.Value, BaseProductTypeID = DBNull.Value, ObjectTypeID = DBNull.Value;
                        bool bFound = false;
                        FacingTypes eFacing = FacingTypes.NotSupported;
                        string cSQL;
                        bool bStackable = false, bKeepGrowVisible = false, allowCenterStack = false;
                        object chkStandard = DBNull.Value;    // can be null
                        FlankerCallSizeAvailability eFlankerAvailability = FlankerCallSizeAvailability.Available;

                        cSQL = "select Moniker, DISPNAME, NAME, TreeID, Facing, Stackable, KeepGrowVisible, CenterStack, MullsDefineStandard";

                        // Extra columns exist only in newer schemas. The same version checks guard
                        // the reads below, so the reader never asks for a column that was not
                        // selected.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                            cSQL += ", ShapeID, ProductTypeID, SeriesID, ProductConfigurationID, BaseProductTypeID, ObjectTypeID";
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowSetFlankerCallSizeAvailability)
                            cSQL += ", FlankerCallSizeAvailability";
                        cSQL += " from windowsets where windowsetid = " + WSID.ToString();

                        using (DbCommand oComm = DBFactory.GetCommand(m_ProviderType, cSQL, pplusConn))
                        {
                            using (DbDataReader dr = oComm.ExecuteReader())
                            {
                                if (dr.Read())
                                {
                                    bFound = true;
                                    // This is a direct cast, so a NULL Moniker throws. DISPNAME
                                    // and Name go through ToString and become an empty string
                                    // instead.
                                    cMoniker = (string)dr["Moniker"];
                                    cDispName = dr["DISPNAME"].ToString();
                                    cName = dr["Name"].ToString();
                                    iTreeID = System.Convert.ToInt32(dr["TreeID"]);

                                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                                    {
                                        ProductConfigurationID = dr["ProductConfigurationID"];
                                        ShapeID = dr["ShapeID"];
                                        ProductTypeID = dr["ProductTypeID"];
                                        SeriesID = dr["SeriesID"];
                                        BaseProductTypeID = dr["BaseProductTypeID"];
                                        ObjectTypeID = dr["ObjectTypeID"];
                                    }

                                    eFacing = (FacingTypes)System.Convert.ToInt32(dr["Facing"]);
                                    bStackable = System.Convert.ToBoolean((System.Convert.ToInt32(dr["Stackable"])));
                                    bKeepGrowVisible = System.Convert.ToBoolean(System.Convert.ToInt32(dr["KeepGrowVisible"]));
                                    allowCenterStack = System.Convert.ToBoolean(System.Convert.ToInt32(dr["CenterStack"]));
                                    chkStandard = dr["MullsDefineStandard"];

                                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowSetFlankerCallSizeAvailability)
                                    {
                                        // A NULL flanker availability keeps the default,
                                        // Available.
                                        if (dr["FlankerCallSizeAvailability"] != DBNull.Value)
                                            eFlankerAvailability = (FlankerCallSizeAvailability)System.Convert.ToByte(dr["FlankerCallSizeAvailability"]);
                                    }
                                }
                            }
                        }

                        // When the row is missing, oWS stays null and the method returns null.
                        // Nothing is cached for that id.
                        if (bFound)
                        {
                            // get the specific window object
                            oWS = (AWindowset)GetWindowSetClass(WSID, cMoniker);

                            if (oCachedData != null)
                            {
                                DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.LocalDLL, WSID.ToString(), false, oWS, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                            }

                            oWS.DisplayName = DataAccessStatic.Translate(cDispName, TranslationTables.WindowSets, oWS.WSID.ToString(), "DispName", m_bEnableTranslator, m_oTranslator);
                            oWS.Name = DataAccessStatic.Translate(cName, TranslationTables.WindowSets, oWS.WSID.ToString(), "Name", m_bEnableTranslator, m_oTranslator);
                            oWS.TreeID = iTreeID;

                            if (m_eCurrentSchemaVersion >= DBSchemaVersions.AutoPK1)
                            {
                                if (ProductConfigurationID != DBNull.Value)
                                {
                                    oWS.ProductConfiguration =
                                        (ProductConfigurations)System.Convert.ToInt32(ProductConfigurationID);
                                }
                                if (ShapeID != DBNull.Value)
                                {
                                    oWS.Shape =
                                        (WindowTypes)System.Convert.ToInt32(ShapeID);
                                }
                                if (ProductTypeID != DBNull.Value)
                                {
                                    oWS.ProductType =
                                        (ProductTypes)System.Convert.ToInt32(ProductTypeID);
                                }
                                if (SeriesID != DBNull.Value)
                                {
                                    oWS.SeriesID = System.Convert.ToInt32(SeriesID);
                                }
                                if (BaseProductTypeID != DBNull.Value)
                                {
                                    oWS.BaseProductType =
                                        (ProductTypes)System.Convert.ToInt32(BaseProductTypeID);
                                }
                                if (ObjectTypeID != DBNull.Value)
                                {
                                    oWS.ObjectType =
                                        (WindowObjectTypes)System.Convert.ToInt32(ObjectTypeID);
                                }
                            }

                            oWS.Facing = eFacing;
                            // A facing that is not supported is left for the layout engine to answer. Any
                            // stored facing counts as answered by the user.
                            oWS.FacingAnsweredBy = (eFacing == FacingTypes.NotSupported) ? AnsweredBy.LayoutEngine : AnsweredBy.User;

                            oWS.Stackable = bStackable;
                            oWS.KeepGrowVisible = bKeepGrowVisible;
                            oWS.AllowCenterStack = allowCenterStack;
                            oWS.FlankerCallSizeAvailability = eFlankerAvailability;

                            if (oWS.ObjectType == WindowObjectTypes.Normal)
                            {
                                DataAccessStatic.SetWindowsetParentTreeInfo(oWS, m_ProviderType, this.m_eCurrentSchemaVersion, this.pplusConn);

                                // set standards...
                                oWS.Standards =
                                    (StandardList)GetAllWindowSetStandards(WSID, null);

                                // verify stackable...
                                if (bStackable)
                                    oWS.Stackable = (GetWindowSetInclusionCount(WSID) != 0);
                            }

                            if ((m_oAppConfig != null && m_oAppConfig.UseProductGroupDates) && (m_eCurrentSchemaVersion >= DBSchemaVersions.TreeTokens))
                            {
                                if (oWS.ObjectType == WindowObjectTypes.Normal)
                                {
                                    cSQL = "select WID from WindowsToWindowSets where WSID = " + WSID.ToString();

                                    using (DbCommand oComm = DBFactory.GetCommand(m_ProviderType, cSQL, pplusConn))
                                    {
                                        object oWID = oComm.ExecuteScalar();
                                        if (oWID != null && oWID != DBNull.Value)
                                            oWS.AssociatedWID = System.Convert.ToInt32(oWID);
                                    }
                                }
                            }

                            // Try to set mullsStandard
                            if (chkStandard != DBNull.Value)
                            {
                                // A value that cannot be converted is ignored, and the default on
                                // the object stays in place.
                                try { oWS.MullsDefineStandard = System.Convert.ToBoolean((System.Convert.ToInt32(chkStandard))); }
                                catch { }
                            }

                            // Dimensions, layout questions and system settings come from the
                            // database only in DBDriven mode. FromPK mode loads generated Q&A
                            // instead, and any other mode is an error.
                            if (this.ePKDataMethod == PKDataMethods.DBDriven)
                            {
                                //get the dimensions and add them to the set
                                oWS.Dimensions = this.GetWindowSetDimensions(oWS.WSID);

                                oWS.LayoutQuestions = DataAccessStatic.GetWindowSetLayoutQuestions(oWS.WSID, m_eCurrentSchemaVersion, false, m_ProviderType, m_bEnableTranslator, m_oTranslator, pplusConn, m_oAppConfig);
                                oWS.SystemSettings = GetWindowSetSystemSettings(WSID);
                            }
                            else if (this.ePKDataMethod == PKDataMethods.FromPK)
                            {
                                DataAccessStatic.LoadWindowsetPKGeneratedQA(oWS, m_oAppConfig);
                            }
                            else
                            {
                                throw new Exception("ERROR - no DB method? " + ePKDataMethod.ToString());
                            }

                            // Check for any manufacturer specific options
                            DataAccessStatic.MergeWithTemplateWindowSets(this.pplusConn, oWS, WSID, this.GetWindowSet, this);

                            //Get Standard/Manufacturer Options if good
                            if (oWS.ObjectType == WindowObjectTypes.Normal)
                            {
                                oWS.GrilleQuestionGroup = DataAccessStatic.GetGrilleQuestionGroupFull(this.pplusConn, false, m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator, ref m_oCachedGrilleGroup);
                            }
                            // A clone is cached, not oWS, because the steps below still change oWS
                            // with per-client data (alternate description, product groups).
                            m_WindowSetCache.AddData((AWindowset)(oWS.Clone()), WSID);
                        }
                    }
                }

                // Client-specific changes run on every path, cached or not, and are never stored
                // in the cache.
                if ((oWS != null) && (oWS.ObjectType == WindowObjectTypes.Normal))
                {
                    string cAltDescription = DataAccessStatic.GetWindowSetAltDescription(this.m_gClientID, WSID, new OnDemandConnection(pplusConn, false), m_eCurrentSchemaVersion, m_ProviderType, this.m_oCache, this.m_oCacheSettings);
                    if (cAltDescription != null)
                    {
                        oWS.DisplayName = cAltDescription;
                    }                                                           

                    DataAccessStatic.LoadWindowSetProductGroups(oWS, m_oAppConfig != null && m_oAppConfig.UseProductGroupDates, this.UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, this.ProductGroups, this.m_gClientID, this.m_sBizSegmentCode, this.CentralizedProductFilterRules);

                    // Errors while starting the wrap are rethrown unless the PK error handler
                    // reports them as handled.
                    try { oWS.InitializeWrap(); }
                    catch (Exception oEx) { if (!ZALDETIA.PKError.clsPKError.HandleError(oEx)) { throw; } }
                }

                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
                m_iWSID = WSID;
                return oWS;
            }
        }
        #endregion

        public HashSet<int> GetFilteredWindowSetIDs()
        {
            if (m_FilteredWindowSetsCache == null)
            {
                m_FilteredWindowSetsCache = DataAccessStatic.GetFilteredWindowsets(new OnDemandConnection(this.pplusConn, false), m_ProviderType, this.oClientInfo, this.oUser, this.m_eWebContext, this.m_eCurrentSchemaVersion, this.m_oCache, this.m_oCacheSettings, this.CentralizedProductFilterRules);
            }

            return m_FilteredWindowSetsCache;
        }

        public string GetSeriesNameFromID(int seriesID)
        {
            string cSeriesName = string.Empty;
            // A missing row or a NULL BackendName gives an empty string, not null.
            string sqlStatement = "SELECT BackendName FROM Templates WHERE [Type] = 1 AND ID = " + seriesID.ToString();

            using (DbCommand comm = DBFactory.GetCommand(m_ProviderType, sqlStatement, this.pplusConn))
            using (DbDataReader dr = comm.ExecuteReader())
            {
                if (dr.Read())
                {
                    object oName = dr["BackendName"];
                    if (oName != DBNull.Value)
                    {
                        cSeriesName = (string)oName;
                    }
                }
            }

            return cSeriesName;
        }

        public string GetTokenNodeName(int tokenNodeID)
        {
            return DataAccessStatic.GetTokenNodeName(tokenNodeID, new OnDemandConnection(this.pplusConn, false), this.m_eCurrentSchemaVersion, m_ProviderType, this.m_oCache, this.m_oCacheSettings);
        }

        public int GetTokenNodeID(string tokenNodeName)
        {
            return DataAccessStatic.GetTokenNodeID(tokenNodeName, new OnDemandConnection(this.pplusConn, false), this.m_eCurrentSchemaVersion, m_ProviderType, this.m_oCache, this.m_oCacheSettings);
        }

        #region lookupPricingDimInterpolation
        /// <summary>
        /// Return interpolated dim pricing value
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="priceBook">Integer Price Book</param>
        /// <param name="edgeInterpolation">Interpolation boundary behavior</param>
        /// <returns>Returns dim pricing value - Otherwise float 999999f</returns>
        public float LookupPricingDimInterpolation(string PriceCode, int PriceGroup, float Width,
            float Height, int priceBook, EdgeInterpolation edgeInterpolation)
        {
            return LookupPricingDimInterpolation(PriceCode, PriceGroup, Width,
                Height, priceBook, string.Empty, edgeInterpolation);
        }

        /// <summary>
        /// Return interpolated dim pricing value
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="priceBook">Integer Price Book</param>
        /// <param name="bizSegment">Config Business Segment</param>
        /// <param name="edgeInterpolation">Interpolation boundary behavior</param>
        /// <returns>Returns dim pricing value - Otherwise float 999999f</returns>
        public float LookupPricingDimInterpolation(string PriceCode, int PriceGroup, float Width,
            float Height, int priceBook, string bizSegment, EdgeInterpolation edgeInterpolation)
        {
            // NaN or infinite sizes would make the comparisons and the interpolation meaningless,
            // so they return the 999999 "no price" sentinel at once.
            if (Single.IsNaN(Width) || Single.IsNaN(Height) ||
                Single.IsInfinity(Width) || Single.IsInfinity(Height))
            {
                return 999999f;
            }

            float fPrice = 999999f;
            bool NoMatchOnMax = false;
            bool NoMatchOnMin = false;
            float PriceLower = 999999f;
            float PriceRight = 999999f;
            float PriceLeft = 999999f;
            float PriceUpper = 999999f;
            float MaxWidth = float.MinValue;
            float MinWidth = float.MaxValue;
            float MaxHeight = float.MinValue;
            float MinHeight = float.MaxValue;

            #region SQL
            string lowerLeftSQL =
@"SELECT ";
            // Row limiting depends on the provider: SQL Server needs TOP 1 after SELECT, SQLite
            // needs LIMIT 1 at the end. Any other provider gets no limit, and only the first row
            // read is used.
            if (m_ProviderType == CommonLibrary.DataProviderType.SqlServer)
            {
                lowerLeftSQL +=
@"TOP 1 ";
            }
            // {0} and {1} take the width and height comparison operators, and {2} and {3} take the
            // sort directions, so one template serves all four corner queries. Within a tie on
            // size, the later StartQuoteDate and then the later EffectiveDate sort first. Price
            // book 0 or NULL and an empty or NULL BizSegment match every caller.
            lowerLeftSQL +=
 @" [Price], [Width], [Height]
                                    FROM     [DimPricing]
                                             LEFT OUTER JOIN [ProductGroups] PG
                                             ON       PG.[ID] = [DimPricing].[ProdGroupID]
                                    WHERE    PriceCode        = @PriceCode
                                    AND      [GroupID]        = @PriceGroup
                                    AND      [Width]         {0} @Width
                                    AND      [Height]        {1} @Height
                                    AND
                                             (
                                                      PriceBook IS NULL 
                                             OR       PriceBook = 0
                                             OR       PriceBook = @PriceBook
                                             )
                                    AND
                                             (
                                                      BizSegment       = @BizSegment
                                             OR       BizSegment       = ''
                                             OR       BizSegment IS NULL
                                             )
                                    AND
                                             (
                                                      EffectiveDate      <= @CurrentDate
                                             OR       EffectiveDate IS NULL
                                             )
                                    AND
                                             (
                                                      PG.StartQuoteDate      <= @CurrentDate
                                             OR       PG.StartQuoteDate IS NULL
                                             )
                                    AND
                                             (
                                                      PG.StopQuoteDate      >= @CurrentDate
                                             OR       PG.StopQuoteDate IS NULL
                                             )
                                    ORDER BY [Width] {2},
                                             [Height] {3},
                                             PG.StartQuoteDate DESC,
                                             EffectiveDate DESC";

            if (m_ProviderType == DataProviderType.SQLite)
            {
                lowerLeftSQL += " LIMIT 1";
            }

            using (IDbCommand oDbCommand = DBFactory.GetCommand(m_ProviderType))
            {
                oDbCommand.Connection = pplusConn;
                // First corner query: the smallest grid point with Width >= requested and Height
                // >= requested, ordered ascending on both. It seeds MaxWidth, MaxHeight and
                // PriceLower. No row here means the size lies beyond the top edge of the book,
                // which sets NoMatchOnMax.
                oDbCommand.CommandText = string.Format(lowerLeftSQL, ">=", ">=", "ASC", "ASC");
                oDbCommand.CommandType = CommandType.Text;
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@PriceCode",
                    (PriceCode.Trim().Length == 0 ? null : SafeString(PriceCode))));
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@PriceGroup", PriceGroup));
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@Width", Width));
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@Height", Height));
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@PriceBook", priceBook));
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@BizSegment", bizSegment));
                oDbCommand.Parameters.Add(DBFactory.GetParameter(
                    m_ProviderType, "@CurrentDate", EffectiveOrCurrentDate));

                using (IDataReader dr = oDbCommand.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        PriceLower = System.Convert.ToSingle(dr["Price"]);

                        // This is our initial max width, but we could get a
                        // 'better' in the search below.
                        MaxWidth = System.Convert.ToSingle(dr["Width"]);

                        // The same is true for the max height
                        MaxHeight = System.Convert.ToSingle(dr["Height"]);
                    }
                    else
                    {
                        // no match on max
                        NoMatchOnMax = true;
                    }
                }

                // Second corner: Width >= requested, Height <= requested. It can only widen
                // MaxWidth and shrink MinHeight, because Math.Max and Math.Min keep the value
                // already seeded.
                oDbCommand.CommandText =
                string.Format(lowerLeftSQL, ">=", "<=", "ASC", "DESC");

                using (IDataReader dr = oDbCommand.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        PriceRight = System.Convert.ToSingle(dr["Price"]);
                        MaxWidth = Math.Max(System.Convert.ToSingle(dr["Width"]), MaxWidth);
                        MinHeight = Math.Min(System.Convert.ToSingle(dr["Height"]), MinHeight);
                    }
                }

                // Third corner: Width <= requested, Height >= requested, feeding PriceLeft,
                // MinWidth and MaxHeight.
                oDbCommand.CommandText =
                string.Format(lowerLeftSQL, "<=", ">=", "DESC", "ASC");
                using (IDataReader dr = oDbCommand.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        PriceLeft = System.Convert.ToSingle(dr["Price"]);
                        MinWidth = Math.Min(System.Convert.ToSingle(dr["Width"]), MinWidth);
                        MaxHeight = Math.Max(System.Convert.ToSingle(dr["Height"]), MaxHeight);
                    }
                }

                // Fourth corner: Width <= requested and Height <= requested, ordered descending so
                // the nearest point below wins. No row means the size lies below the bottom edge,
                // which sets NoMatchOnMin.
                oDbCommand.CommandText =
                string.Format(lowerLeftSQL, "<=", "<=", "DESC", "DESC");
                using (IDataReader dr = oDbCommand.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        PriceUpper = System.Convert.ToSingle(dr["Price"]);
                        MinWidth = Math.Min(System.Convert.ToSingle(dr["Width"]), MinWidth);
                        MinHeight = Math.Min(System.Convert.ToSingle(dr["Height"]), MinHeight);
                    }
                    else
                    {
                        // no match on min
                        NoMatchOnMin = true;
                    }
                }
            }
            #endregion

            // verify our min/max dimensions
            // HACK - these statements handle the failed extrapolation
            // caused by the user trying to create a window outside 
            // of the range of the edges of our price book
            switch (edgeInterpolation)
            {
                // ZeroPad: when there is no grid point below the requested size, the missing
                // minimum edge is treated as dimension 0 with price 0, so the price is
                // interpolated toward zero. A missing maximum still returns the sentinel.
                case EdgeInterpolation.ZeroPad:
                    {
                        if (NoMatchOnMax == true)
                        {
                            return fPrice;
                        }

                        if (NoMatchOnMin == true)
                        {
                            // MinWidth still at float.MaxValue means no query with Width <=
                            // requested returned a row, so the left-side prices were never read.
                            if (MinWidth == float.MaxValue)
                            {
                                MinWidth = 0F;
                                PriceLeft = 0F;
                                PriceUpper = 0F;
                            }

                            if (MinHeight == float.MaxValue)
                            {
                                MinHeight = 0F;
                                PriceUpper = 0F;
                                PriceRight = 0F;
                            }
                        }
                        break;
                    }
                // AllDims only prices sizes fully enclosed by grid points on both sides. Any
                // missing corner returns the sentinel.
                case EdgeInterpolation.AllDims:
                    {
                        if (NoMatchOnMax == true | NoMatchOnMin == true)
                        {
                            return fPrice;
                        }

                        break;
                    }
                // BestFit: a missing minimum edge is copied from the maximum edge, so the price
                // stays flat at the nearest known points instead of falling toward zero.
                case EdgeInterpolation.BestFit:
                    {
                        if (NoMatchOnMax == true)
                        {
                            return fPrice;
                        }

                        if (NoMatchOnMin == true)
                        {
                            if (MinWidth == float.MaxValue)
                            {
                                MinWidth = MaxWidth;
                                PriceLeft = PriceLower;
                                PriceUpper = PriceRight;
                            }

                            // This runs after the width block. When both edges are missing,
                            // PriceUpper ends up taking the PriceLeft value that was just copied
                            // from PriceLower.
                            if (MinHeight == float.MaxValue)
                            {
                                MinHeight = MaxHeight;
                                PriceUpper = PriceLeft;
                                PriceRight = PriceLower;
                            }
                        }

                        break;
                    }
                // Any other mode skips edge handling. The float.MinValue and float.MaxValue bounds
                // may then flow into the interpolation and produce extreme or non-finite prices.
                default:
                    break;
            }

            // check for exact dimension match
            if (MaxWidth == MinWidth && MaxHeight == MinHeight)
            {
                fPrice = PriceLower;
            }
            // Perform a single extrapolation for a fixed width w
            else if (MaxWidth == MinWidth)
            {
                // This code extrapolates a price by holding the
                // width constant and varing the height.  
                // The function uses the upper and lower left prices (at height)
                //
                //   |                          
                //      +------------+  Ph   PriceHigh
                //   h |            |
                //   e |            |
                //   i |            |
                //   g |            |
                //   h +------------+  Pl   PriceLow
                //   t
                //   |
                //   +- - - - - - - - -
                //       width = w
                fPrice = CalcInterpolatedPrice(
                    Height, MinHeight, MaxHeight, PriceUpper, PriceLeft);
            }
            // Perform a single extrapolation for a fixed height h
            else if (MaxHeight == MinHeight)
            {
                // This code extrapolates a price by holding the
                // height constant and varing the width.  
                // The function uses the left and right (at width) 
                // these could either be the upper or lower prices
                //
                //   |                          
                //      +------------+  
                //   h= |            |
                //   e  |            |
                //   i  |            |
                //   g  |            |
                //   h  +------------+  
                //   t    Pl   Ph=PriceLow
                //   |
                //   +--------------- 
                //          width = w
                fPrice = CalcInterpolatedPrice(Width,
                    MinWidth, MaxWidth, PriceUpper, PriceRight);
            }
            // Perform Bi-Linear Interpolation to get a more accurate price
            // Bi-Linear Interpolation extrapolates BOTH the Height and width.
            // but you need additional information to do this.
            // you need
            //   1) the prices on the two extreme ends of the price book
            //   2) PR and PL (extrapolFX4)
            else
            {
                // Bilinear interpolation: interpolate across width along the lower-height edge
                // (PriceUpper to PriceRight) and along the upper-height edge (PriceLeft to
                // PriceLower). Then interpolate those two results across height. Example: corners
                // 100, 120, 140, 160 at the midpoint average to 130.
                float PR = CalcInterpolatedPrice(Width,
                   MinWidth, MaxWidth,
                   PriceUpper, PriceRight);

                float PL = CalcInterpolatedPrice(Width,
                   MinWidth, MaxWidth, PriceLeft, PriceLower);

                fPrice = CalcInterpolatedPrice(Height,
                   MinHeight, MaxHeight, PR, PL);
            }

            return fPrice;
        }
        #endregion

        #region calcInterpolatedPrice
        /// <summary>
        /// Calculate Interpolated Price.
        /// </summary>
        /// <param name="MyDim">Window Dimension - width or height</param>
        /// <param name="MinDim">Minimum dimension - width or height</param>
        /// <param name="MaxDim">Max dimension - width or height</param>
        /// <param name="MaxPrice">MaxPrice</param>
        /// <param name="MinPrice">MinPrice</param>
        private float CalcInterpolatedPrice(float MyDim, float MinDim,
            float MaxDim, float MinPrice, float MaxPrice)
        {
            float fPrice;
            // Linear interpolation through (MinDim, MinPrice) and (MaxDim, MaxPrice): slope
            // (MinPrice-MaxPrice)/(MinDim-MaxDim), then intercept from the Min point. Example:
            // MinDim 24, MaxDim 36, MinPrice 100, MaxPrice 160, MyDim 30 gives slope 5 and price
            // 100 + 5*(30-24) = 130. If MinDim equals MaxDim the division is by zero and the float
            // result is NaN or infinity, so callers only use this when the two bounds differ.
            fPrice = ((MinPrice-MaxPrice)/(MinDim-MaxDim))*MyDim +
                MinPrice - ((MinPrice-MaxPrice)/(MinDim-MaxDim))*MinDim;
            return fPrice;
        }
        #endregion

        #region pricebook methods
        /// <summary>
        /// Retrieve all active priceBooks
        /// </summary>
        /// <returns>IDataReader to priceBooks</returns>
        public WeltaRia.PKPriceBookList GetAllPriceBooks()
        {
            return DataAccessStatic.GetAllPriceBooks(pplusConn, false, this.m_eCurrentSchemaVersion);
        }
        #endregion

        #region InitRaptorDB

        /// <summary>
        /// Method to initialize raptorDb call
        /// </summary>
        private void InitRaptorDB(bool twoAttrKey)
        {
            DataAccessStatic.InitRaptorDB(
                twoAttrKey, m_oLocker, m_bUseRaptorDB, m_iPKVersion, m_oPKDLLList, m_iCurrentBrandID, m_lBrands, this.m_sConfiguratorPath,
                ref m_eRaptorAttributeSchemaVersion, ref m_bLookedUpRaptorTwoKeyDBInfo, ref m_oAttributeTableTwoAttrKey, 
                ref m_bLookedUpRaptorThreeKeyDBInfo, ref m_oAttributeTableThreeAttrKey);
        }

        #endregion

        #region lookupPricing code
        /// <summary>
        /// Find the Price associated with a Price Code for a Non-Dimensional Priced Category with no Hole in a Price Book
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="priceBook">Config price book</param>
        /// <param name="bizSegment">Config bizSegment</param>
        /// <returns>Returns pricing value - Otherwise 999999f</returns>
        public float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment)
        {
            // The non-dimensional lookup is serialized with GetWindowSet on the same lock.
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupPricingNonDim");

                float PriceCell = DataAccessStatic.LookupPricingNonDim(this.pplusConn, false, m_ProviderType, m_eCurrentSchemaVersion, PriceCode, PriceGroup, priceBook, bizSegment, this.EffectiveOrCurrentDate);

                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

                return PriceCell;
            }
        }

        /// <summary>
        /// This method handles getting the price for non-dimensional
        /// products.  This includes Price Code (String), 
        /// and Mull Count Price
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="priceBook">Config price book</param>
        /// <returns>Returns pricing value - Otherwise 999999f</returns>
        public float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook)
        {
            return LookupPricingNonDim(PriceCode, PriceGroup, priceBook, string.Empty);
        }

        /// <summary>
        /// This method handles getting the price for non-dimensional
        /// products.  This includes Price Code (String), 
        /// and Mull Count Price
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <returns>Returns pricing value - Otherwise 999999f</returns>
        public float LookupPricingNonDim(string PriceCode, string PriceGroup)
        {
            // Price book 0 matches the rows that are stored with PriceBook 0 or NULL.
            return LookupPricingNonDim(PriceCode, PriceGroup, 0);
        }

        /// <summary>
        /// GetBasePricePlusDimPricing check the Dim Pricing table for pricing along the diag for closest best fit.
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="ReturnCode">Error Details (reference)</param>
        /// <param name="priceBook">Config price book</param>
        /// <param name="bizSegment">Config bizSegment</param>
        /// <returns>Return dim pricing value - Otherwise float 999999f</returns>
        public float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            if (Single.IsNaN(Width) || Single.IsNaN(Height) || Single.IsInfinity(Width) || Single.IsInfinity(Height))
            {
                ReturnCode = PricingReturnCodes.PriceBookHoleOrNoInterpolationPoints;
                return 999999f;
            }

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupPricingDimBestFit");

            ReturnCode = PricingReturnCodes.PriceBookHoleOrNoInterpolationPoints;
            // best fit on our "diag" straight off the dime
            float? matchFound = LookupPricingDimSingle<float>(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.NoDimPricingPointExtrapolation, priceBook, bizSegment, false, ref ReturnCode);

            // There are two exact-match attempts with different return codes, and then a best-fit
            // search. The value passed in ReturnCode shows which stage answered.
            if (!matchFound.HasValue)
            {
                // search for bizarre exact match since tall and short window for price books is not strictly increasing.
                matchFound = LookupPricingDimSingle<float>(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.NoDimPricingPointExtrapolation_DiagNotFound, priceBook, bizSegment, false, ref ReturnCode);
            }

            if (!matchFound.HasValue)
            {
                if (m_bNewDimPricingTable)
                {
                    // The newer table searches by nearest Width + Height sum. Example: 36 x 48
                    // searches around 84.
                    matchFound = LookupPricingDimBestFitMatch(PriceCode, PriceGroup, Width, Height, Width + Height, priceBook, bizSegment, ref ReturnCode);
                }
                else
                {
                    matchFound = LookupPricingDimBestFitOldWay(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            // Null from every stage maps to the 999999 sentinel. ReturnCode keeps whatever the
            // last stage set.
            if (!matchFound.HasValue)
            {
                return 999999f;
            }

            return matchFound.Value;
        }

        /// <summary>
        /// This method returns the based price from the 'diagonal' of our price book.
        /// It is intended to work fast and if there isn't anything defined on the commission
        /// diagonal, it will return the best 'fit'.  It causes window spec to use the
        /// Dim pricing extrapolation algorithm for 'anything' that isn't commission. 
        /// Primarily relevent for price houses that don't define all combinations of
        /// width and height.
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="ReturnCode">Error Details (reference)</param>
        /// <param name="priceBook">Config price book</param>
        /// <returns>Return dim pricing value - Otherwise float 999999f</returns>
        public float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, string.Empty);
        }

        /// <summary>
        /// This method returns the based price from the 'diagonal' of our price book.
        /// It is intended to work fast and if there isn't anything defined on the commission
        /// diagonal, it will return the best 'fit'.  It causes window spec to use the
        /// Dim pricing extrapolation algorithm for 'anything' that isn't commission. 
        /// Primarily relevent for price houses that don't define all combinations of
        /// width and height.
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="ReturnCode">Error Details (reference)</param>
        /// <returns>Returns pricing value - Otherwise 999999f</returns>
        public float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
        }

        /// <summary>
        /// GetBasePricePlusDimPricing check the Dim Pricing table for pricing along the diag for closest best fit.
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="ReturnCode">Error Details (reference)</param>
        /// <param name="priceBook">Config price book</param>
        /// <param name="bizSegment">Config bizSegment</param>
        /// <returns>Return dim pricing value - Otherwise float 999999f</returns>
        public float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupPricingDimBestFit");

            // Unlike the float overload, this one does not check for NaN or infinity. The strings
            // are passed through to the lookups as they are.
            ReturnCode = PricingReturnCodes.PriceBookHoleOrNoInterpolationPoints;

            // best fit on our "diag" straight off the dime
            float? fPrice = LookupPricingDimSingle<string>(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.NoDimPricingPointExtrapolation, priceBook, bizSegment, false, ref ReturnCode);

            if (!fPrice.HasValue)
            {
                // search for bizarre exact match since tall and short window for price books is not strictly increasing.
                fPrice = LookupPricingDimSingle<string>(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.NoDimPricingPointExtrapolation_DiagNotFound, priceBook, bizSegment, false, ref ReturnCode);
            }

            if (!fPrice.HasValue)
            {
                if (m_bNewDimPricingTable)
                {
                    // The string sizes are parsed here only for the sum, and they are parsed with
                    // the current culture. Text that is not a number throws a FormatException
                    // instead of returning the sentinel.
                    fPrice = LookupPricingDimBestFitMatch(PriceCode, PriceGroup, Width, Height, float.Parse(Width) + float.Parse(Height), priceBook, bizSegment, ref ReturnCode);
                }
                else
                {
                    fPrice = LookupPricingDimBestFitOldWay(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            if (!fPrice.HasValue)
            {
                return 999999f;
            }

            return fPrice.Value;
        }

        /// <summary>
        /// This method returns the based price from the 'diagonal' of our price book.
        /// It is intended to work fast and if there isn't anything defined on the commission
        /// diagonal, it will return the best 'fit'.  It causes window spec to use the
        /// Dim pricing extrapolation algorithm for 'anything' that isn't commission. 
        /// Primarily relevent for price houses that don't define all combinations of
        /// width and height.
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="ReturnCode">Error Details (reference)</param>
        /// <param name="priceBook">Config price book</param>
        /// <returns>Returns pricing value - Otherwise 999999f</returns>
        public float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, string.Empty);
        }

        /// <summary>
        /// This method returns the based price from the 'diagonal' of our price book.
        /// It is intended to work fast and if there isn't anything defined on the commission
        /// diagonal, it will return the best 'fit'.  It causes window spec to use the
        /// Dim pricing extrapolation algorithm for 'anything' that isn't commission. 
        /// Primarily relevent for price houses that don't define all combinations of
        /// width and height.
        /// </summary>
        /// <param name="PriceCode">Product Category Price Code</param>
        /// <param name="PriceGroup">Product Category Dim Pricing Grid</param>
        /// <param name="Width">Window Width</param>
        /// <param name="Height">Window Height</param>
        /// <param name="ReturnCode">Error Details (reference)</param>
        /// <returns>Returns pricing value - Otherwise 999999f</returns>
        public float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
        }
        #endregion
    }
}
