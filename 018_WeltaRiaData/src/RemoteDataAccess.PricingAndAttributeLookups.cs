/*
 * Pricing and attribute lookups for the data-access class. Each lookup takes a SQL connection from
 * GetSQLConnection, and most hand the query itself to DataAccessStatic. Dimensional pricing goes
 * through overload chains that fill in defaults (width-first rounding, price book 0, empty
 * business segment) before reaching the full signatures. Interpolated pricing reads up to four
 * surrounding grid points from stored procedures and blends them linearly. Attribute,
 * filtering-table and attribute-price lookups go through DataAccessStatic.RunCachedLookup with
 * keys joined by "\0||\0", while single dimensional attributes and legacy filtering tables use
 * dictionaries held in fields. Many calls run under the shared m_sLocker, and the two
 * attribute-value lookups try RaptorDB tables before falling back to SQL.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using WeltaRia.Data.Cache;
using ZALDETIA.User;

using RaptorDB;

using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        #region pricing methods

        /// <summary>
        /// Rejects NaN or infinite sizes before any text conversion: ReturnCode becomes
        /// InvalidWidthHeight and 999999f is returned, the same value the interpolated lookup
        /// returns when it cannot form a price. Valid sizes are written with the "R" round-trip
        /// format, so the string overload receives digits that parse back to the same float.
        /// </summary>
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
                                      ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
            {
                ReturnCode = PricingReturnCodes.InvalidWidthHeight;
                return 999999f;
            }

            return LookupPricingDim(PriceCode, PriceGroup, Width.ToString("R"), Height.ToString("R"), ref ReturnCode, roundFirst, priceBook, bizSegment);
        }

        /// <summary>
        /// Each shorter overload fills in one default and forwards until the full float signature
        /// above is reached. This one passes string.Empty as the business segment.
        /// </summary>
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
                                      ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, string.Empty);
        }

        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
                                      ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            // No price book given, so 0 is passed on along with the caller's rounding choice.
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
        }

        /// <summary>
        /// Overloads without a roundFirst argument always round width first, using
        /// RoundFirst.Width.
        /// </summary>
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
                                      ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Width, priceBook, bizSegment);
        }

        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
                                      ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Width, priceBook);
        }

        /// <summary>
        /// Simplest form: width-first rounding, price book 0, and an empty segment from the
        /// overload chain.
        /// </summary>
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height,
                                      ref PricingReturnCodes ReturnCode)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Width, 0);
        }

        /// <summary>
        /// Convenience form for callers that do not need the matched row's ID; it passes a local
        /// Guid.Empty and discards whatever the full overload writes into it.
        /// </summary>
        private string LookupDimAttrSingle<T>(SqlConnection pplusConn, string Code, string Group,
                                             T Width, T Height, PricingReturnCodes RoundType, string bizSegment, bool ByHeight,
                                             ref PricingReturnCodes ReturnCode, bool CheckForLimitation, ref bool IsLimitation)
        {
            Guid ID = Guid.Empty;
            return this.LookupDimAttrSingle<T>(pplusConn, Code, Group, Width, Height, RoundType, bizSegment, ByHeight, ref ReturnCode, CheckForLimitation, ref IsLimitation, ref ID);
        }

        /// <summary>
        /// Finds one DimAttrPricing row whose width and height satisfy the comparisons for
        /// RoundType and returns its AttrValue, or null when nothing matches. ReturnCode is set to
        /// RoundType only when a value is found; otherwise it keeps the value the caller passed in.
        /// ID receives the row's ID. IsLimitation is written only when CheckForLimitation is true.
        /// </summary>
        private string LookupDimAttrSingle<T>(SqlConnection pplusConn, string Code, string Group,
                                              T Width, T Height, PricingReturnCodes RoundType, string bizSegment, bool ByHeight,
                                              ref PricingReturnCodes ReturnCode, bool CheckForLimitation, ref bool IsLimitation, ref Guid ID)
        {
            string sTemp = null;

            // if we're looking up a limitation for a single point, then the cache will not work
            // since it will not have the points stored in it (only the attribute's value is saved)

            string sKey = Code + " | " + Group + " | " + Width.ToString() + " | " + Height.ToString() + " | " + RoundType.ToString() + " | " + bizSegment + " | " + ByHeight.ToString();
            // The key includes RoundType and ByHeight, so lookups that differ only in rounding or
            // sort order get separate entries. The cache is read and filled only when
            // CheckForLimitation is false.
            if (!CheckForLimitation && m_oDimAttrSingleCache.ContainsKey(sKey))
            {
                sTemp = m_oDimAttrSingleCache[sKey];
                // The ID cache is filled alongside the value cache but is checked on its own, so a
                // missing ID entry leaves ID as passed.
                if (m_oDimAttrSingleIDCache.ContainsKey(sKey)) {
                    ID = m_oDimAttrSingleIDCache[sKey];
                }
                // A cached null records an earlier miss: the database is not queried again, and
                // ReturnCode stays as the caller passed it.
                if (sTemp != null)
                {
                    ReturnCode = RoundType;
                }
            }
            else
            {
                SqlCommand myDataCommand = new SqlCommand();
                string sQuery;
                // Limitation checks also select fldDesc, which is compared with "Limitation" after
                // the read; the plain form leaves that column out.
                if (CheckForLimitation) sQuery = "SELECT TOP 1 AttrValue, fldDesc, DimAttrPricing.ID FROM DimAttrPricing ";
                else sQuery = "SELECT TOP 1 AttrValue, DimAttrPricing.ID FROM DimAttrPricing ";

                // From PGandBSPricing on, the row's product group is joined in so its quote window
                // can be filtered. The LEFT join keeps rows without a group; their pg columns are
                // null and pass the date tests.
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
                    sQuery += "LEFT OUTER JOIN productgroups pg ON pg.id = ProdGroupID ";

                sQuery += "WHERE code = @Code AND groupid = @Group ";
                // Code is typed NVarChar once the attribute table is internationalized and VarChar
                // before that.
                myDataCommand.Parameters.Add("@Code", (m_eCurrentSchemaVersion >= DBSchemaVersions.AttributeTableInternationalized) ? SqlDbType.NVarChar : SqlDbType.VarChar).Value = Code;
                myDataCommand.Parameters.AddWithValue("@Group", Group);

                string sOp1;
                string sOp2;
                // GetRoundTypeOperators turns RoundType into two comparison operators, sOp1 for
                // width and sOp2 for height, which are placed between each column and its value.
                DataAccessStatic.GetRoundTypeOperators(RoundType, out sOp1, out sOp2);

                // setting the parameters this way will allow for parameter substitution (which 
                // allows for the query plan to be reused which is more efficient on the SQL server side)
                bool isFloat = Width is Single;
                // Floats are written with the invariant culture, so the decimal separator in the
                // SQL text is a period: 36.5f becomes "36.5" even under a culture that uses a
                // comma. Other types for T use their own ToString. These sizes go into the query
                // text, not into parameters.
                string w = isFloat ? Convert.ToSingle(Width).ToString(CultureInfo.InvariantCulture) : Width.ToString();
                string h = isFloat ? Convert.ToSingle(Height).ToString(CultureInfo.InvariantCulture) : Height.ToString();
                // If GetRoundTypeOperators gave ">=" for both, with sizes 36.5 and 48 this appends
                // "AND width >= 36.5 AND height >= 48 ".
                sQuery = sQuery + "AND width " + sOp1 + " " + w + " AND height " + sOp2 + " " + h + " ";
                // The sort decides which matching row TOP 1 keeps: width then height by default,
                // height then width when ByHeight is set.
                string sSort = (ByHeight ? "Height,Width" : "Width,Height");
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
                {
                    // A row matches the requested segment or carries a blank or null segment. A
                    // null bizSegment is sent as the empty string.
                    sQuery += " and (BizSegment = @BizSegment or BizSegment = '' or BizSegment is null)";
                    myDataCommand.Parameters.AddWithValue("@BizSegment", (object)bizSegment ?? string.Empty);
                    sQuery += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) and (pg.StartQuoteDate <= @EffectiveDate or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= @EffectiveDate or pg.StopQuoteDate is null) ";
                    // Among rows tied on size, the product group with the latest quote start sorts
                    // first, then the latest effective date, so the most recently dated applicable
                    // row wins.
                    sSort += ",pg.StartQuoteDate DESC,EffectiveDate DESC";
                    myDataCommand.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
                }
                else if (m_eCurrentSchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                {
                    // Without the product-group join, only the row's own effective date is
                    // filtered, and the latest date sorts first.
                    sQuery += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) ";
                    sSort += ",EffectiveDate DESC";
                    myDataCommand.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
                }
                sQuery = sQuery + "ORDER BY " + sSort;

                myDataCommand.CommandText = sQuery;
                myDataCommand.Connection = pplusConn;
                myDataCommand.CommandType = CommandType.Text;
                using (SqlDataReader myDataReader = myDataCommand.ExecuteReader())
                {
                    // Only the first row is read; given TOP 1 and the ORDER BY, it is the
                    // top-ranked candidate.
                    if (myDataReader.Read())
                    {
                        ReturnCode = RoundType;
                        sTemp = myDataReader.GetString(0);
                        if (CheckForLimitation)
                        {
                            // IsLimitation is only assigned here, so a plain lookup leaves the
                            // caller's flag unchanged.
                            IsLimitation = myDataReader["fldDesc"].ToString() == "Limitation";
                        }
                        ID = (Guid)myDataReader["ID"];
                    }
                }

                // Plain lookups cache their result, null included. The ContainsKey test at the
                // start means Add meets a new key here. Limitation checks are not cached because
                // the cached value alone could not answer them.
                if (!CheckForLimitation)
                {
                    m_oDimAttrSingleCache.Add(sKey, sTemp);
                    m_oDimAttrSingleIDCache.Add(sKey, ID);
                }
            }
            return sTemp;
        }

        /// <summary>
        /// Price without dimensions. It runs under m_sLocker on a connection opened for this call
        /// and delegates to DataAccessStatic with the effective or current date; there is no cache
        /// at this level.
        /// </summary>
        public float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment)
        {
            lock (m_sLocker)
            {
                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    return DataAccessStatic.LookupPricingNonDim(pplusConn, true, null, m_eCurrentSchemaVersion, PriceCode, PriceGroup, priceBook, bizSegment, EffectiveOrCurrentDate);
                }
            }
        }

        /// <summary>
        /// Defaults the business segment to string.Empty.
        /// </summary>
        public float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook)
        {
            return this.LookupPricingNonDim(PriceCode, PriceGroup, priceBook, string.Empty);
        }

        public float LookupPricingNonDim(string PriceCode, string PriceGroup)
        {
            // Defaults the price book to 0, which then takes the empty segment.
            return this.LookupPricingNonDim(PriceCode, PriceGroup, 0);
        }

        public float LookupPricingDimInterpolation(string PriceCode, int PriceGroup, float Width, float Height, int priceBook, EdgeInterpolation edgeInterpolation)
        {
            // Same interpolated lookup with an empty business segment.
            return this.LookupPricingDimInterpolation(PriceCode, PriceGroup, Width, Height, priceBook, string.Empty, edgeInterpolation);
        }

        /// <summary>
        /// Prices a size by interpolating between the grid points around it. Four stored
        /// procedures, run in turn with identical parameters, each return at most one corner row.
        /// After merging, minWMaxHWidth holds the larger width from the first two procedures,
        /// minWMinHWidth the smaller width from the last two, minWMaxHHeight the larger height from
        /// the first and third, and minWMinHHeight the smaller height from the second and fourth.
        /// edgeInterpolation then decides how a missing corner is handled.
        /// </summary>
        public float LookupPricingDimInterpolation(string PriceCode, int PriceGroup, float Width, float Height, int priceBook, string bizSegment, EdgeInterpolation edgeInterpolation)
        {
            if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
            {
                return 999999f;
            }

            // 999999f is returned whenever an edge rule stops the lookup early. Each corner price
            // also starts at this value.
            float returnValue = 999999f;

            // minWDataRetrieved is set when the first procedure (MaxWMaxH) returns no row;
            // maxWDataRetrieved is set when the last one (MinWMinH) does. The edge rules below
            // test these flags.
            bool minWDataRetrieved = false;
            bool maxWDataRetrieved = false;
            float minWMaxHPrice = 999999f;
            float maxWMinHPrice = 999999f;
            float maxWMaxHPrice = 999999f;
            float minWMinHPrice = 999999f;
            // The bounds start at opposite extremes so the first Max or Min merge always takes the
            // returned value. A lower width or height still equal to Single.MaxValue afterwards
            // means no procedure supplied it.
            float minWMaxHWidth = System.Single.MinValue;
            float minWMinHWidth = System.Single.MaxValue;
            float minWMaxHHeight = System.Single.MinValue;
            float minWMinHHeight = System.Single.MaxValue;
 
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                using (SqlCommand getDataForCalc = new SqlCommand())
                {
                    getDataForCalc.Connection = pplusConn;
                    getDataForCalc.CommandText = "DimPriceInterpolateMaxWMaxH";
                    getDataForCalc.CommandType = System.Data.CommandType.StoredProcedure;
                    // A blank or whitespace PriceCode is sent as DBNull rather than as text.
                    getDataForCalc.Parameters.AddWithValue("@PriceCode", PriceCode.Trim().Length == 0 ? (object)DBNull.Value : SafeString(PriceCode));
                    getDataForCalc.Parameters.AddWithValue("@PriceGroup", PriceGroup);
                    getDataForCalc.Parameters.AddWithValue("@Width", Width);
                    getDataForCalc.Parameters.AddWithValue("@Height", Height);
                    getDataForCalc.Parameters.AddWithValue("@PriceBook", priceBook);
                    getDataForCalc.Parameters.AddWithValue("@BizSegment", bizSegment);
                    getDataForCalc.Parameters.AddWithValue("@CurrentDate", EffectiveOrCurrentDate);
                    using (SqlDataReader resultReader = getDataForCalc.ExecuteReader())
                    {
                        if (resultReader.Read())
                        {
                            // The first procedure sets the upper width and upper height directly;
                            // the later reads merge into them with Math.Max and Math.Min.
                            maxWMaxHPrice = Convert.ToSingle(resultReader["Price"]);
                            minWMaxHWidth = Convert.ToSingle(resultReader["Width"]);
                            minWMaxHHeight = Convert.ToSingle(resultReader["Height"]);
                        }
                        else
                        {
                            minWDataRetrieved = true;
                        }
                    }
                    // The command and its parameters are reused; only the procedure name changes
                    // between the four reads.
                    getDataForCalc.CommandText = "DimPriceInterpolateMaxWMinH";
                    using (SqlDataReader resultReader = getDataForCalc.ExecuteReader())
                    {
                        if (resultReader.Read())
                        {
                            maxWMinHPrice = Convert.ToSingle(resultReader["Price"]);
                            minWMaxHWidth = Math.Max(Convert.ToSingle(resultReader["Width"]), minWMaxHWidth);
                            minWMinHHeight = Math.Min(Convert.ToSingle(resultReader["Height"]), minWMinHHeight);
                        }
                    }
                    getDataForCalc.CommandText = "DimPriceInterpolateMinWMaxH";
                    using (SqlDataReader resultReader = getDataForCalc.ExecuteReader())
                    {
                        if (resultReader.Read())
                        {
                            minWMaxHPrice = Convert.ToSingle(resultReader["Price"]);
                            minWMinHWidth = Math.Min(Convert.ToSingle(resultReader["Width"]), minWMinHWidth);
                            minWMaxHHeight = Math.Max(Convert.ToSingle(resultReader["Height"]), minWMaxHHeight);
                        }
                    }
                    getDataForCalc.CommandText = "DimPriceInterpolateMinWMinH";
                    using (SqlDataReader resultReader = getDataForCalc.ExecuteReader())
                    {
                        if (resultReader.Read())
                        {
                            minWMinHPrice = Convert.ToSingle(resultReader["Price"]);
                            minWMinHWidth = Math.Min(Convert.ToSingle(resultReader["Width"]), minWMinHWidth);
                            minWMinHHeight = Math.Min(Convert.ToSingle(resultReader["Height"]), minWMinHHeight);
                        }
                        else
                        {
                            maxWDataRetrieved = true;
                        }
                    }
                }
                //Perform Edge Behaviors
                switch (edgeInterpolation)
                {
                    // NoInterpolation: with no upper corner the result is 999999f. With no lower
                    // corner, a lower width or height that nothing supplied becomes 0 and the
                    // prices on that side become 0, so the price is interpolated up from zero at
                    // size 0. For example, at width 10 between a zeroed lower width and an upper
                    // width of 20 priced 100, CalcInterpolatedPrice gives 50.
                    case EdgeInterpolation.NoInterpolation:
                        if (minWDataRetrieved)
                        {
                            return returnValue;
                        }
                        else if (maxWDataRetrieved)
                        {
                            if (minWMinHWidth == System.Single.MaxValue)
                            {
                                minWMinHWidth = 0;
                                minWMinHPrice = 0;
                                minWMaxHPrice = 0;
                            }
                            if (minWMinHHeight == System.Single.MaxValue)
                            {
                                minWMinHHeight = 0;
                                minWMinHPrice = 0;
                                maxWMinHPrice = 0;
                            }
                        }
                        break;
                    // Banned: if either the first or the last procedure returned nothing, the
                    // result is 999999f.
                    case EdgeInterpolation.Banned:
                        if ((minWDataRetrieved || maxWDataRetrieved))
                        {
                            return returnValue;
                        }
                        break;
                    // Closest: with no upper corner the result is 999999f. With no lower corner, a
                    // missing lower width takes the upper width and its prices, which collapses
                    // that dimension so the equality checks below skip interpolating it; a missing
                    // lower height is handled the same way. Any other enum value leaves the
                    // corners as read.
                    case EdgeInterpolation.Closest:
                        if (minWDataRetrieved)
                        {
                            return returnValue;
                        }
                        else if (maxWDataRetrieved)
                        {
                            if (minWMinHWidth == System.Single.MaxValue)
                            {
                                minWMinHWidth = minWMaxHWidth;
                                minWMinHPrice = maxWMinHPrice;
                                minWMaxHPrice = maxWMaxHPrice;
                            }
                            if (minWMinHHeight == System.Single.MaxValue)
                            {
                                minWMinHHeight = minWMaxHHeight;
                                minWMinHPrice = minWMaxHPrice;
                                maxWMinHPrice = maxWMaxHPrice;
                            }
                        }
                        break;
                }
                //Do Actual Interpolation
                if ((minWMaxHWidth == minWMinHWidth) && (minWMaxHHeight == minWMinHHeight))
                {
                    //if all widths and heights are equal, then we don't need to interpolate
                    returnValue = maxWMaxHPrice;
                }
                else if (minWMaxHWidth == minWMinHWidth)
                {
                    // The widths coincide, so only height is interpolated, from minWMinHPrice at
                    // the low height to minWMaxHPrice at the high one.
                    returnValue = (this.CalcInterpolatedPrice(Height, minWMinHHeight, minWMaxHHeight, minWMinHPrice, minWMaxHPrice));
                }
                else if (minWMaxHHeight == minWMinHHeight)
                {
                    // The heights coincide, so only width is interpolated, from minWMinHPrice at
                    // the low width to maxWMinHPrice at the high one.
                    returnValue = (this.CalcInterpolatedPrice(Width, minWMinHWidth, minWMaxHWidth, minWMinHPrice, maxWMinHPrice));
                }
                else
                {
                    // Bilinear case: t1 runs along width at the low height, t2 along width at the
                    // high height, then height blends the two. With corner prices 100 at 20×30,
                    // 200 at 40×30, 300 at 20×50 and 400 at 40×50, a size of 30×40 gives t1 = 150,
                    // t2 = 350 and a result of 250.
                    float t1 = this.CalcInterpolatedPrice(Width, minWMinHWidth, minWMaxHWidth, minWMinHPrice, maxWMinHPrice);
                    float t2 = this.CalcInterpolatedPrice(Width, minWMinHWidth, minWMaxHWidth, minWMaxHPrice, maxWMaxHPrice);
                    returnValue = this.CalcInterpolatedPrice(Height, minWMinHHeight, minWMaxHHeight, t1, t2);
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Straight-line interpolation written as slope×MyDim + MinPrice − slope×MinDim, which
        /// equals MinPrice + slope×(MyDim − MinDim). With MyDim 30, MinDim 20, MaxDim 40, MinPrice
        /// 100 and MaxPrice 200, the slope is 5 and the result is 150. A MyDim outside the range
        /// extrapolates along the same line. Because of the caller's branch order, every call it
        /// makes has distinct MinDim and MaxDim.
        /// </summary>
        private float CalcInterpolatedPrice(float MyDim, float MinDim, float MaxDim, float MinPrice, float MaxPrice)
        {
            return ((MinPrice - MaxPrice) / (MinDim - MaxDim) * MyDim) + MinPrice - ((MinPrice - MaxPrice) / (MinDim - MaxDim) * MinDim);
        }

        /// <summary>
        /// No lock and no cache; one connection per call, handed to DataAccessStatic.
        /// </summary>
        public PKPriceBookList GetAllPriceBooks()
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetAllPriceBooks(pplusConn, true, m_eCurrentSchemaVersion);
            }
        }

        #endregion
        #region lookups

        /// <summary>
        /// Passes the RaptorDB settings, and the table and looked-up fields by ref, so the static
        /// helper can set the attribute table handles and flags on this instance. twoAttrKey
        /// selects the two-key or three-key table.
        /// </summary>
        private void InitRaptorDB(bool twoAttrKey)
        {
            DataAccessStatic.InitRaptorDB(twoAttrKey, m_sLocker, m_bUseRaptorDB, m_iPKVersion, m_oPKDLLList, m_iCurrentBrandID, m_lBrands,
                                          m_sConfiguratorPath, 
                ref m_eRaptorAttributeSchemaVersion, 
                ref m_bLookedUpRaptorTwoKeyDBInfo, ref m_oAttributeTableTwoAttrKey, ref m_bLookedUpRaptorThreeKeyDBInfo, ref m_oAttributeTableThreeAttrKey);
        }

        /// <summary>
        /// Cached per attribute pair, group and day. The key ends with the ticks of
        /// EffectiveOrCurrentDate.Date, so it changes at midnight. The "\0||\0" separator stops
        /// different pairs such as ("ab","c") and ("a","bc") from forming the same key.
        /// </summary>
        public IDictionary<string, string> LookupAttributesByAttr1And2(string Attr1, string Attr2, int GroupID)
        {
            // The two converters passed last map between the dictionary result and the Tuple array
            // type named as RunCachedLookup's second type argument.
            return DataAccessStatic.RunCachedLookup<IDictionary<string, string>, Tuple<string, string>[]>(m_oCache, m_oCacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.AttributeDictionary,
                string.Concat(Attr1, "\0||\0", Attr2, "\0||\0", GroupID, "\0||\0", EffectiveOrCurrentDate.Date.Ticks),
                                                                          //to populate all brands with effective dates in the cache, we have to treat the date less as a time period
                                                                          //and rather change it each day
                                     () =>
                                     {
                                         // RaptorDB is used only when it is enabled and its
                                         // two-key table is available after initialization;
                                         // otherwise the SQL path runs.
                                         if (m_bUseRaptorDB)
                                         {
                                             InitRaptorDB(true);
                                         }

                                         if (m_bUseRaptorDB && m_oAttributeTableTwoAttrKey != null)
                                         {
                                             return RaptorDataAccessStatic.LookupAttributeByAttribute1And2(m_oAttributeTableTwoAttrKey, m_eRaptorAttributeSchemaVersion,
                                                                         Attr1, Attr2, GroupID.ToString(), EffectiveOrCurrentDate.Date);
                                         }

                                         using (SqlConnection pplusConn = GetSQLConnection())
                                         {
                                             // The SQL path receives only the date part of the
                                             // effective date, matching the day-based cache key.
                                             return DataAccessStatic.LookupAttributesByAttr1And2(Attr1, Attr2, GroupID, pplusConn, m_eCurrentSchemaVersion, EffectiveOrCurrentDate.Date, m_oCache, m_oCacheSettings);
                                         }
                                     }, DataAccessStatic.DictionaryToArray<string, string>, DataAccessStatic.ArrayToDictionary<string, string>);
        }

        /// <summary>
        /// The key adds CultureInfo.CurrentCulture.LCID because the SQL path translates the value,
        /// so the same attribute under another culture gets its own entry.
        /// </summary>
        public string LookupAttribute(string Attr1, string Attr2, string Attr3, string Group)
        {
            return DataAccessStatic.RunCachedLookup(m_oCache, m_oCacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
                string.Concat(Attr1, "\0||\0", Attr2, "\0||\0", Attr3, "\0||\0", Group, "\0||\0", EffectiveOrCurrentDate.Date.Ticks, "\0||\0", CultureInfo.CurrentCulture.LCID),
                //                                                          to populate all brands with effective dates in the cache, we have to treat the date less as a time period
                //                                                          and rather change it each day
                                     () =>
                                     {
                                         return LookupAttributeImplementation(Attr1, Attr2, Attr3, Group);
                                     });
        }

		/// <summary>
		/// Tries the three-key RaptorDB table first, under m_sLocker; that result is returned as
		/// is, without translation. The SQL query runs only when Group parses as an integer.
		/// </summary>
		private string LookupAttributeImplementation(string Attr1, string Attr2, string Attr3, string Group)
        {
			InitRaptorDB(false);

			if (m_bUseRaptorDB && m_oAttributeTableThreeAttrKey != null)
			{
			    lock (m_sLocker)
			    {
			        return RaptorDataAccessStatic.LookupAttribute(m_oAttributeTableThreeAttrKey, m_eRaptorAttributeSchemaVersion,
			                                                  Attr1, Attr2, Attr3, Group, EffectiveOrCurrentDate.Date);
			    }
			}

			// If this value is not a string we need to go grab it and look it up in the datastore
			string sReturn = "";
			int iWSID;

			// Group is trimmed and parsed as the window-set id: " 12 " is queried as 12, while
			// "A12" skips the query and leaves sReturn empty.
			if (int.TryParse(Group.Trim(), out iWSID))
			{
				using (SqlConnection pplusConn = GetSQLConnection())
				{
					sReturn = DataAccessStatic.LookupAttributesImplementation(pplusConn, null, CurrentSchemaVersion, 
                            Attr1, Attr2, Attr3, iWSID, EffectiveOrCurrentDate.Date, m_oCache, m_oCacheSettings);
				}
			}
				
			// The translation key is "{Group}_{value}": group "12" with value "White" gives
			// "12_White". An empty value still goes through, with the key "12_".
			sReturn = TranslateMessage(sReturn, string.Format("{0}_{1}", Group, sReturn), TranslationTables.AttributeValues, "AttrValueTranslation");
			return sReturn;

        }

        /// <summary>
        /// Lookup filtering table for a particular GroupID, by column.
        /// Caches the results for better performance
        /// </summary>
        /// <param name="GroupID">The group id for the attribute filtering table.</param>
        /// <returns>The filtering table by column</returns>
        [Obsolete("Use LookupQAFilteringTable to get the table data in rows instead of columns")]
        public List<List<string>> LookupFilteringTable(int GroupID)
        {
            //first try in local dictionary
            lock (m_sLocker)
            {
                if (m_QuestionFilteringLookupTable == null)
                {
                    // This per-instance dictionary never expires; it is read and filled under the lock.
                    m_QuestionFilteringLookupTable = new Dictionary<int, List<List<string>>>();
                }
                List<List<string>> AttributeValues = null;
                // A hit returns the same list instance that was stored earlier, so every caller
                // for a GroupID shares one object.
                if (m_QuestionFilteringLookupTable.TryGetValue(GroupID, out AttributeValues))
                {
                    return AttributeValues;
                }

                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    // Whatever the legacy loader returns is stored for this GroupID, and later
                    // calls never reach the database for that group.
                    AttributeValues = DataAccessStatic.LookupQAFilteringTableLegacy(pplusConn, GroupID, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings);
                }

                //add to local dictionary
                m_QuestionFilteringLookupTable.Add(GroupID, AttributeValues);
                return AttributeValues;
            }
        }

		/// <summary>
		/// Lookup filtering table an array of rows for a particular GroupID.  this is faster than using LookupFilteringTable (which is obsoleted - 1/27/2011) which returns the full filtering table by column; 
		/// but would need to be rotated by the caller.
		/// Each position of the array represents a row of the filtering table.  The first element of each
		/// row is the Attribute Name.  Subsequent positions represent the sizes the attribute.
		/// </summary>
		/// <param name="groupId">The group id for the attribute filtering table.</param>
		/// <returns>An array of rows (string[]) containing the filtering records with Attribute Name and sizes</returns>
        public string[][] LookupQAFilteringTable(int groupId)
        {
            // The key has no date part, unlike GetAttributeRecords, so one entry serves every
            // effective date until the cache drops it. The lock is taken only inside the loader,
            // so cache hits do not wait on m_sLocker.
            return DataAccessStatic.RunCachedLookup(m_oCache, m_oCacheSettings,
                                                    DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
                                                    string.Join("\0||\0",
                                                                new[] { "FullAttributeRecordsStringArray", groupId.ToString() }),
                                                    () =>
                                                        {
                                                        lock (m_sLocker)
                                                        {
                                                                using (SqlConnection pplusConn = GetSQLConnection())
                                                                {
                                                                    return DataAccessStatic.LookupQAFilteringTable(pplusConn, groupId, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings);
                                                                }
                                                            }
                                                        });
        }

        public IReadOnlyList<FullAttributeRecord> GetAttributeRecords(int groupId)
        {
            // Keyed by group and effective day; the loader receives the full
            // EffectiveOrCurrentDate.
            return DataAccessStatic.RunCachedLookup(m_oCache, m_oCacheSettings,
                                                    DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
                                                    string.Join("\0||\0", "FullAttributeRecords", groupId.ToString(), EffectiveOrCurrentDate.Date.Ticks),
                                                    () =>
                                                    {
                                                        lock (m_sLocker)
                                                        {
                                                            using (SqlConnection pplusConn = GetSQLConnection())
                                                            {
                                                                return DataAccessStatic.GetAttributeRecords(pplusConn, groupId, EffectiveOrCurrentDate, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings);
                                                            }
                                                        }
                                                    });
        }

        public IReadOnlyList<FullAttributeRecord> LookupAttributesByAttr1(int groupId, string attr1)
        {
            // Same as GetAttributeRecords, with attr1 added to the key so each first-attribute
            // value is cached separately.
            return DataAccessStatic.RunCachedLookup(m_oCache, m_oCacheSettings,
                                                    DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
                                                    string.Join("\0||\0", "LookupAttributesByAttr1", groupId.ToString(), attr1, EffectiveOrCurrentDate.Date.Ticks),
                                                    () =>
                                                    {
                                                        lock (m_sLocker)
                                                        {
                                                            using (SqlConnection pplusConn = GetSQLConnection())
                                                            {
                                                                return DataAccessStatic.LookupAttributesByAttr1(pplusConn, groupId, attr1, EffectiveOrCurrentDate, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings);
                                                            }
                                                        }
                                                    });
        }

		/// <summary>
		/// Not cached at this level. A new HashSet is built on each call, so changes a caller makes
		/// to it do not reach later results.
		/// </summary>
		public HashSet<int> GetClientGroupingIds()
		{
			lock (m_sLocker)
			{
				using (SqlConnection pplusConn = GetSQLConnection())
				{
					return new HashSet<int>(DataAccessStatic.GetClientGroupingIds(pplusConn, null, oClientInfo, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings));
				}
			}
		}

        /// <summary>
        /// Uses the Price cache type. The key covers every input, including price book and segment,
        /// plus the effective day's ticks; string.Join formats the int price book as text.
        /// </summary>
        public float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
        {
            return DataAccessStatic.RunCachedLookup(m_oCache, m_oCacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.Price,
                string.Join("\0||\0", PriceCode, PriceGroup, Attr1, Attr2, priceBook, bizSegment, EffectiveOrCurrentDate.Date.Ticks),
                () =>
                {
                    lock (m_sLocker)
                    {
                        using (SqlConnection pplusConn = GetSQLConnection())
                        {
                            return DataAccessStatic.LookupPricingAttr(pplusConn, true, null, m_eCurrentSchemaVersion, PriceCode, PriceGroup, Attr1, Attr2, priceBook, bizSegment, EffectiveOrCurrentDate, m_oCache, m_oCacheSettings);
                        }
                    }
                });
        }

        public float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook)
        {
            // Defaults the business segment to string.Empty.
            return LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook, string.Empty);
        }

        public float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2)
        {
            // Defaults the price book to 0.
            return this.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, 0);
        }

        /// <summary>
        /// No lock; one connection per call.
        /// </summary>
        public AttributesTableFormat GetAttributeTableFormat(AttributesTableType attributesTableType, int groupId)
		{
            using(SqlConnection pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetAttributeTableFormat(pplusConn, attributesTableType, groupId, CurrentSchemaVersion, m_oCache, m_oCacheSettings);
            }
        }

        #endregion
        #region windowset operations

        /// <summary>
        /// Gets a list of all the window sets for a particular tree
        /// </summary>
        /// <param name="TreeID">The tree ID</param>
        /// <returns>A collection of WindowSetImage</returns>
        public ArrayList GetWindowSets(int TreeID)
        {
            // Wraps GetWindowSetImages(TreeID) as an ArrayList.
            return GetWindowSetImages(TreeID).ToArrayList();
		}

        /// <summary>
        /// Runs under m_sLocker through m_Retry.ExecuteWithRetry, which hands the lambda its
        /// connection. The security XML, user, brand, segment, translator and product filters of
        /// this instance all go to the helper. m_FilteredWindowSetsCache is passed by ref, so the
        /// helper can change the cached set.
        /// </summary>
        public WindowSetImagesList GetWindowSetImages(int TreeID)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry((pplusConn) =>
                                                DataAccessStatic.GetWindowSetImages(TreeID, null, true, sSecurityXML, null, pplusConn, m_oAppConfig,
                                                                                    UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, oClientInfo, 
                                                                                    oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, 
                                                                                    m_oTranslator, CurrentSchemaVersion, ref m_FilteredWindowSetsCache, 
                                                                                    CentralizedProductFilterRules, m_oCache, m_oCacheSettings));
            }
        }

		/// <summary>
		/// Gets the full name for the window set that is stored in the database
		/// </summary>
		/// <param name="WindowSetID">The windowset that you want the full name for</param>
		/// <returns>The full name for the window set</returns>
		public string GetWindowSetFullName(int WindowSetID)
		{
			lock (m_sLocker)
			{
				string straReturn = "";

                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    // A client-specific alternate description takes precedence whenever it is
                    // non-null; OnDemandConnection wraps the connection opened here.
                    string sSQLOverriddenDispName = DataAccessStatic.GetWindowSetAltDescription(m_gClientID, WindowSetID, new OnDemandConnection(pplusConn, false), 
                        m_eCurrentSchemaVersion, null, m_oCache, m_oCacheSettings);

                    if (sSQLOverriddenDispName != null)
                    {
                        return sSQLOverriddenDispName;
                    }

                    SqlCommand myDataCommand;

                    // The GetWindowSetName procedure is shared with GetWindowSetName below, which
                    // reads DISPNAME from its row while this method reads NAME, so the row is
                    // expected to carry both columns.
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.Initial)
                    {
                        myDataCommand = new SqlCommand("GetWindowSetName", pplusConn);
                        myDataCommand.CommandType = CommandType.StoredProcedure;
                        SqlParameter param1 = new SqlParameter("@WindowSetID", System.Data.SqlDbType.Int);
                        param1.Value = WindowSetID;
                        myDataCommand.Parameters.Add(param1);
                    }
                    else
                    {
                        myDataCommand = new SqlCommand("select Name from windowsets where windowsetID = @WindowsetID", pplusConn);
                        myDataCommand.CommandType = CommandType.Text;
                        // The legacy query selects only Name, and the id is passed as a string
                        // parameter.
                        myDataCommand.Parameters.AddWithValue("@WindowsetID", WindowSetID.ToString());
                    }

                    using (myDataCommand)
                    {
                        // CommandBehavior.CloseConnection closes the connection when the reader is
                        // disposed, and the outer using disposes it as well. If no row is read,
                        // the result is "".
                        using (SqlDataReader myDataReader = myDataCommand.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            if (myDataReader.Read())
                            {
                                straReturn = (string) myDataReader["NAME"];
                            }

                            return straReturn;}
                    }

                }
            }
        }

        /// <summary>
        /// Gets the appreviated name for a particular window set as stored in the database
        /// </summary>
        /// <param name="WindowSetID">The windowset ID that you want the display name for</param>
        /// <returns>The display name of the window set</returns>
        public string GetWindowSetName(int WindowSetID)
        {
            lock (m_sLocker)
            {
                string sReturn = "";

                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    // The same client-specific override as the full name takes precedence here
                    // too.
                    string sSQLOverriddenDispName = DataAccessStatic.GetWindowSetAltDescription(m_gClientID, WindowSetID, new OnDemandConnection(pplusConn, false),
                                                                                                m_eCurrentSchemaVersion, null, m_oCache,
                                                                                                m_oCacheSettings);

                    if (sSQLOverriddenDispName != null)
                    {
                        return sSQLOverriddenDispName;
                    }

                    SqlCommand myDataCommand;

                    // Same procedure as GetWindowSetFullName, but this method reads the DISPNAME
                    // column.
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.Initial)
                    {
                        myDataCommand = new SqlCommand("GetWindowSetName", pplusConn);
                        myDataCommand.CommandType = CommandType.StoredProcedure;
                        SqlParameter param1 = new SqlParameter("@WindowSetID", System.Data.SqlDbType.Int);
                        param1.Value = WindowSetID;
                        myDataCommand.Parameters.Add(param1);
                    }
                    else
                    {
                        myDataCommand = new SqlCommand("select DISPNAME, Name from windowsets where windowsetID = " +
                                                       WindowSetID.ToString(), pplusConn);
                        myDataCommand.CommandType = CommandType.Text;
                    }

                    using (myDataCommand)
                    {
                        using (
                            SqlDataReader myDataReader = myDataCommand.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            // If no row is read, the result is "".
                            if (myDataReader.Read())
                            {
                                sReturn = (string) myDataReader["DISPNAME"];
                            }

                            return sReturn;
                        }
                    }
                }
            }
        }

		/// <summary>
		/// Gets all the window sets that are under a window set (specified by WSID).
		/// </summary>
		/// <param name="TreeID">The tree ID that the window sets are in</param>
		/// <param name="WSID">The window set ID that you want the child window sets from</param>
		/// <returns>An (SortedList) ArrayList of WindowSets that have a parent of the WSID, sorted by their DisplayOrder attribute on the server side</returns>
        public ArrayList GetWindowSets(int TreeID, int WSID)
		{
			// Children of WSID come from the GetWindowSetImages overload that takes the parent id,
			// and are wrapped as an ArrayList.
			return GetWindowSetImages(TreeID, WSID).ToArrayList();
        }
        #endregion		
	}
}
