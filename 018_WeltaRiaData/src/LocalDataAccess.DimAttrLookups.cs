using System;
using System.Data;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using System.Runtime.Caching;
using System.Data.Common;

#region USING DON'T PUT USING STATEMENTS BELOW THIS REGION

using System.Data.SqlServerCe;
    #endregion USING DON'T PUT USING STATEMENTS ABOVE THIS REGION

namespace WeltaRia.Data
{
    /// <summary>
    /// Implements the IDataAccess interface
    /// </summary>
    public partial class LocalDataAccess : WeltaRia.Data.IInternalDataAccess
    {
        #region Pricing Methods

        /// <summary>
        /// Best-fit query used when neither Previous nor Nearest rounding finds a row: returns the
        /// first dimattrpricing row whose width, height and width+height are all at least the
        /// requested ones, ordered by TotalWidthAndHeight so the smallest covering size wins.
        /// Results, including misses, are cached per key.
        /// </summary>
        private string LookupDimAttrBestFitMatch<T>(string Code, string Group, T Width, T Height, double TotalDimensions, string bizSegment, ref PricingReturnCodes ReturnCode)
        {
            string valueFound = null;
            // Every input that changes the query result must be in the key; the dates are not, so
            // a cached entry stays in use even if EffectiveOrCurrentDate later changes. Example
            // key: "ABC | 12 | 8.5 | 11 | 19.5 | " for an empty segment.
            string cacheKey = Code + " | " + Group + " | " + Width.ToString() + " | " + Height.ToString() + " | " + TotalDimensions.ToString() + " | " + bizSegment;

            if (m_oDimAttrBestFitCache.ContainsKey(cacheKey))
            {
                // Get the value out of the cache.  Possible returns are:
                // string -> found it
                // null -> not found, checked database and it wasn't there
                // 'no entry' -> not in the cache

                valueFound = m_oDimAttrBestFitCache[cacheKey];
                // A cached null is a miss already confirmed against the database, so ReturnCode is
                // left as the caller set it (Error from the callers) and the database is not
                // queried again.
                if (valueFound != null)
                {
                    ReturnCode = PricingReturnCodes.ExactMatch;
                }
            }
            else
            {
                // Setup the command and parameters
                using (IDbCommand oCmd = DBFactory.GetCommand(m_ProviderType))
                {
                    string sql = "SELECT ";
                    // Only SQL Server takes TOP; the SqlCE branch below appends LIMIT instead, so
                    // exactly one of the two row limits applies per provider.
                    if (m_ProviderType == DataProviderType.SqlServer)
                    {
                        sql += "TOP 1 ";
                    }

                    sql += "AttrValue FROM dimattrpricing ";
                    // The join to productgroups is needed because the quote-date filters and
                    // ordering below refer to pg columns; the same version check guards both, so
                    // they must change together.
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
                    {
                        // The StartQuoteDate and StopQuoteDate columns of the product groups are used,
                        // so dimattrpricing and productgroups are joined by ProductGroupID.
                        sql += "LEFT OUTER JOIN productgroups pg ON pg.id = dimattrpricing.ProdGroupID ";
                    }
                    sql += "WHERE code = '" + SafeString(Code) + "' AND groupid = ? ";
                    oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@GroupID", Group));
                    // True only for float inputs on providers other than SqlCE; then the sizes go
                    // in as ? parameters. Otherwise they are written into the SQL as round-trip
                    // float text with the invariant culture, so a comma decimal separator in the
                    // current culture cannot break the statement.
                    bool bSQLCE = ((Width is float) && (m_ProviderType != DataProviderType.SQLCE));
                    string w, h, t;
                    if (bSQLCE)
                    {
                        w = "?";
                        h = "?";
                        t = "?";
                    }
                    else
                    {
                        // "r" keeps enough digits that the literal parses back to the same float,
                        // e.g. 8.5f gives "8.5".
                        w = Convert.ToSingle(Width).ToString("r", CultureInfo.InvariantCulture);
                        h = Convert.ToSingle(Height).ToString("r", CultureInfo.InvariantCulture);
                        t = Convert.ToSingle(TotalDimensions).ToString("r", CultureInfo.InvariantCulture);
                    }
                    // The ? markers are positional, so parameters must be added in the same order
                    // the markers appear: GroupID first, then Width, Height, Total, then the
                    // segment and date ones.
                    sql += "AND width >= " + w + " AND height >= " + h + " AND TotalWidthAndHeight >= " + t + " ";
                    if (bSQLCE)
                    {
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Width", Width));
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Height", Height));
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@TotalWidthAndHeight", TotalDimensions));
                    }

                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
                    {
                        // Rows with an empty or null segment match every segment, so a
                        // segment-specific row and a generic row can both qualify; the ordering
                        // below does not prefer one over the other.
                        sql = sql + " and (BizSegment = ? or BizSegment = '' or BizSegment is null)";
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@BizSegment", bizSegment ?? string.Empty));
                        sql += " and (EffectiveDate <= ? or EffectiveDate is null) and (pg.StartQuoteDate <= ? or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= ? or pg.StopQuoteDate is null) ";
                        // Among rows of equal total size, the latest quote-start and then the
                        // latest effective date win.
                        sql += " order by TotalWidthAndHeight, pg.StartQuoteDate DESC, EffectiveDate DESC";

                        // The three date parameters carry the same value and must follow
                        // @BizSegment to line up with the markers in this order.
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StartQuoteDate", EffectiveOrCurrentDate));
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StopQuoteDate", EffectiveOrCurrentDate));
                    }
                    else if (m_eCurrentSchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                    {
                        // include the Date Columns
                        string faEQ = " and (EffectiveDate <= ? or EffectiveDate is null) ";
                        sql += faEQ;
                        sql += " order by TotalWidthAndHeight ASC, EffectiveDate DESC";
                        oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
                    }
                    else
                    {
                        sql += "order by TotalWidthAndHeight ASC";
                    }

                    // This appends LIMIT 1 for SqlCE while SQL Server gets TOP 1 above; other
                    // providers receive neither and rely on reading only the first row.
                    if (m_ProviderType == DataProviderType.SQLCE)
                    {
                        sql += " LIMIT 1";
                    }

                    oCmd.CommandText = sql;
                    oCmd.Connection = this.pplusConn;
                    oCmd.CommandType = CommandType.Text;

                    using (IDataReader oReader = oCmd.ExecuteReader())
                    {
                        // Only the first row is read, so the ORDER BY clause decides which value
                        // is returned.
                        if (oReader.Read())
                        {
                            valueFound = oReader.GetString(0);
                            ReturnCode = PricingReturnCodes.ExactMatch;
                        }
                    }
                }

                // cache this new entry
                m_oDimAttrBestFitCache.Add(cacheKey, valueFound);
            }

            // Null means no row matched; public callers turn this into an empty string.
            return valueFound;
        }

        // All of the LookupXXXX methods wrap this method in a try, finally we don't have to do extra work.
        public string LookupDimAttrBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            // We can't try to retrieve string for parameter that is NAN or Infinity as they matches the first string in the table, if there is one
            if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
            {
                // NaN or infinity would match the first row in the table, so the lookup is refused
                // outright with Error and an empty string.
                ReturnCode = PricingReturnCodes.Error;
                return string.Empty;
            }

            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupDimAttrBestFit");
            // if there is no entry, then we want this to be matched with something  
            // that satisfies our request.
            ReturnCode = PricingReturnCodes.Error;

            bool isCurrMsgIsSinglePeriodSpecific = false;

            // The fallback order is Previous, then Nearest, then best fit; each later step runs
            // only while ReturnCode is still Error, so every step must leave ReturnCode at Error
            // on a miss.
            string retVal = LookupDimAttrSingle<float>(Code, Group, Width, Height, PricingReturnCodes.Previous, bizSegment, false, ref ReturnCode, false, ref isCurrMsgIsSinglePeriodSpecific);
            if (ReturnCode == PricingReturnCodes.Error)
            {
                retVal = LookupDimAttrSingle<float>(Code, Group, Width, Height, PricingReturnCodes.Nearest, bizSegment, false, ref ReturnCode, false, ref isCurrMsgIsSinglePeriodSpecific);
            }

            if (ReturnCode == PricingReturnCodes.Error)
            {
                // Another attempt [due to Bug 88444]
                // which is a combination of
                // 1) prev version of ppap, where we ignored max in LookupDimAttrSingle and 0 comparison in LookupPricingDimSingle.
                // 2) diff messges need to be part of diff periods.
                // in many to one prices, first find the exact match, or else the lower best match has highest priority,
                // So we will 
                // find the message associated with lower width height, 
                // or 
                // higher width height whose sum is lesser than the others.
                if (m_bNewDimPricingTable)
                {
                    // The width+height total is computed in float here and then widened to double.
                    retVal = LookupDimAttrBestFitMatch(Code, Group, Width, Height, Width + Height, bizSegment, ref ReturnCode);
                }
                else
                {
                    retVal = LookupDimAttrBestFitOldWay(Code, Group, Width, Height, ref ReturnCode);
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            // A null from the best-fit path becomes an empty string, so callers never receive
            // null.
            return retVal ?? string.Empty;
        }

        // All of the LookupXXXX methods wrap this method in a try, finally we don't have to do extra work.
        public string LookupDimAttrBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, string.Empty);

        }

        // All of the LookupXXXX methods wrap this method in a try, finally we don't have to do extra work.
        public string LookupDimAttrBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupDimAttrBestFit");
            // if there is no entry, then we want this to be matched with something  
            // that satisfies our request.
            ReturnCode = PricingReturnCodes.Error;

            bool isCurrMsgIsSinglePeriodSpecific = false;

            string retVal = LookupDimAttrSingle<string>(Code, Group, Width, Height, PricingReturnCodes.Previous, bizSegment, false, ref ReturnCode, false, ref isCurrMsgIsSinglePeriodSpecific);
            if (ReturnCode == PricingReturnCodes.Error)
            {
                retVal = LookupDimAttrSingle<string>(Code, Group, Width, Height, PricingReturnCodes.Nearest, bizSegment, false, ref ReturnCode, false, ref isCurrMsgIsSinglePeriodSpecific);
            }
            if (ReturnCode == PricingReturnCodes.Error)
            {
                // Another attempt [due to Bug 88444]
                // which is a combination of
                // 1) prev version of ppap, where we ignored max in LookupDimAttrSingle and 0 comparison in LookupPricingDimSingle.
                // 2) diff messges need to be part of diff periods.
                // in many to one prices, first find the exact match, or else the lower best match has highest priority,

                // LookupDimAttrBestFitOldWay is useful only in cases, where there are no period specific changes of prices [old version which didnt have period specific changes]
                // So we will 
                // find the message associated with lower width height, 
                // or 
                // higher width height whose sum is lesser than the others.

                if (m_bNewDimPricingTable)
                {
                    // double.Parse uses the current culture, while the float overload writes
                    // invariant text; a width string from another culture can throw here or parse
                    // to a different value.
                    retVal = LookupDimAttrBestFitMatch(Code, Group, Width, Height, double.Parse(Width) + double.Parse(Height), bizSegment, ref ReturnCode);
                }
                else
                {
                    retVal = LookupDimAttrBestFitOldWay(Code, Group, Width, Height, ref ReturnCode);
                }
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            return retVal ?? string.Empty;
        }

        // All of the LookupXXXX methods wrap this method in a try, finally we don't have to do extra work.
        public string LookupDimAttrBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, string.Empty);
        }


        /// <summary>
        /// Reads the first dimpricing row whose width and height satisfy the operators for
        /// RoundType, ordered by height first when ByHeight is set. On no row all outputs stay
        /// float.MaxValue, which gives a huge delta so the caller will not pick that candidate.
        /// </summary>
        private void LookupPricingDimBestFitOldWayData<T>(string PriceCode, string PriceGroup, T Width, T Height, PricingReturnCodes RoundType, bool ByHeight, out float PriceValue, out float WidthValue, out float HeightValue)
        {
            PriceValue = float.MaxValue;
            WidthValue = float.MaxValue;
            HeightValue = float.MaxValue;

            string sCmdText = "select price, width, height ";
            sCmdText += "from dimpricing ";
            sCmdText += "where pricecode = ? and groupid = ? ";
            string faEQ, faGTLT;
            DataAccessStatic.GetRoundTypeOperators(RoundType, out faEQ, out faGTLT);
            sCmdText = sCmdText + "and width " + faEQ + " ? and height " + faGTLT + " ? ";
            sCmdText = sCmdText + "order by " + (ByHeight ? "height,width" : "width,height");

            using (DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sCmdText, this.pplusConn))
            {
                oCmd.CommandType = CommandType.Text;
                // A blank or whitespace price code is bound as DBNull; in SQL, "pricecode = NULL"
                // is never true, so such a lookup matches nothing.
                if (PriceCode.Trim().Length == 0)
                {
                    oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@PriceCode", DBNull.Value));
                }
                else
                {
                    oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@PriceCode", SafeString(PriceCode)));
                }
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@GroupID", PriceGroup));
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@Width", Width));
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@Height", Height));
                using (DbDataReader oReader = oCmd.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        PriceValue = (float)oReader.GetDouble(0);
                        WidthValue = Convert.ToSingle(oReader.GetDouble(1));
                        HeightValue = Convert.ToSingle(oReader.GetDouble(2));
                    }
                }
            }

        }
        // This method's result is duplicated because of bug 53948 - it needs to do both a best miss and
        // a best hit if all else fails, then pick the best match of two the two possiblities.
        private float? LookupPricingDimBestFitOldWay(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupPricingDimBestFitOldWay");

            float? PriceValue = null;
            float PriceValue1;
            float WidthValue1;
            float HeightValue1;
            LookupPricingDimBestFitOldWayData(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.Next, true, out PriceValue1, out WidthValue1, out HeightValue1);
            float PriceValue2;
            float WidthValue2;
            float HeightValue2;
            LookupPricingDimBestFitOldWayData(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.ExactMatch, false, out PriceValue2, out WidthValue2, out HeightValue2);
            float PriceValue3;
            float WidthValue3;
            float HeightValue3;
            LookupPricingDimBestFitOldWayData(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.ExactMatch, true, out PriceValue3, out WidthValue3, out HeightValue3);

            // The delta is the sum of the overshoot in width and height. Example: a request of
            // 8x10 with a row of 9x10 gives delta 1. Rows below the request give negative deltas,
            // and the smallest signed value wins.
            float delta2 = (WidthValue2 - Width) + (HeightValue2 - Height);
            float delta3 = (WidthValue3 - Width) + (HeightValue3 - Height);
            float delta1 = (WidthValue1 - Width) + (HeightValue1 - Height);

            float Delta = float.MaxValue;
            if (delta2 < Delta)
            {
                Delta = delta2;
            }
            if (delta3 < Delta)
            {
                Delta = delta3;
            }
            if (delta1 < Delta)
            {
                Delta = delta1;
            }
            // Ties are resolved in the order delta2, delta3, delta1, so an ExactMatch candidate is
            // preferred over Next when the distances are equal. If every query missed, delta2 is
            // far larger than float.MaxValue would allow and becomes infinity, so no branch is
            // taken and the result stays null.
            if (Delta == delta2)
            {
                ReturnCode = PricingReturnCodes.ExactMatch;
                PriceValue = PriceValue2;
            }
            else if (Delta == delta3)
            {
                ReturnCode = PricingReturnCodes.ExactMatch;
                PriceValue = PriceValue3;
            }
            else if (Delta == delta1)
            {
                ReturnCode = PricingReturnCodes.Next;
                PriceValue = PriceValue1;
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            return PriceValue;
        }
        // This method's result is duplicated because of bug 53948 - it needs to do both a best miss and
        // a best hit if all else fails, then pick the best match of two the two possiblities.
        private float? LookupPricingDimBestFitOldWay(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupPricingDimBestFitOldWay");

            float? PriceValue = null;
            float PriceValue1;
            float WidthValue1;
            float HeightValue1;
            LookupPricingDimBestFitOldWayData(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.Next, true, out PriceValue1, out WidthValue1, out HeightValue1);
            float PriceValue2;
            float WidthValue2;
            float HeightValue2;
            LookupPricingDimBestFitOldWayData(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.ExactMatch, false, out PriceValue2, out WidthValue2, out HeightValue2);
            float PriceValue3;
            float WidthValue3;
            float HeightValue3;
            LookupPricingDimBestFitOldWayData(PriceCode, PriceGroup, Width, Height, PricingReturnCodes.ExactMatch, true, out PriceValue3, out WidthValue3, out HeightValue3);

            // float.Parse depends on the current culture; a string formatted in another culture
            // can throw here.
            float delta2 = (WidthValue2 - float.Parse(Width)) + (HeightValue2 - float.Parse(Height));
            float delta3 = (WidthValue3 - float.Parse(Width)) + (HeightValue3 - float.Parse(Height));
            float delta1 = (WidthValue1 - float.Parse(Width)) + (HeightValue1 - float.Parse(Height));

            float Delta = float.MaxValue;
            if (delta2 < Delta)
            {
                Delta = delta2;
            }
            if (delta3 < Delta)
            {
                Delta = delta3;
            }
            if (delta1 < Delta)
            {
                Delta = delta1;
            }
            if (Delta == delta2)
            {
                ReturnCode = PricingReturnCodes.ExactMatch;
                PriceValue = PriceValue2;
            }
            else if (Delta == delta3)
            {
                ReturnCode = PricingReturnCodes.ExactMatch;
                PriceValue = PriceValue3;
            }
            else if (Delta == delta1)
            {
                ReturnCode = PricingReturnCodes.Next;
                PriceValue = PriceValue1;
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            return PriceValue;
        }
        /// <summary>
        /// This is the attribute counterpart of LookupPricingDimBestFitOldWayData. On no row,
        /// AttrValue stays empty and the sizes stay float.MaxValue.
        /// </summary>
        private void LookupDimAttrBestFitOldWayData<T>(string Code, string Group, T Width, T Height, PricingReturnCodes RoundType, bool ByHeight, out string AttrValue, out float WidthValue, out float HeightValue)
        {
            AttrValue = string.Empty;
            WidthValue = float.MaxValue;
            HeightValue = float.MaxValue;

            string sCmdText = "SELECT AttrValue, width, height FROM dimattrpricing ";
            // Code goes into the SQL text through SafeString, not as a parameter, so the marker
            // order is GroupID, then Width, then Height.
            sCmdText = sCmdText + "WHERE code = '" + SafeString(Code) + "' AND groupid = ? ";
            string faEQ, faGTLT;
            DataAccessStatic.GetRoundTypeOperators(RoundType, out faEQ, out faGTLT);
            sCmdText = sCmdText + "AND width " + faEQ + " ? "
                + "AND height " + faGTLT + " ? ";

            sCmdText = sCmdText + "ORDER BY " + (ByHeight ? "height,width" : "Width,Height");

            using (DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sCmdText, this.pplusConn))
            {
                oCmd.CommandType = CommandType.Text;
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@GroupID", Group));
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@Width", Width));
                oCmd.Parameters.Add(DBFactory.GetParameter(this.m_ProviderType, "@Height", Height));

                using (DbDataReader oReader = oCmd.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        AttrValue = oReader.GetString(0);
                        WidthValue  = Convert.ToSingle(oReader.GetDouble(1));
                        HeightValue = Convert.ToSingle(oReader.GetDouble(2));
                    }
                }
            }

        }

        // Used for Jacketed Paper [Bug 93887 - Jacketed Paper]
        private string LookupDimAttrBestFitOldWay(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupDimAttrBestFitOldWay");

            string AttrValue = null;

            string AttrValue1;
            float WidthValue1;
            float HeightValue1;

            LookupDimAttrBestFitOldWayData(Code, Group, Width, Height, PricingReturnCodes.Next, true, out AttrValue1, out WidthValue1, out HeightValue1);
            string AttrValue2;
            float WidthValue2;
            float HeightValue2;
            LookupDimAttrBestFitOldWayData(Code, Group, Width, Height, PricingReturnCodes.ExactMatch, false, out AttrValue2, out WidthValue2, out HeightValue2);
            string AttrValue3;
            float WidthValue3;
            float HeightValue3;
            LookupDimAttrBestFitOldWayData(Code, Group, Width, Height, PricingReturnCodes.ExactMatch, true, out AttrValue3, out WidthValue3, out HeightValue3);

            float delta2 = (WidthValue2 - Width) + (HeightValue2 - Height);
            float delta3 = (WidthValue3 - Width) + (HeightValue3 - Height);
            float delta1 = (WidthValue1 - Width) + (HeightValue1 - Height);

            float Delta = float.MaxValue;
            if (delta2 < Delta)
            {
                Delta = delta2;
            }
            if (delta3 < Delta)
            {
                Delta = delta3;
            }
            if (delta1 < Delta)
            {
                Delta = delta1;
            }
            // If all three queries miss, every delta is infinity, no branch matches, and the
            // result is null with ReturnCode unchanged.
            if (Delta == delta2)
            {
                AttrValue = AttrValue2;
                ReturnCode = PricingReturnCodes.ExactMatch;
            }
            else if (Delta == delta3)
            {
                AttrValue = AttrValue3;
                ReturnCode = PricingReturnCodes.ExactMatch;
            }
            else if (Delta == delta1)
            {
                AttrValue = AttrValue1;
                ReturnCode = PricingReturnCodes.Next;
            }

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            return AttrValue;
        }
        // Used for Jacketed Paper, [Bug 93887 - Jacketed Paper]
        private string LookupDimAttrBestFitOldWay(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LookupDimAttrBestFitOldWay");

            string AttrValue = null;

            string AttrValue1;
            float WidthValue1;
            float HeightValue1;

            LookupDimAttrBestFitOldWayData(Code, Group, Width, Height, PricingReturnCodes.Next, true, out AttrValue1, out WidthValue1, out HeightValue1);
            string AttrValue2;
            float WidthValue2;
            float HeightValue2;
            LookupDimAttrBestFitOldWayData(Code, Group, Width, Height, PricingReturnCodes.ExactMatch, false, out AttrValue2, out WidthValue2, out HeightValue2);
            string AttrValue3;
            float WidthValue3;
            float HeightValue3;
            LookupDimAttrBestFitOldWayData(Code, Group, Width, Height, PricingReturnCodes.ExactMatch, true, out AttrValue3, out WidthValue3, out HeightValue3);

            float delta2 = (WidthValue2 - float.Parse(Width)) + (HeightValue2 - float.Parse(Height));
            float delta3 = (WidthValue3 - float.Parse(Width)) + (HeightValue3 - float.Parse(Height));
            float delta1 = (WidthValue1 - float.Parse(Width)) + (HeightValue1 - float.Parse(Height));

            float Delta = float.MaxValue;
            if (delta2 < Delta)
            {
                Delta = delta2;
            }
            if (delta3 < Delta)
            {
                Delta = delta3;
            }
            if (delta1 < Delta)
            {
                Delta = delta1;
            }
            if (Delta == delta2)
            {
                AttrValue = AttrValue2;
                ReturnCode = PricingReturnCodes.ExactMatch;
            }
            else if (Delta == delta3)
            {
                AttrValue = AttrValue3;
                ReturnCode = PricingReturnCodes.ExactMatch;
            }
            else if (Delta == delta1)
            {
                AttrValue = AttrValue1;
                ReturnCode = PricingReturnCodes.Next;
            }
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

            return AttrValue;
        }
       
        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {
            bool isMsgIsSinglePeriodSpecific = false;
            // The flag produced by the shared lookup is discarded by this overload.
            return LookupDimAttrShared<string>(Code, Group, Width, Height, out ReturnCode, roundFirst, bizSegment, false, ref isMsgIsSinglePeriodSpecific);
        }
        public string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment, bool IsMessageNeedToTranslate)
        {
            bool isMsgIsSinglePeriodSpecific = false;
            return LookupDimAttrShared<string>(Code, Group, Width, Height, out ReturnCode, roundFirst, bizSegment, false, ref isMsgIsSinglePeriodSpecific, IsMessageNeedToTranslate);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, string.Empty);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, RoundFirst.Height);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {
            return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment, false);
        }
        public string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment, bool IsMessageNeedToTranslate)
        {
            // We can't try to retrieve string for parameter that is NAN or Infinity as they matches the first string in the table, if there is one
            if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
            {
                ReturnCode = PricingReturnCodes.Error;
                return string.Empty;
            }
            bool isMsgIsSinglePeriodSpecific = false;
            return LookupDimAttrShared<float>(Code, Group, Width, Height, out ReturnCode, roundFirst, bizSegment, false, ref isMsgIsSinglePeriodSpecific, IsMessageNeedToTranslate);
        }
        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, string.Empty);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, RoundFirst.Height);
        }

        /// <summary>
        /// ReturnCode is passed by value, so callers never see the lookup's result code.
        /// </summary>
        public string LookupLimitationDimAttr(string TableName, string GroupID, float Width, float Height, PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
           return LookupLimitationDimAttr(TableName, GroupID, Width, Height,  ReturnCode, roundFirst, false);
        }

        /// <summary>
        /// Returns the limitation message with [..] segments removed. It returns non-empty text
        /// only when the shared lookup marks the message as specific to a single period; otherwise
        /// it returns an empty string.
        /// </summary>
        public string LookupLimitationDimAttr(string TableName, string GroupID, float Width, float Height, PricingReturnCodes ReturnCode, RoundFirst roundFirst, bool IsMessageNeedToTranslate)
        {
            // We can't try to retrieve string for parameter that is NAN or Infinity as they matches the first string in the table, if there is one
            if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
            {
                return string.Empty;
            }

            bool isMsgIsSinglePeriodSpecific = false;
            string retVal = string.Empty;
            string attrValue = string.Empty;

            StringBuilder sb = new StringBuilder();
            PricingReturnCodes retCodeTemp = ReturnCode;
            // The true argument asks the shared lookup to report period specificity through
            // isMsgIsSinglePeriodSpecific.
            attrValue = LookupDimAttrShared<float>(TableName, GroupID, Width, Height, out retCodeTemp, roundFirst, string.Empty, true, ref isMsgIsSinglePeriodSpecific);
            if (attrValue.Length > 0)
            {
                char[] characters = new char[attrValue.Length];
                characters = attrValue.ToCharArray();
                bool IsDateFound = false;
                // Everything from '[' to the next ']' is dropped, brackets included. For example
                // "Max [12] in" becomes "Max  in". Brackets do not nest; an unmatched '[' drops
                // the rest of the text.
                foreach (char charecter in characters)
                {
                    if (charecter == '[')
                    {
                        IsDateFound = true;
                        continue;
                    }
                    if (charecter == ']')
                    {
                        IsDateFound = false;
                        continue;
                    }
                    if (!IsDateFound)
                    {
                        sb.Append(charecter);
                    }
                }
                if (isMsgIsSinglePeriodSpecific)
                {
                    // The single & evaluates both sides; with no translation requested, the
                    // stripped text is returned.
                    if (!string.IsNullOrEmpty(sb.ToString()) & IsMessageNeedToTranslate)
                    {
                        if (attrValue.IndexOf("No valid") > -1)
                        {
                           // Messages containing "No valid" are translated whole, brackets
                           // included, under the negated group id. For example, GroupID "7" uses
                           // key "-7". A non-numeric GroupID throws here.
                           return DataAccessStatic.Translate(attrValue, TranslationTables.dimattrpricing_tooltip, (-1 * int.Parse(GroupID)).ToString(), "AttrValue", m_bEnableTranslator, m_oTranslator);
                        }
                        else
                        {
                            string translatedval = DataAccessStatic.Translate(sb.ToString(), TranslationTables.dimattrpricing_tooltip, GroupID, "AttrValue", m_bEnableTranslator, m_oTranslator);
                            // The bracketed values are put back only when translation changed the
                            // text, since they were stripped before translating.
                            if (translatedval != sb.ToString())
                            {
                                // Captures the text between each '[' and ']'. Consecutive
                                // duplicates are skipped so the same marker is not handled twice
                                // in a row.
                                MatchCollection matches = Regex.Matches(attrValue, @"(?<=\[)[^]]*(?=\])");
                                string prevmatch = string.Empty;
                                foreach (Match match in matches)
                                {
                                    if (prevmatch != match.Value)
                                    {
                                        prevmatch = match.Value;
                                        string findel = "[" + match.Value + "]";

                                        // The number is read as the text between the first two
                                        // occurrences of the same marker. If the marker appears
                                        // only once, end is -1 and Substring throws. The value is
                                        // parsed invariant but written back in the current
                                        // culture.
                                        int start = attrValue.IndexOf(findel, 0) + findel.Length;
                                        int end = attrValue.IndexOf(findel, start);

                                        float billDate = float.Parse(attrValue.Substring(start, end - start), CultureInfo.InvariantCulture);
                                        translatedval = translatedval.Replace(findel, billDate.ToString());
                                    }
                                }
                            }
                            return translatedval;
                        }
                    }
                    else
                    {
                        return sb.ToString();
                    }
                }
                else
                {
                    return retVal;
                }
            }
            return retVal;
        }


        public float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return LookupPricingDimShared<string>(PriceCode, PriceGroup,  Width, Height, out ReturnCode, roundFirst, priceBook, bizSegment);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return this.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, string.Empty);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
        }
        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Height, priceBook, bizSegment);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Height, priceBook);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Height, 0);
        }

        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            // We can't try to retrieve string for parameter that is NAN or Infinity as they matches the first string in the table, if there is one
            if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
            {
                ReturnCode = PricingReturnCodes.Error;
                // The sentinel 999999 together with Error marks an unusable size instead of
                // letting NaN or infinity match the first row.
                return 999999F;
            }

            // "R" is formatted with the current culture here, unlike the invariant formatting used
            // in the best-fit query.
            return LookupPricingDimShared(PriceCode, PriceGroup, Width.ToString("R"), Height.ToString("R"), out ReturnCode, roundFirst, priceBook, bizSegment);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return this.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, string.Empty);
        }
        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Height, priceBook, bizSegment);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Height, priceBook);
        }

        // All of the LookupXXXX methods wrap this method in a try, so we don't have to do extra work.
        public float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.Height, 0);
        }

        #endregion Pricing Methods
    }
}
