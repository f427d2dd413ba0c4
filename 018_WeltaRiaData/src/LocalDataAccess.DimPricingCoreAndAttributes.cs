/*
 * Looks up dimensional prices and dimensional attribute values, plus a set of attribute,
 * filtering-table and client-grouping lookups, for the shared LocalDataAccess data class. The
 * dimensional methods build SQL by hand, adding join, filter and ORDER BY clauses according to the
 * current schema version and provider. A shared method tries rounding modes one by one through a
 * single-query method until one matches. The attribute methods wrap calls into DataAccessStatic or
 * RaptorDataAccessStatic in RunCachedLookup, using keys built from their inputs and usually the
 * effective day. Database work runs under m_oLocker, on the pplusConn connection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia.Data.Cache;
#pragma warning disable 1591

namespace WeltaRia.Data
{
  public partial class LocalDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
  {
    #region DimensionalPricing

    /// <summary>
    /// Runs one query for a single rounding mode and returns the price from the first row, or null
    /// when no row matches. ReturnCode is overwritten with RoundType only on a hit, so the caller
    /// can pass NoMatch in and test it afterwards.
    /// </summary>
    private float? LookupPricingDimSingle<T>(string PriceCode, string PriceGroup, T Width, T Height, PricingReturnCodes RoundType, int priceBook, string bizSegment, bool ByHeight, ref PricingReturnCodes ReturnCode)
    {
      using (IDbCommand cmd = DBFactory.GetCommand(m_ProviderType))
      {
        string sSQL = "SELECT ";

        // SQL Server limits the result with TOP 1 and OleDb with LIMIT 1 at the end. With either
        // limit or neither, only the first row is read.
        if (m_ProviderType == DataProviderType.SqlServer)
        {
          sSQL += "TOP 1 ";
        }
        sSQL += "price FROM dimpricing ";

        // From schema 27 on, productgroups is joined so that the quote start and stop dates below
        // can filter and order rows. The left join keeps rows that have no product group.
        if ((int)m_eCurrentSchemaVersion >= 27)
        {
          sSQL += "LEFT OUTER JOIN productgroups pg ON pg.id = dimpricing.ProdGroupID ";
        }
        string sOperator1, sOperator2;
        // Supplies the comparison operators spliced in for width and then height, according to the
        // rounding type.
        DataAccessStatic.GetRoundTypeOperators(RoundType, out sOperator1, out sOperator2);

        // Width and Height share T, so this one test decides both. When T is float and the
        // provider is not OleDb, the sizes are bound as "?" parameters. Otherwise they are written
        // into the SQL as round-trip invariant text, for example an int 36 becomes "36" and a
        // float 36.5 on OleDb becomes "36.5".
        bool bWidthIsFloat = ((Width as float?) != null && !(m_ProviderType == DataProviderType.OleDb));
        string sWidthComp = bWidthIsFloat ? "?" : Convert.ToSingle(Width).ToString("r", CultureInfo.InvariantCulture);
        string sHeightComp = bWidthIsFloat ? "?" : Convert.ToSingle(Height).ToString("r", CultureInfo.InvariantCulture);

        // Placeholders are positional "?", so parameters must be added in the order their markers
        // appear: price code, group, the optional sizes, price book, business segment, then the
        // three dates.
        sSQL += "where pricecode = ? and groupid = ? and width " + sOperator1 + " " + sWidthComp + " and height " + sOperator2 + " " + sHeightComp + " ";
        // A null PriceCode throws here. A blank or whitespace-only code binds DBNull instead of a
        // string.
        if (PriceCode.Trim().Length == 0)
        {
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PriceCode", DBNull.Value));
        }
        else
        {
          // Single quotes are doubled by SafeString before the value is bound.
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PriceCode", SafeString(PriceCode)));
        }
        cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@GroupID", PriceGroup));
        if (bWidthIsFloat)
        {
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Width", Width));
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Height", Height));
        }

        if ((int)m_eCurrentSchemaVersion >= 8)
        {
          // Rows whose PriceBook is null or 0 apply to every price book, and other rows must equal
          // priceBook.
          sSQL += "AND (PriceBook IS NULL OR PriceBook = 0 OR PriceBook = ?) ";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PriceBookID", priceBook));
        }

        string sOrder = string.Empty;

        // NoRoundWidth adds no size ordering, so the row picked among several size matches
        // depends only on the date ordering added below.
        if (RoundType != PricingReturnCodes.NoRoundWidth)
        {
          // Sorting is ascending, so the smallest qualifying size wins, with ByHeight choosing
          // which dimension is compared first.
          sOrder = ByHeight ? "Height,Width" : "Width,Height";
        }
        if ((int)m_eCurrentSchemaVersion >= 27)
        {
          // A row matches when its BizSegment equals the given one or is blank or null. A null
          // bizSegment binds an empty string, so it matches only the blank or null rows.
          sSQL += " and (BizSegment = ? or BizSegment = '' or BizSegment is null)";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@BizSegment", bizSegment ?? string.Empty));
          // Get effective - based on quote
          sSQL += " and (EffectiveDate <= ? or EffectiveDate is null) and (pg.StartQuoteDate <= ? or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= ? or pg.StopQuoteDate is null) ";
          // The comma goes in only when a size ordering already exists, which is not the case for
          // NoRoundWidth.
          if (!string.IsNullOrEmpty(sOrder))
          {
            sOrder += ",";
          }
          // Among rows of equal size, the newest quote start date and then the newest effective
          // date come first.
          sOrder += "pg.StartQuoteDate DESC, EffectiveDate DESC";
          // All three date parameters get the same EffectiveOrCurrentDate value, in the order of
          // their markers.
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StartQuoteDate", EffectiveOrCurrentDate));
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StopQuoteDate", EffectiveOrCurrentDate));
        }
        else if ((int)m_eCurrentSchemaVersion >= 2)
        {
          sSQL += " and (EffectiveDate <= ? or EffectiveDate is null) ";
          if (!string.IsNullOrEmpty(sOrder))
          {
            sOrder += ",";
          }
          sOrder += "EffectiveDate DESC";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
        }
        // With NoRoundWidth and a schema below 2, sOrder stays empty and no ORDER BY is added at
        // all.
        if (!string.IsNullOrEmpty(sOrder))
        {
          sSQL += " ORDER BY " + sOrder;

        }
        if (m_ProviderType == DataProviderType.OleDb)
        {
          sSQL += " LIMIT 1";
        }
        cmd.CommandText = sSQL;
        cmd.Connection = pplusConn;
        cmd.CommandType = CommandType.Text;

        float? RetValue = null;
        using (IDataReader reader = cmd.ExecuteReader())
        {
          if (reader.Read())
          {
            // The price is read as a double and narrowed to float.
            RetValue = (float)(reader.GetDouble(0));
            ReturnCode = RoundType;
          }
        }

        return RetValue;
      }
    }

    /// <summary>
    /// Under the instance lock, it gets the ordered list of rounding modes and the ByHeight flag
    /// for roundFirst, then queries each mode until one returns a price. When none matches,
    /// ReturnCode stays NoMatch and the value 999999.0f is returned in place of null.
    /// </summary>
    private float LookupPricingDimShared<T>(string PriceCode, string PriceGroup, T Width, T Height, out PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
    {
      lock (m_oLocker)
      {
        DataAccessTraceHelper.AddDebugTrace(
          m_oAppConfig, m_cTracePrefix, "LookupPricingDimShared");

        bool bByHeight;
        PricingReturnCodes[] returnCodes;
        DataAccessStatic.DetermineRoundingOrderOfPrecedence(
          roundFirst, out returnCodes, out bByHeight);

        ReturnCode = PricingReturnCodes.NoMatch;
        float? RetValue = null;
        foreach (PricingReturnCodes rt in returnCodes)
        {
          // ReturnCode is passed by ref and is set only by the call that finds a row, so after the
          // loop it names the mode that matched.
          RetValue = LookupPricingDimSingle(PriceCode, PriceGroup, Width, Height, rt, priceBook, bizSegment, bByHeight, ref ReturnCode);
          if (RetValue != null)
            break;
        }

        DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

        return (RetValue != null) ? (float)RetValue : 999999.0f;
      }
    }

    /// <summary>
    /// Finds the smallest tier that covers the requested size: width, height and
    /// TotalWidthAndHeight must each be at least the inputs, and the lowest total is taken. For
    /// example, with 30 by 40 and a total of 70, a row of 32 by 48 (total 80) beats one of 36 by 48
    /// (total 84). A hit sets ReturnCode to BestFit.
    /// </summary>
    private float? LookupPricingDimBestFitMatch<T>(string PriceCode, string PriceGroup, T Width, T Height, float TotalDimensions, int priceBook, string bizSegment, ref PricingReturnCodes ReturnCode)
    {
      using (IDbCommand cmd = DBFactory.GetCommand(m_ProviderType))
      {
        string sSQL = "select ";

        if (m_ProviderType == DataProviderType.SqlServer)
        {
          sSQL += "TOP 1 ";
        }

        sSQL += "price ";
        sSQL += "from dimpricing ";

        if ((int)m_eCurrentSchemaVersion >= 27)
        {
          sSQL += "left outer join productgroups pg on pg.id = dimpricing.ProdGroupID ";
        }

        // Unlike the single lookup, the sizes here are always bound as parameters, whatever T or
        // the provider is. The binding order below follows the marker order.
        sSQL += "where pricecode = ? and groupid = ? and width >= ? and height >= ? and TotalWidthAndHeight >= ? ";
        if (PriceCode.Trim().Length == 0)
        {
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PriceCode", DBNull.Value));
        }
        else
        {
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PriceCode", SafeString(PriceCode)));
        }
        cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@GroupID", PriceGroup));
        cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Width", Width));
        cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Height", Height));
        cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@TotalWidthAndHeight", TotalDimensions));

        if ((int)m_eCurrentSchemaVersion >= 8)
        {
          sSQL += "AND (PriceBook IS NULL OR PriceBook = 0 OR PriceBook = ?) ";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@PriceBookID", priceBook));
        }

        if ((int)m_eCurrentSchemaVersion >= 27)
        {
          sSQL += " and (BizSegment = ? or BizSegment = '' or BizSegment is null)";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@BizSegment", bizSegment ?? string.Empty));
          // Get effective - based on quote
          sSQL += " and (EffectiveDate <= ? or EffectiveDate is null) and (pg.StartQuoteDate <= ? or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= ? or pg.StopQuoteDate is null) ";
          // The smallest sufficient total comes first, and date ordering only breaks ties between
          // rows of equal total.
          sSQL += " order by TotalWidthAndHeight, pg.StartQuoteDate DESC, EffectiveDate DESC";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StartQuoteDate", EffectiveOrCurrentDate));
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StopQuoteDate", EffectiveOrCurrentDate));
        }
        else if ((int)m_eCurrentSchemaVersion >= 2)
        {
          sSQL += " and (EffectiveDate <= ? or EffectiveDate is null) ";
          sSQL += " order by TotalWidthAndHeight ASC, EffectiveDate DESC";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
        }
        else
        {
          // Before schema 2 there is no EffectiveDate filter, so only the size ordering applies.
          sSQL += "order by TotalWidthAndHeight ASC";
        }
        if (m_ProviderType == DataProviderType.OleDb)
        {
          sSQL += " LIMIT 1";
        }
        cmd.CommandText = sSQL;

        cmd.Connection = pplusConn;
        cmd.CommandType = CommandType.Text;

        float? RetValue = null;
        using (IDataReader reader = cmd.ExecuteReader())
        {
          if (reader.Read())
          {
            RetValue = (float)(reader.GetDouble(0));
            ReturnCode = PricingReturnCodes.BestFit;
          }
        }

        return RetValue;
      }
    }

    /// <summary>
    /// Helper method to shared area of LookupDimAttr* methods.
    /// </summary>
    private string LookupDimAttrShared<T>(string Code, string Group, T Width, T Height, out PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment, bool CheckForLimitation, ref bool IsLimitation)
    {
      // Uses the overload that takes a translation flag and passes false, so the raw attribute
      // value is returned.
      return LookupDimAttrShared(Code, Group, Width, Height, out ReturnCode, roundFirst, bizSegment, CheckForLimitation, ref IsLimitation, false);
    }

    /// <summary>
    /// Under the instance lock, it tries each rounding mode in precedence order until the single
    /// lookup reports a match. Only then is the value optionally translated, keyed by the matched
    /// row's ID. A miss returns an empty string, never null.
    /// </summary>
    private string LookupDimAttrShared<T>(string Code, string Group, T Width, T Height, out PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment, bool CheckForLimitation, ref bool IsLimitation, bool IsMessageNeedToTranslate)
    {
      lock (m_oLocker)
      {
        DataAccessTraceHelper.AddDebugTrace(
          m_oAppConfig, m_cTracePrefix, "LookupDimAttrShared");

        ReturnCode = PricingReturnCodes.NoMatch;
        bool bByHeight;
        PricingReturnCodes[] returnCodes;
        DataAccessStatic.DetermineRoundingOrderOfPrecedence(
          roundFirst, out returnCodes, out bByHeight);

        string sRetValue = null;
        // Receives the matched row's ID from the single lookup, either from the cache or from the
        // query, and serves as the translation key.
        var id = Guid.Empty;
        foreach (PricingReturnCodes rt in returnCodes)
        {
          sRetValue = LookupDimAttrSingle(Code, Group, Width, Height, rt, bizSegment, bByHeight, ref ReturnCode, CheckForLimitation, ref IsLimitation, ref id);
          // ReturnCode starts as NoMatch and is changed only on a hit, so this test detects a
          // match even when the matched value is itself null or empty.
          if (ReturnCode != PricingReturnCodes.NoMatch)
          {
            if (IsMessageNeedToTranslate)
            {
              // Do this only if Message needed to be translated
              sRetValue = TranslateMessage(sRetValue, id.ToString(), TranslationTables.DimAttrPricing, "AttrValue");
            }
            break;
          }
        }

        DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

        return sRetValue ?? String.Empty;
      }
    }

    /// <summary>
    /// Convenience overload that discards the row ID.
    /// </summary>
    private string LookupDimAttrSingle<T>(string Code, string Group, T Width, T Height, PricingReturnCodes RoundType, string bizSegment, bool ByHeight, ref PricingReturnCodes ReturnCode, bool CheckForLimitation, ref bool IsLimitation)
    {
      var id = Guid.Empty;
      return LookupDimAttrSingle(Code, Group, Width, Height, RoundType, bizSegment, ByHeight, ref ReturnCode, CheckForLimitation, ref IsLimitation, ref id);
    }

    /// <summary>
    /// Looks up one attribute value for a single rounding mode. Results are kept in two
    /// per-instance dictionaries, one for the value and one for the row ID, keyed on all inputs
    /// except CheckForLimitation. Misses are cached too, as a null value.
    /// </summary>
    private string LookupDimAttrSingle<T>(string Code, string Group, T Width, T Height, PricingReturnCodes RoundType, string bizSegment, bool ByHeight, ref PricingReturnCodes ReturnCode, bool CheckForLimitation, ref bool IsLimitation, ref Guid ID)
    {
      string sRetValue = null;
      // Null parts join as empty text. For example, code "X", group "7", sizes 36 and 48, a null
      // segment and ByHeight true give "X | 7 | 36 | 48 | <round type> |  | True".
      string sKey = Code + " | " + Group + " | " + Width + " | " + Height + " | " + RoundType + " | " + bizSegment + " | " + ByHeight;
      // Limitation checks bypass the cache for both reading and writing, because the cache holds
      // only AttrValue and not fldDesc.
      if ((!CheckForLimitation) && m_oDimAttrSingleCache.ContainsKey(sKey))
      {
        sRetValue = m_oDimAttrSingleCache[sKey];

        if (m_oDimAttrSingleIDCache.ContainsKey(sKey))
        {
          ID = m_oDimAttrSingleIDCache[sKey];
        }

        // A cached null records an earlier miss, so ReturnCode is left unchanged and the caller
        // moves on to the next rounding mode.
        if (sRetValue != null)
        {
          ReturnCode = RoundType;
        }
      }
      else
      {
        using (IDbCommand cmd = DBFactory.GetCommand(m_ProviderType))
        {
          string sSQL = "SELECT ";

          if (m_ProviderType == DataProviderType.SqlServer)
          {
            sSQL += "TOP 1 ";
          }

          // fldDesc is selected only when it is needed to decide IsLimitation.
          if (CheckForLimitation)
          {
            sSQL += "AttrValue, fldDesc, DimAttrPricing.ID FROM DimAttrPricing ";
          }
          else
          {
            sSQL += "AttrValue, DimAttrPricing.ID FROM DimAttrPricing ";
          }

          if ((int)m_eCurrentSchemaVersion >= 27)
          {
            sSQL += "LEFT OUTER JOIN productgroups pg ON pg.id = DimAttrPricing.ProdGroupID ";
          }

          sSQL += "WHERE code = ? AND groupid = ? ";
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Code", Code));
          cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@GroupID", Group));

          string sOperator1, sOperator2;
          DataAccessStatic.GetRoundTypeOperators(RoundType, out sOperator1, out sOperator2);

          bool bWidthIsFloat = ((Width as float?) != null && !(m_ProviderType == DataProviderType.OleDb));
          string sWidthComp = bWidthIsFloat ? "?" : Convert.ToSingle(Width).ToString("r", CultureInfo.InvariantCulture);
          string sHeightComp = bWidthIsFloat ? "?" : Convert.ToSingle(Height).ToString("r", CultureInfo.InvariantCulture);

          sSQL += "AND width " + sOperator1 + " " + sWidthComp + " AND height " + sOperator2 + " " + sHeightComp + " ";
          if (bWidthIsFloat)
          {
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Width", Width));
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Height", Height));
          }

          // Unlike pricing, attributes always order by size, even for NoRoundWidth.
          string sOrder = ByHeight ? "Height,Width" : "Width,Height";

          if ((int)m_eCurrentSchemaVersion >= 27)
          {
            sSQL += " and (BizSegment = ? or BizSegment = '' or BizSegment is null)";
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@BizSegment", bizSegment ?? string.Empty));
            // Get effective - based on quote
            sSQL += " and (EffectiveDate <= ? or EffectiveDate is null) and (pg.StartQuoteDate <= ? or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= ? or pg.StopQuoteDate is null) ";
            sOrder += ",pg.StartQuoteDate DESC, EffectiveDate DESC";
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StartQuoteDate", EffectiveOrCurrentDate));
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@StopQuoteDate", EffectiveOrCurrentDate));
          }
          else if ((int)m_eCurrentSchemaVersion >= 2)
          {
            sSQL += " and (EffectiveDate <= ? or EffectiveDate is null) ";
            sOrder += ",EffectiveDate DESC";
            cmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@EffectiveDate", EffectiveOrCurrentDate));
          }
          sSQL += "ORDER BY " + sOrder;
          if (m_ProviderType == DataProviderType.OleDb)
          {
            sSQL += " LIMIT 1";
          }
          cmd.CommandText = sSQL;
          cmd.Connection = pplusConn;
          cmd.CommandType = CommandType.Text;

          using (var reader = cmd.ExecuteReader())
          {
            if (reader.Read())
            {
              sRetValue = reader.GetString(0);
              ReturnCode = RoundType;

              if (CheckForLimitation)
              {
                // IsLimitation is true only when fldDesc is exactly "Limitation". On a miss, it
                // keeps whatever value the caller passed in.
                IsLimitation = reader["fldDesc"].ToString() == "Limitation";
              }
              // The ID is parsed from its text form, whatever the column's database type.
              ID = new Guid(reader["ID"].ToString());
            }
          }
        }

        // The value and the ID are cached together, including a null value with Guid.Empty after a
        // miss.
        if (!CheckForLimitation)
        {
          m_oDimAttrSingleCache.Add(sKey, sRetValue);
          m_oDimAttrSingleIDCache.Add(sKey, ID);
        }
      }

      return sRetValue;
    }

    #endregion DimensionalPricing

    /// <summary>
    /// Doubles each single quote. A null argument throws.
    /// </summary>
    private string SafeString(string instr)
    {
      return instr.Replace("'", "''");
    }

    /// <summary>
    /// Return a dictionary of all the attributes in the selected group that start with Attr1, Attr2, and
    /// belong in the specified group.
    /// </summary>
    /// <param name="Attr1"></param>
    /// <param name="Attr2"></param>
    /// <param name="GroupID"></param>
    /// <returns></returns>
    public IDictionary<string, string> LookupAttributesByAttr1And2(string Attr1, string Attr2, int GroupID)
    {
      // Results are cached per attribute pair, group and effective day, using the date's Ticks.
      // The last two arguments convert between the dictionary and the Tuple array named as the
      // second type argument.
      return DataAccessStatic.RunCachedLookup<IDictionary<string, string>, Tuple<string, string>[]>(
        m_oCache,
        m_oCacheSettings,
        DataAccessCacheTimeToLiveSettings.CacheTypes.AttributeDictionary,
        string.Join("\0||\0", Attr1, Attr2, GroupID, EffectiveOrCurrentDate.Date.Ticks.ToString()),
        () =>
        {
          // When RaptorDB is enabled and its two-attribute table loaded, that table answers the
          // lookup. Otherwise the SQL path below runs.
          if (m_bUseRaptorDB)
            InitRaptorDB(true);

          if (m_bUseRaptorDB && m_oAttributeTableTwoAttrKey != null)
            return RaptorDataAccessStatic.LookupAttributeByAttribute1And2(
              m_oAttributeTableTwoAttrKey,
              m_eRaptorAttributeSchemaVersion,
              Attr1,
              Attr2,
              GroupID.ToString(),
              EffectiveOrCurrentDate.Date);

          return DataAccessStatic.LookupAttributesByAttr1And2(
            Attr1,
            Attr2,
            GroupID,
            pplusConn,
            m_eCurrentSchemaVersion,
            dtEffectiveDate == DateTime.MinValue ? DateTime.Today : dtEffectiveDate.Date,
            m_oCache,
            m_oCacheSettings);
        },
        DataAccessStatic.DictionaryToArray<string, string>,
        DataAccessStatic.ArrayToDictionary<string, string>);
    }

    /// <summary>
    /// The key also holds the current culture's LCID, because the database path translates its
    /// result. This keeps each culture's translation apart in the cache.
    /// </summary>
    public string LookupAttribute(string Attr1, string Attr2, string Attr3, string Group)
    {
      return DataAccessStatic.RunCachedLookup(
        m_oCache,
        m_oCacheSettings,
        DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
        string.Join("\0||\0", Attr1, Attr2, Attr3, Group, EffectiveOrCurrentDate.Date.Ticks.ToString(), CultureInfo.CurrentCulture.LCID),
        () => LookupAttributeImplementation(Attr1, Attr2, Attr3, Group));
    }

    /// <summary>
    /// The RaptorDB path returns its value untranslated, while the database path always passes its
    /// result through TranslateMessage. Both paths run under the instance lock.
    /// </summary>
    private string LookupAttributeImplementation(string Attr1, string Attr2, string Attr3, string Group)
    {
      if (m_bUseRaptorDB)
        InitRaptorDB(false);

      if (m_bUseRaptorDB && m_oAttributeTableThreeAttrKey != null)
      {
        lock (m_oLocker)
        {
          return RaptorDataAccessStatic.LookupAttribute(m_oAttributeTableThreeAttrKey, m_eRaptorAttributeSchemaVersion, Attr1, Attr2, Attr3, Group, EffectiveOrCurrentDate.Date);
        }
      }
      else
      {
        lock (m_oLocker)
        {
          DataAccessTraceHelper.AddDebugTrace(
            m_oAppConfig, m_cTracePrefix, "LookupAttributeImplementation");

          int iGroupID;
          string sAttrValue = string.Empty;
          // Group is trimmed before parsing, so "12 " is read as 12. A non-numeric group skips the
          // query, leaving an empty value that is still sent to translation.
          if (int.TryParse(Group.Trim(), out iGroupID))
          {
            sAttrValue = DataAccessStatic.LookupAttributesImplementation(
              pplusConn,
              m_ProviderType,
              CurrentSchemaVersion,
              Attr1,
              Attr2,
              Attr3,
              iGroupID,
              EffectiveOrCurrentDate.Date,
              m_oCache,
              m_oCacheSettings);
          }

          DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

          // The translation key joins the group and the value with an underscore, for example
          // "12_Oak".
          sAttrValue = TranslateMessage(sAttrValue, string.Format("{0}_{1}", Group, sAttrValue), TranslationTables.AttrValue, "AttrValueTranslation");

          return sAttrValue;
        }
      }
    }

    /// <summary>
    /// Legacy column-wise filtering table, kept per group in an instance dictionary that is created
    /// lazily. Entries never expire, unlike those held through RunCachedLookup.
    /// </summary>
    [Obsolete("Use LookupQAFilteringTable to get the table data in rows instead of columns")]
    public List<List<string>> LookupFilteringTable(int GroupID)
    {
      lock (m_oLocker)
      {
        if (null == m_QuestionFilteringLookupTable)
        {
          m_QuestionFilteringLookupTable = new Dictionary<int, List<List<string>>>();
        }
        List<List<string>> retVal = null;
        // The check and the add run under the same lock, so only one thread can add a given group.
        if (!m_QuestionFilteringLookupTable.TryGetValue(GroupID, out retVal))
        {
          retVal = DataAccessStatic.LookupQAFilteringTableLegacy(
            pplusConn,
            GroupID,
            CurrentSchemaVersion,
            m_oCache,
            m_oCacheSettings);
          m_QuestionFilteringLookupTable.Add(GroupID, retVal);
        }
        return retVal;
      }
    }

    /// <summary>
    /// This key holds no date, so one cached table serves every effective date.
    /// </summary>
    public string[][] LookupQAFilteringTable(int groupId)
    {
      return DataAccessStatic.RunCachedLookup(
        m_oCache,
        m_oCacheSettings,
        DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
        string.Join("\0||\0", "FullAttributeRecordsStringArray", groupId.ToString()),
        () =>
        {
          lock (m_oLocker)
          {
            DataAccessTraceHelper.AddDebugTrace(
              m_oAppConfig, m_cTracePrefix, "LookupQAFilteringTable");
            string[][] retVal = DataAccessStatic.LookupQAFilteringTable(
            pplusConn, groupId, CurrentSchemaVersion, m_oCache, m_oCacheSettings);
            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return retVal;
          }
        });
    }

    /// <summary>
    /// Cached per group and effective day, and the database query runs under the instance lock.
    /// </summary>
    public IReadOnlyList<FullAttributeRecord> GetAttributeRecords(int groupId)
    {
      return DataAccessStatic.RunCachedLookup(
        m_oCache,
        m_oCacheSettings,
        DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
        string.Join("\0||\0", "FullAttributeRecords", groupId.ToString(), EffectiveOrCurrentDate.Date.Ticks.ToString()),
        () =>
        {
          lock (m_oLocker)
          {
            DataAccessTraceHelper.AddDebugTrace(
              m_oAppConfig, m_cTracePrefix, "GetAttributeRecords");

            var retVal = DataAccessStatic.GetAttributeRecords(
              pplusConn, groupId, EffectiveOrCurrentDate,
              m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings);

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return retVal;
          }
        });
    }

    /// <summary>
    /// Cached per group, first attribute and effective day. The same date is also passed to the
    /// query.
    /// </summary>
    public IReadOnlyList<FullAttributeRecord> LookupAttributesByAttr1(int groupId, string attr1)
    {
      return DataAccessStatic.RunCachedLookup(
        m_oCache,
        m_oCacheSettings,
        DataAccessCacheTimeToLiveSettings.CacheTypes.Attribute,
        string.Join("\0||\0", "LookupAttributesByAttr1", groupId.ToString(), attr1, EffectiveOrCurrentDate.Date.Ticks.ToString()),
        () =>
        {
          lock (m_oLocker)
          {
            DataAccessTraceHelper.AddDebugTrace(
              m_oAppConfig, m_cTracePrefix, "LookupAttributesByAttr1");

            var retVal = DataAccessStatic.LookupAttributesByAttr1(
              pplusConn, groupId, attr1,
              EffectiveOrCurrentDate, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings);

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return retVal;
          }
        });
    }

    /// <summary>
    /// Not cached here and not locked. A new HashSet is built on each call, so callers may change
    /// it freely.
    /// </summary>
    public HashSet<int> GetClientGroupingIds()
    {
      return new HashSet<int>(DataAccessStatic.GetClientGroupingIds(pplusConn, m_ProviderType, oClientInfo, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings));
    }

    /// <summary>
    /// Cached per code, group, both attributes, price book, segment and effective day. The false
    /// argument is passed through to DataAccessStatic unchanged.
    /// </summary>
    public float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
    {
      return DataAccessStatic.RunCachedLookup(
        m_oCache,
        m_oCacheSettings,
        DataAccessCacheTimeToLiveSettings.CacheTypes.Dimension,
        string.Join("\0||\0", PriceCode, PriceGroup, Attr1, Attr2, priceBook, bizSegment, EffectiveOrCurrentDate.Date.Ticks.ToString()),
        () =>
        {
          lock (m_oLocker)
          {
            DataAccessTraceHelper.AddDebugTrace(
              m_oAppConfig, m_cTracePrefix, "LookupPricingAttr");

            var retVal = DataAccessStatic.LookupPricingAttr(
              pplusConn, false, m_ProviderType, m_eCurrentSchemaVersion,
              PriceCode, PriceGroup, Attr1, Attr2, priceBook,
              bizSegment, EffectiveOrCurrentDate, m_oCache, m_oCacheSettings);

            DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
            return retVal;
          }
        });
    }

    /// <summary>
    /// Defaults the business segment to empty, which matches only rows with a blank or null
    /// segment.
    /// </summary>
    public float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook)
    {
      return LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook, string.Empty);
    }
    /// <summary>
    /// Defaults the price book to 0.
    /// </summary>
    public float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2)
    {
      return LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, 0);
    }

    public AttributesTableFormat GetAttributeTableFormat(AttributesTableType attributesTableType, int groupId)
    {
      return DataAccessStatic.GetAttributeTableFormat(pplusConn, attributesTableType, groupId, CurrentSchemaVersion, m_oCache, m_oCacheSettings);
    }

    /// <summary>
    /// Not locked. The helper receives this instance and makes its own data calls through it.
    /// </summary>
    public object GetGrilleEngine()
    {
      DataAccessTraceHelper.AddDebugTrace(
        m_oAppConfig, m_cTracePrefix, "GetGrilleEngine");

      var retVal = DataAccessStatic.GetGrilleEngine(this);

      DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

      return retVal;
    }

    /// <summary>
    /// A template that is already loaded returns before the lock is taken. Loading itself runs
    /// under the lock.
    /// </summary>
    public void FillWindowTemplateCombo(WindowTemplateCombo wtc)
    {
      if (wtc.Loaded)
      {
        return;
      }
      lock (m_oLocker)
      {
        DataAccessStatic.FillWindowTemplateCombo(wtc, pplusConn, this);
      }
    }
  }
}
