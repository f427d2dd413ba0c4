/*
 * Looks up dimension-based attribute values (dimattrpricing) and prices (dimpricing) for a code
 * and group at a given width and height. Public overloads take float or string dimensions, reject
 * NaN or infinite floats, fill in defaults and pass down to private query builders. Each query
 * builder adds joins and filters based on m_eCurrentSchemaVersion and reports which rounding rule
 * matched through ReturnCode. ErrorAlreadyReported means no match: prices then come back as
 * 999999f and attribute values as an empty string. The rounding-loop entry points hold m_sLocker,
 * and best-fit attribute results, including misses, are kept in m_oDimAttrBestFitCache.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace WeltaRia.Data
{
	public partial class RemoteDataAccess : IInternalDataAccess
	{
		/// <summary>
		/// Runs three first-row queries and keeps the row whose width and height overshoot the
		/// request by the least summed amount. The first uses AttrDimRoundUp1 ordered by width. The
		/// second and third both use AttrDimClosest2, ordered by width and by height, so they can
		/// return different rows. For example, a 30x40 request with rows 32x40 and 31x42 gives
		/// variances 2 and 3, so the 32x40 row wins.
		/// </summary>
		private string LookupDimAttrBestFitOldWay(SqlConnection pplusConn, string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{
			// Stays null when no variance equals the lowest value, and ReturnCode is then left as
			// the caller set it.
			string returnValue = null;
			string roundUp1, roundUp2, roundUp3;
			float rUp1W, rUp1H;
			LookupDimAttrBestFitOldWayData(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimRoundUp1, false, out roundUp1, out rUp1W, out rUp1H);

			float rUp2W, rUp2H;
			LookupDimAttrBestFitOldWayData(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimClosest2, false, out roundUp2, out rUp2W, out rUp2H);

			float rUp3W, rUp3H;
			// Same rounding rule as the second query, but ordered height-first, so it can pick a
			// row that is tighter in height.
			LookupDimAttrBestFitOldWayData(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimClosest2, true, out roundUp3, out rUp3W, out rUp3H);

			// A query that found no row reports float.MaxValue for both sizes, so its variance
			// overflows to positive infinity for ordinary dimensions.
			float rUp2Variance = (rUp2W - Width) + (rUp2H - Height);
			float rUp3Variance = (rUp3W - Width) + (rUp3H - Height);
			float rUp1Variance = (rUp1W - Width) + (rUp1H - Height);

			// If every query missed, all variances are infinity, none is below float.MaxValue, and
			// none of the branches below fires.
			float lowest = float.MaxValue;
			if (rUp2Variance < lowest) lowest = rUp2Variance;
			if (rUp3Variance < lowest) lowest = rUp3Variance;
			if (rUp1Variance < lowest) lowest = rUp1Variance;

			// On ties the second query wins, then the third, then the first; both closest-fit
			// results report AttrDimClosest2.
			if (lowest == rUp2Variance)
			{
				returnValue = roundUp2;
				ReturnCode = PricingReturnCodes.AttrDimClosest2;
			}
			else if (lowest == rUp3Variance)
			{
				returnValue = roundUp3;
				ReturnCode = PricingReturnCodes.AttrDimClosest2;
			}
			else if (lowest == rUp1Variance)
			{
				returnValue = roundUp1;
				ReturnCode = PricingReturnCodes.AttrDimRoundUp1;
			}
			return returnValue;
		}
		/// <summary>
		/// String-dimension twin of the float overload. The raw strings go to the queries as SQL
		/// float parameters. For the variance they are parsed with float.Parse in the current
		/// culture, so text that does not parse throws FormatException.
		/// </summary>
		private string LookupDimAttrBestFitOldWay(SqlConnection pplusConn, string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{
			string returnValue = null;
			string roundUp1, roundUp2, roundUp3;
			float rUp1W, rUp1H;
			LookupDimAttrBestFitOldWayData(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimRoundUp1, false, out roundUp1, out rUp1W, out rUp1H);

			float rUp2W, rUp2H;
			LookupDimAttrBestFitOldWayData(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimClosest2, false, out roundUp2, out rUp2W, out rUp2H);

			float rUp3W, rUp3H;
			LookupDimAttrBestFitOldWayData(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimClosest2, true, out roundUp3, out rUp3W, out rUp3H);

			float rUp2Variance = (rUp2W - float.Parse(Width)) + (rUp2H - float.Parse(Height));
			float rUp3Variance = (rUp3W - float.Parse(Width)) + (rUp3H - float.Parse(Height));
			float rUp1Variance = (rUp1W - float.Parse(Width)) + (rUp1H - float.Parse(Height));

			float lowest = float.MaxValue;
			if (rUp2Variance < lowest) lowest = rUp2Variance;
			if (rUp3Variance < lowest) lowest = rUp3Variance;
			if (rUp1Variance < lowest) lowest = rUp1Variance;

			if (lowest == rUp2Variance)
			{
				returnValue = roundUp2;
				ReturnCode = PricingReturnCodes.AttrDimClosest2;
			}
			else if (lowest == rUp3Variance)
			{
				returnValue = roundUp3;
				ReturnCode = PricingReturnCodes.AttrDimClosest2;
			}
			else if (lowest == rUp1Variance)
			{
				returnValue = roundUp1;
				ReturnCode = PricingReturnCodes.AttrDimRoundUp1;
			}
			return returnValue;
		}
		/// <summary>
		/// Fetches the first matching row for one rounding rule. If there is no row, AttrValue is
		/// empty and both sizes are float.MaxValue, which makes the callers rank this result last.
		/// </summary>
		private void LookupDimAttrBestFitOldWayData<T>(SqlConnection pplusConn, string Code, string Group, T Width, T Height, PricingReturnCodes RoundType, bool ByHeight,
			out string AttrValue, out float WidthValue, out float HeightValue)
		{
			AttrValue = string.Empty;
			WidthValue = float.MaxValue;
			HeightValue = float.MaxValue;
			string sql = "SELECT AttrValue, Width, Height FROM dimattrpricing ";
			sql += "WHERE code = @Code AND groupid = @GroupID ";
			string woperator, hoperator;
			// The comparison operators depend on RoundType and are pasted into the SQL text, while
			// the dimension values stay as parameters.
			DataAccessStatic.GetRoundTypeOperators(RoundType, out woperator, out hoperator);

			sql += "AND width " + woperator + " @Width AND height " + hoperator + " @Height";
			// Only the first row is read, so this ordering decides which match counts.
			sql += " ORDER BY " + (ByHeight ? "Height,Width" : "Width,Height");

			SqlCommand cmd = new SqlCommand(sql, pplusConn);
			cmd.CommandType = CommandType.Text;
			// A null Code is sent as DBNull.
			cmd.Parameters.AddWithValue("@Code", (object)Code ?? DBNull.Value);
			// Group is a string assigned to an Int parameter, so it must hold an integer.
			cmd.Parameters.Add("@GroupID", SqlDbType.Int).Value = Group;
			cmd.Parameters.Add("@Width", SqlDbType.Float).Value = Width;
			cmd.Parameters.Add("@Height", SqlDbType.Float).Value = Height;
			using (SqlDataReader dr = cmd.ExecuteReader())
			{
				if (dr.Read())
				{
					AttrValue = dr.GetString(0);
					// The columns are read as double and narrowed to float for the variance
					// arithmetic in the callers.
					WidthValue = Convert.ToSingle(dr.GetDouble(1));
					HeightValue = Convert.ToSingle(dr.GetDouble(2));
				}
			}
		}

		/// <summary>
		/// Main float price best-fit. It tries an exact match, then AttrDimClosest1, then a best
		/// fit. The best fit uses the smallest covering TotalWidthAndHeight when
		/// m_bNewDimPricingTable is set, and otherwise goes to LookupPricingDimBestFitOldWay.
		/// </summary>
		public float LookupPricingDimBestFit(string PriceCode,
										string PriceGroup,
										float Width,
										float Height,
										ref PricingReturnCodes ReturnCode,
										int priceBook,
										string bizSegment)
		{
			// Check for weird W/H sent in
			if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
			{
				// Invalid sizes return the same 999999f marker as a miss, so callers tell them
				// apart only by ReturnCode.
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				return 999999f;
			}

			using (SqlConnection pplusConn = GetSQLConnection())
			{
				// LookupPricingDimSingle changes ReturnCode only on a hit, so this preset survives
				// when every step misses.
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				float? returnValue = LookupPricingDimSingle(pplusConn, PriceCode, PriceGroup, Width, Height,
					PricingReturnCodes.DimAreaExactMatch, priceBook, bizSegment, false, ref ReturnCode);
				if (!returnValue.HasValue)
				{
					returnValue = LookupPricingDimSingle(pplusConn, PriceCode, PriceGroup, Width, Height,
						PricingReturnCodes.AttrDimClosest1, priceBook, bizSegment, false, ref ReturnCode);
				}
				if (!returnValue.HasValue)
				{
					if (m_bNewDimPricingTable)
					{
						// The sum is the lower bound for TotalWidthAndHeight, for example 30 + 40
						// = 70.
						returnValue = LookupPricingDimBestFitMatch(pplusConn, PriceCode, PriceGroup,
							Width, Height, Width + Height, priceBook, bizSegment, ref ReturnCode);
					}
					else
					{
						returnValue = LookupPricingDimBestFitOldWay(pplusConn, PriceCode, PriceGroup,
							Width, Height, ref ReturnCode, priceBook);
					}
				}
				// 999999f is the no-price result.
				return returnValue.HasValue ? returnValue.Value : 999999f;
			}
		}

		/// <summary>
		/// Defaults the business segment to empty.
		/// </summary>
		public float LookupPricingDimBestFit(string PriceCode,
										string PriceGroup,
										float Width,
										float Height,
										ref PricingReturnCodes ReturnCode,
										int priceBook)
		{
			return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, string.Empty);
		}

		/// <summary>
		/// Defaults the price book to 0.
		/// </summary>
		public float LookupPricingDimBestFit(string PriceCode,
										string PriceGroup,
										float Width,
										float Height,
										ref PricingReturnCodes ReturnCode)
		{
			return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
		}

		/// <summary>
		/// Same cascade as the float overload but without the NaN check. The strings go straight to
		/// the queries and are parsed only to build the total on the new-table path.
		/// </summary>
		public float LookupPricingDimBestFit(string PriceCode,
										string PriceGroup,
										string Width,
										string Height,
										ref PricingReturnCodes ReturnCode,
										int priceBook,
										string bizSegment)
		{
			using (SqlConnection pplusConn = GetSQLConnection())
			{
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;

				float? returnValue = LookupPricingDimSingle(pplusConn, PriceCode, PriceGroup, Width, Height,
					PricingReturnCodes.DimAreaExactMatch, priceBook, bizSegment, false, ref ReturnCode);
				if (!returnValue.HasValue)
				{
					returnValue = LookupPricingDimSingle(pplusConn, PriceCode, PriceGroup, Width, Height,
						PricingReturnCodes.AttrDimClosest1, priceBook, bizSegment, false, ref ReturnCode);
				}
				if (!returnValue.HasValue)
				{
					if (m_bNewDimPricingTable)
					{
						// Parsed in the current culture, for example "30" and "40.5" give 70.5.
						// Unparsable text throws FormatException.
						double dTotalWH = double.Parse(Width) + double.Parse(Height);
						returnValue = LookupPricingDimBestFitMatch(pplusConn, PriceCode, PriceGroup,
							Width, Height, dTotalWH, priceBook, bizSegment, ref ReturnCode);
					}
					else
					{
						returnValue = LookupPricingDimBestFitOldWay(pplusConn, PriceCode, PriceGroup,
							Width, Height, ref ReturnCode, priceBook);
					}
				}
				return returnValue.HasValue ? returnValue.Value : 999999f;
			}
		}
		/// <summary>
		/// Defaults the business segment to empty.
		/// </summary>
		public float LookupPricingDimBestFit(string PriceCode,
										string PriceGroup,
										string Width,
										string Height,
										ref PricingReturnCodes ReturnCode,
										int priceBook)
		{
			return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, string.Empty);
		}

		/// <summary>
		/// Defaults the price book to 0.
		/// </summary>
		public float LookupPricingDimBestFit(string PriceCode,
										string PriceGroup,
										string Width,
										string Height,
										ref PricingReturnCodes ReturnCode)
		{
			return LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
		}

		/// <summary>
		/// Finds the smallest row by TotalWidthAndHeight whose width, height and total are all at
		/// least the requested values. Results are memoised per input set. Newer schemas also
		/// prefer the latest product-group start date and effective date among equal totals.
		/// </summary>
		private string LookupDimAttrBestFitMatch<T>(SqlConnection pplusConn, string Code, string Group,
			T Width, T Height, double TotalDimensions, string bizSegment, ref PricingReturnCodes ReturnCode)
		{
			string AttrValue = null;
			// The key holds every input that shapes the query. Float dimensions are formatted here
			// in the current culture, unlike the parameter values below.
			string cacheKey = Code + " | " + Group + " | " + Width.ToString() + " | " + Height.ToString() + " | " + TotalDimensions.ToString() + " | " + bizSegment;

			if (m_oDimAttrBestFitCache.ContainsKey(cacheKey))
			{
				AttrValue = m_oDimAttrBestFitCache[cacheKey];
				// A cached null records an earlier miss. ReturnCode is then left untouched, so the
				// caller still sees ErrorAlreadyReported.
				if (AttrValue != null)
				{
					ReturnCode = PricingReturnCodes.AttrDimClosest2;
				}
			}
			else
			{
				SqlCommand cmd = new SqlCommand();
				string sql = "SELECT TOP 1 AttrValue FROM dimattrpricing ";
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
				{
					sql += "LEFT OUTER JOIN productgroups pg ON pg.id = ProdGroupID ";
				}

				sql += "WHERE code = @Code AND groupid = @GroupID";
				cmd.Parameters.Add("@Code", m_eCurrentSchemaVersion >= DBSchemaVersions.Translations ? SqlDbType.NVarChar : SqlDbType.VarChar).Value = Code;
				cmd.Parameters.Add("@GroupID", SqlDbType.Int).Value = Group;
				// Only float dimensions are formatted invariantly before reparsing. Any other T is
				// turned into text with ToString and parsed with the invariant culture, so string
				// input must use '.' as the decimal separator.
				bool bDouble = Width is float;
				string w = bDouble ? Convert.ToSingle(Width).ToString(CultureInfo.InvariantCulture) : Width.ToString();
				string h = bDouble ? Convert.ToSingle(Height).ToString(CultureInfo.InvariantCulture) : Height.ToString();
				sql += " AND width >= @Width AND height >= @Height AND TotalWidthAndHeight >= @TotalWidthAndHeight";
				// For example, 30.5f becomes "30.5" and then the double 30.5.
				cmd.Parameters.Add("@Width", SqlDbType.Float).Value = double.Parse(w, CultureInfo.InvariantCulture);
				cmd.Parameters.Add("@Height", SqlDbType.Float).Value = double.Parse(h, CultureInfo.InvariantCulture);
				cmd.Parameters.Add("@TotalWidthAndHeight", SqlDbType.Float).Value = TotalDimensions;
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
				{
					// Rows with an empty or null segment match every segment.
					sql += " and (BizSegment = @BizSegment or BizSegment = '' or BizSegment is null)";
					cmd.Parameters.AddWithValue("@BizSegment", bizSegment ?? string.Empty);
					// Rows with no effective date or open-ended product-group quote dates count as
					// always in force.
					sql += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) and (pg.StartQuoteDate <= @EffectiveDate or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= @EffectiveDate or pg.StopQuoteDate is null) ";
					sql += " order by TotalWidthAndHeight ASC, pg.StartQuoteDate DESC, EffectiveDate DESC";
					cmd.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
				}
				else if (m_eCurrentSchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
				{
					sql += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) ";
					sql += " order by TotalWidthAndHeight ASC, EffectiveDate DESC";
					cmd.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
				}
				else
				{
					sql += " order by TotalWidthAndHeight ASC";
				}

				cmd.CommandText = sql;
				cmd.Connection = pplusConn;
				cmd.CommandType = CommandType.Text;

				using (SqlDataReader dr = cmd.ExecuteReader())
				{
					if (dr.Read())
					{
						AttrValue = dr.GetString(0);
						ReturnCode = PricingReturnCodes.AttrDimClosest2;
					}
				}

				// The result is stored even when it is null, so repeated misses skip the database.
				m_oDimAttrBestFitCache.Add(cacheKey, AttrValue);
			}

			return AttrValue;
		}

		/// <summary>
		/// Float attribute best-fit. It uses the same cascade as the price version, but success is
		/// judged by ReturnCode leaving ErrorAlreadyReported rather than by the returned value.
		/// </summary>
		public string LookupDimAttrBestFit(string Code,
									string Group,
									float Width,
									float Height,
									ref PricingReturnCodes ReturnCode,
									string bizSegment)
		{
			// Check for weird W/H sent in
			if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
			{
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				// Invalid sizes give an empty string together with ErrorAlreadyReported.
				return string.Empty;
			}

			using (SqlConnection pplusConn = GetSQLConnection())
			{
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				// The limitation flag is not wanted here, so it goes to a throwaway variable.
				bool notused = false;
				string returnValue = LookupDimAttrSingle(pplusConn, Code, Group, Width, Height, PricingReturnCodes.DimAreaExactMatch,
					bizSegment, false, ref ReturnCode, false, ref notused);
				if (ReturnCode == PricingReturnCodes.ErrorAlreadyReported)
				{
					returnValue = LookupDimAttrSingle(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimClosest1,
						bizSegment, false, ref ReturnCode, false, ref notused);
				}
				if (ReturnCode == PricingReturnCodes.ErrorAlreadyReported)
				{
					if (m_bNewDimPricingTable)
					{
						returnValue = LookupDimAttrBestFitMatch(pplusConn, Code, Group, Width, Height, Width + Height, bizSegment, ref ReturnCode);
					}
					else
					{
						// This path can return null and leave ReturnCode unchanged when every
						// query misses.
						returnValue = LookupDimAttrBestFitOldWay(pplusConn, Code, Group, Width, Height, ref ReturnCode);
					}
				}
				// Null from any path becomes an empty string.
				return returnValue ?? string.Empty;
			}
		}

		public string LookupDimAttrBestFit(string Code,
									string Group,
									float Width,
									float Height,
									ref PricingReturnCodes ReturnCode)
		{
			// Defaults the business segment to empty.
			return LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, string.Empty);
		}

		/// <summary>
		/// String attribute best-fit. The old-way path gets the original strings. The new-table
		/// path parses them in the current culture and re-formats them invariantly.
		/// </summary>
		public string LookupDimAttrBestFit(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									string bizSegment)
		{
			using (SqlConnection pplusConn = GetSQLConnection())
			{
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				bool notused = false;
				string returnValue = LookupDimAttrSingle(pplusConn, Code, Group, Width, Height, PricingReturnCodes.DimAreaExactMatch,
					bizSegment, false, ref ReturnCode, false, ref notused);
				if (ReturnCode == PricingReturnCodes.ErrorAlreadyReported)
				{
					returnValue = LookupDimAttrSingle(pplusConn, Code, Group, Width, Height, PricingReturnCodes.AttrDimClosest1,
						bizSegment, false, ref ReturnCode, false, ref notused);
				}
				if (ReturnCode == PricingReturnCodes.ErrorAlreadyReported)
				{
					if (m_bNewDimPricingTable)
					{
						double dWidth = double.Parse(Width);
						double dHeight = double.Parse(Height);
						double dTotalWH = dWidth + dHeight;
						// LookupDimAttrBestFitMatch parses non-float dimensions with the invariant
						// culture, so the values are re-formatted here to keep the two consistent.
						// For example, 30.5 becomes "30.5".
						returnValue = LookupDimAttrBestFitMatch(pplusConn, Code, Group, dWidth.ToString(CultureInfo.InvariantCulture),
							dHeight.ToString(CultureInfo.InvariantCulture), dTotalWH, bizSegment, ref ReturnCode);
					}
					else
					{
						returnValue = LookupDimAttrBestFitOldWay(pplusConn, Code, Group, Width, Height, ref ReturnCode);
					}
				}
				return returnValue ?? string.Empty;
			}
		}
		public string LookupDimAttrBestFit(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode)
		{
			// Defaults the business segment to empty.
			return LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, string.Empty);
		}
		/// <summary>
		/// Forwards with translation turned off.
		/// </summary>
		public string LookupDimAttr(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									string bizSegment,
									bool CheckForLimitation,
									ref bool IsLimitation)
		{
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment,
				CheckForLimitation, ref IsLimitation, false);
		}

		/// <summary>
		/// Tries each rounding rule in the order from DetermineRoundingOrderOfPrecedence until one
		/// changes ReturnCode. It holds m_sLocker for the whole lookup, so calls sharing that lock
		/// run one at a time.
		/// </summary>
		public string LookupDimAttr(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									string bizSegment,
									bool CheckForLimitation,
									ref bool IsLimitation,
									bool IsMessageNeedToTranslate)
		{
			lock (m_sLocker)
			{
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				bool bFixedPriority;
				// Passed by reference to LookupDimAttrSingle and used afterwards as the
				// translation key for the matched row.
				Guid id = Guid.Empty;
				PricingReturnCodes[] pPrecedence;
				DataAccessStatic.DetermineRoundingOrderOfPrecedence(roundFirst, out pPrecedence, out bFixedPriority);
				string returnValue = null;
				using (SqlConnection pplusConn = GetSQLConnection())
				{
					foreach (PricingReturnCodes RoundType in pPrecedence)
					{
						returnValue = LookupDimAttrSingle(pplusConn, Code, Group, Width, Height, RoundType, bizSegment, bFixedPriority,
							ref ReturnCode, CheckForLimitation, ref IsLimitation, ref id);
						// The first rule that matches ends the loop. When translation is asked
						// for, only that rule's value is translated.
						if (ReturnCode != PricingReturnCodes.ErrorAlreadyReported)
						{
							if (!IsMessageNeedToTranslate)
								break;
							else
							{
								returnValue = TranslateMessage(returnValue, id.ToString(), TranslationTables.FormulaAttrValue, "AttrValue");
								break;
							}
						}
					}
				}
				// An empty string when no rule matched.
				return returnValue ?? string.Empty;
			}
		}
		public string LookupDimAttr(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									string bizSegment)
		{
			// Limitation checking is off, and the flag goes to a throwaway variable.
			bool notused = false;
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment,
				false, ref notused);
		}
		public string LookupDimAttr(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									string bizSegment,
									bool IsMessageNeedToTranslate)
		{
			// Limitation checking is off, and translation is passed through.
			bool notused = false;
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment,
				false, ref notused, IsMessageNeedToTranslate);
		}
		public string LookupDimAttr(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst)
		{
			// Defaults the business segment to empty.
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, string.Empty);
		}

		public string LookupDimAttr(string Code,
									string Group,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode)
		{
			// Defaults the rounding order to NeitherRoundFirst.
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, RoundFirst.NeitherRoundFirst);
		}


		public string LookupDimAttr(string Code,
									string Group,
									float Width,
									float Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									string bizSegment)
		{
			// Forwards with translation turned off.
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment, false);		
		}

		public string LookupDimAttr(string Code,
									string Group,
									float Width,
									float Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									string bizSegment,
									bool IsMessageNeedToTranslate)
		{
			// Check for weird W/H sent in
			if (float.IsNaN(Width) || float.IsNaN(Height) || float.IsInfinity(Width) || float.IsInfinity(Height))
			{
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				return string.Empty;
			}			
			// Invariant formatting keeps '.' as the decimal separator, for example 30.5f becomes
			// "30.5", whatever the thread culture.
			return LookupDimAttr(Code, Group, Width.ToString(CultureInfo.InvariantCulture), Height.ToString(CultureInfo.InvariantCulture), ref ReturnCode, roundFirst, bizSegment, IsMessageNeedToTranslate);
		}

		public string LookupDimAttr(string Code,
									string Group,
									float Width,
									float Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst)
		{
			// Defaults the business segment to empty.
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, string.Empty);
		}


		public string LookupDimAttr(string Code,
									string Group,
									float Width,
									float Height,
									ref PricingReturnCodes ReturnCode)
		{
			// Defaults the rounding order to NeitherRoundFirst.
			return LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, RoundFirst.NeitherRoundFirst);
		}

		public string LookupLimitationDimAttr(string TableName, string GroupID, float Width, float Height,
			PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{
			// Forwards with translation turned off.
			return LookupLimitationDimAttr(TableName, GroupID, Width, Height, ReturnCode, roundFirst, false);
		}

		/// <summary>
		/// Looks up a limitation text for TableName and GroupID with the business segment "0" and
		/// limitation checking on. It returns display text only when the lookup reports that a
		/// limitation was reached; otherwise it returns an empty string. Bracketed markers are
		/// stripped for display and, after translation, are used to put the numbers back.
		/// </summary>
		public string LookupLimitationDimAttr(string TableName, string GroupID, float Width, float Height,
			PricingReturnCodes ReturnCode, RoundFirst roundFirst, bool IsMessageNeedToTranslate)
		{
			// Check for weird W/H sent in
			if (float.IsNaN(Width) || float.IsNaN(Height) ||
				float.IsInfinity(Width) || float.IsInfinity(Height))
			{
				return string.Empty;
			}
			bool LimitationReachedFlag = false;
			string LimitationMessage = string.Empty;
			string FormulaValue = string.Empty;
			StringBuilder sbDisplay = new StringBuilder();
			// ReturnCode is taken by value and copied, so the caller's value never changes.
			PricingReturnCodes ReturnCodeSent = ReturnCode;
			FormulaValue = LookupDimAttr(TableName, GroupID, Width.ToString(CultureInfo.InvariantCulture),
				Height.ToString(CultureInfo.InvariantCulture), ref ReturnCodeSent, roundFirst, "0", true, ref LimitationReachedFlag);

			if (FormulaValue.Length > 0)
			{
				char[] chars = FormulaValue.ToCharArray();
				//if variable found
				bool blnFoundBracket = false;
				// Drops each bracket and everything inside it, keeping the text outside. For
				// example, "A [x]5[x] B" displays as "A 5 B".
				foreach (char c in chars)
				{
					if (c == '[')
						blnFoundBracket = true;
					else if (c == ']')
						blnFoundBracket = false;
					else if(blnFoundBracket == false)
						sbDisplay.Append(c);
				}
				if (LimitationReachedFlag == true)
				{
					// The single '&' evaluates both operands; both are plain booleans, so the
					// result is the same as with '&&'.
					if (!string.IsNullOrEmpty(sbDisplay.ToString()) & IsMessageNeedToTranslate)
					{
						//No valid formula found.
						if (FormulaValue.IndexOf("No valid") > -1)
						{
							// The "No valid" message is translated whole under the negated group
							// id, for example "12" becomes "-12". A GroupID that is not numeric
							// throws here.
							return DataAccessStatic.Translate(FormulaValue, TranslationTables.FormulaGroupLimitationFoundValue,
								(-int.Parse(GroupID)).ToString(), "AttrValue", m_bEnableTranslator, m_oTranslator);
						}
						else
						{
							string strValue = DataAccessStatic.Translate(sbDisplay.ToString(),
								TranslationTables.FormulaGroupLimitationFoundValue, GroupID, "AttrValue", m_bEnableTranslator, m_oTranslator);

							// Numbers are substituted only when the translator actually changed
							// the text.
							if (strValue != sbDisplay.ToString())
							{
								// Captures each name between '[' and ']'. A marker pair such as
								// [x]...[x] yields the name twice in a row.
								MatchCollection varNames =
									Regex.Matches(FormulaValue, @"(?<=\[)[^]]*(?=\])");

								string varOLD = string.Empty;
								foreach (Match v in varNames)
								{
									// Skipping a name equal to the previous one skips the closing
									// marker of each pair.
									if (varOLD != v.Value)
									{
										varOLD = v.Value;
										string varFormat = "[" + v.Value + "]";
										// The value sits between the first marker and the next
										// copy of it. In "A [x]5[x] B" that is "5", which replaces
										// every "[x]" in the translated text.
										int varStart = FormulaValue.IndexOf(varFormat, 0) + varFormat.Length;
										int varEnd = FormulaValue.IndexOf(varFormat, varStart);
										float varValue = float.Parse(FormulaValue.Substring(varStart, varEnd - varStart),
											CultureInfo.InvariantCulture);
										// The value is parsed invariantly but written back in the
										// current culture.
										strValue = strValue.Replace(varFormat, varValue.ToString());
									}
								}
								return strValue;
							}
						}
					}
					return sbDisplay.ToString();
				}
			}
			// LimitationMessage is never assigned, so this path always returns an empty string.
			return LimitationMessage;
		}

		#region new 8.0 methods

		/// <summary>
		/// Runs one TOP 1 price query for a single rounding rule. It returns null on a miss and
		/// sets ReturnCode to that rule on a hit. ByHeight switches the ordering to height-first.
		/// </summary>
		private float? LookupPricingDimSingle<T>(SqlConnection pplusConn, string PriceCode, string PriceGroup, T Width, 
			T Height, PricingReturnCodes RoundType, int priceBook, string bizSegment, 
			bool ByHeight, ref PricingReturnCodes ReturnCode)
		{
			using (SqlCommand cmd = new SqlCommand())
			{
				string sql = "SELECT TOP 1 price FROM dimpricing ";
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
				{
					sql += "LEFT OUTER JOIN productgroups pg ON pg.id = ProdGroupID ";
				}
				sql += "WHERE pricecode = @PriceCode AND groupid = @GroupID ";
				string woperator, hoperator;
				DataAccessStatic.GetRoundTypeOperators(RoundType, out woperator, out hoperator);

				sql += "AND width " + woperator + " @Width AND height " + hoperator + " @Height ";
				cmd.Parameters.Add("@PriceCode", m_eCurrentSchemaVersion >= DBSchemaVersions.Translations ? SqlDbType.NVarChar : SqlDbType.VarChar);
				cmd.Parameters.Add("@GroupID", SqlDbType.Int);
				cmd.Parameters.Add("@Width", SqlDbType.Float);
				cmd.Parameters.Add("@Height", SqlDbType.Float);
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PriceBooks)
				{
					sql += "AND (PriceBook IS NULL OR PriceBook = 0 OR PriceBook = @PriceBook) ";
					// Rows with no price book or price book 0 match every price book.
					cmd.Parameters.AddWithValue("@PriceBook", priceBook);
				}
				string orderBy = string.Empty;
				// Exact matches get no dimension ordering. Under older schemas they get no ORDER
				// BY at all, so TOP 1 picks any matching row.
				if (RoundType != PricingReturnCodes.DimAreaExactMatch)
				{
					orderBy = ByHeight ? "Height,Width" : "Width,Height";
				}
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
				{
					sql += " and (BizSegment = @BizSegment or BizSegment = '' or BizSegment is null)";
					cmd.Parameters.AddWithValue("@BizSegment", bizSegment ?? string.Empty);
					sql += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) and (pg.StartQuoteDate <= @EffectiveDate or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= @EffectiveDate or pg.StopQuoteDate is null) ";
					if (!string.IsNullOrEmpty(orderBy))
						orderBy += ",";
					orderBy += "pg.StartQuoteDate DESC, EffectiveDate DESC";
					cmd.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
				}
				else if (m_eCurrentSchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
				{
					sql += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) ";
					if (!string.IsNullOrEmpty(orderBy))
						orderBy += ",";
					orderBy += "EffectiveDate DESC";
					cmd.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
				}
				if (!string.IsNullOrEmpty(orderBy))
				{
					sql += " ORDER BY " + orderBy;
				}
				cmd.Connection = pplusConn;
				cmd.CommandText = sql;
				cmd.CommandType = CommandType.Text;

				// A blank or whitespace PriceCode is sent as DBNull; a null PriceCode throws
				// NullReferenceException at Trim.
				if (PriceCode.Trim().Length == 0)
				{
					cmd.Parameters["@PriceCode"].Value = DBNull.Value;
				}
				else
				{
					cmd.Parameters["@PriceCode"].Value = SafeString(PriceCode);
				}
				// PriceGroup must hold an integer for this Int parameter.
				cmd.Parameters["@GroupID"].Value = PriceGroup;
				cmd.Parameters["@Width"].Value = Width;
				cmd.Parameters["@Height"].Value = Height;

				float? returnValue = null;
				using (SqlDataReader dr = cmd.ExecuteReader())
				{
					if (dr.Read())
					{
						// The double price is narrowed to float.
						returnValue = (float)dr.GetDouble(0);
						ReturnCode = RoundType;
					}
				}
				return returnValue;
			}
		}

		/// <summary>
		/// Price counterpart of LookupDimAttrBestFitMatch, adding the price-book filter but without
		/// caching. A hit always reports AttrDimClosest2.
		/// </summary>
		private float? LookupPricingDimBestFitMatch<T, U>(SqlConnection pplusConn, string PriceCode, string PriceGroup,
			T Width, T Height, U TotalDimensions, int priceBook, string bizSegment, ref PricingReturnCodes ReturnCode)
		{
			using (SqlCommand cmd = new SqlCommand())
			{
				string sql = "select top 1 price ";
				sql += "from dimpricing ";
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
				{
					sql += "left outer join productgroups pg on pg.id = ProdGroupID ";
				}
				sql += "where pricecode = @PriceCode and groupid = @GroupID ";
				sql += "and width >= @Width and height >= @Height ";
				sql += "and TotalWidthAndHeight >= @TotalWidthAndHeight ";
				cmd.Parameters.Add("@PriceCode", m_eCurrentSchemaVersion >= DBSchemaVersions.Translations ? SqlDbType.NVarChar : SqlDbType.VarChar);
				cmd.Parameters.Add("@GroupID", SqlDbType.Int);
				cmd.Parameters.Add("@Width", SqlDbType.Float);
				cmd.Parameters.Add("@Height", SqlDbType.Float);
				cmd.Parameters.Add("@TotalWidthAndHeight", SqlDbType.Float);
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PriceBooks)
				{
					sql += "AND (PriceBook IS NULL OR PriceBook = 0 OR PriceBook = @PriceBook) ";
					cmd.Parameters.AddWithValue("@PriceBook", priceBook);
				}
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.PGandBSPricing)
				{
					sql += " and (BizSegment = @BizSegment or BizSegment = '' or BizSegment is null)";
					cmd.Parameters.AddWithValue("@BizSegment", bizSegment ?? string.Empty);
					sql += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) and (pg.StartQuoteDate <= @EffectiveDate or pg.StartQuoteDate is null) and (pg.StopQuoteDate >= @EffectiveDate or pg.StopQuoteDate is null) ";
					sql += " order by TotalWidthAndHeight ASC, pg.StartQuoteDate DESC, EffectiveDate DESC";
					cmd.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
				}
				else if (m_eCurrentSchemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
				{
					sql += " and (EffectiveDate <= @EffectiveDate or EffectiveDate is null) ";
					sql += " order by TotalWidthAndHeight ASC, EffectiveDate DESC";
					cmd.Parameters.Add(new SqlParameter("@EffectiveDate", EffectiveOrCurrentDate));
				}
				else
				{
					// The WHERE text already ends with a space, so no leading space is needed
					// here.
					sql += "order by TotalWidthAndHeight ASC";
				}
				cmd.CommandText = sql;
				cmd.Connection = pplusConn;
				cmd.CommandType = CommandType.Text;

				if (PriceCode.Trim().Length == 0)
				{
					cmd.Parameters["@PriceCode"].Value = DBNull.Value;
				}
				else
				{
					cmd.Parameters["@PriceCode"].Value = SafeString(PriceCode);
				}
				cmd.Parameters["@GroupID"].Value = PriceGroup;
				cmd.Parameters["@Width"].Value = Width;
				cmd.Parameters["@Height"].Value = Height;
				// The total is passed in by the caller, for example Width + Height.
				cmd.Parameters["@TotalWidthAndHeight"].Value = TotalDimensions;
				
				float? returnValue = null;
				using (SqlDataReader dr = cmd.ExecuteReader())
				{
					if (dr.Read())
					{
						returnValue = (float)dr.GetDouble(0);
						ReturnCode = PricingReturnCodes.AttrDimClosest2;
					}
				}
				return returnValue;
			}
		}

		/// <summary>
		/// Tries each rounding rule in the order from DetermineRoundingOrderOfPrecedence and stops
		/// at the first price found. It holds m_sLocker while doing so.
		/// </summary>
		public float LookupPricingDim(string PriceCode,
									string PriceGroup,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									int priceBook,
									string bizSegment)
		{
			lock (m_sLocker)
			{
				float? returnValue = null;
				ReturnCode = PricingReturnCodes.ErrorAlreadyReported;
				bool bFixedPriority;
				PricingReturnCodes[] pPrecedence;
				DataAccessStatic.DetermineRoundingOrderOfPrecedence(roundFirst, out pPrecedence, out bFixedPriority);
				using (SqlConnection pplusConn = GetSQLConnection())
				{
					foreach (PricingReturnCodes RoundType in pPrecedence)
					{
						returnValue = LookupPricingDimSingle(pplusConn, PriceCode, PriceGroup, Width, Height,
							RoundType, priceBook, bizSegment, bFixedPriority, ref ReturnCode);
						if (returnValue.HasValue)
						{
							break;
						}
					}
				}
				// 999999f when no rule found a price.
				return returnValue.HasValue ? returnValue.Value : 999999f;
			}
		}

		public float LookupPricingDim(string PriceCode,
									string PriceGroup,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst,
									int priceBook)
		{
			// Defaults the business segment to empty.
			return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, string.Empty);
		}

		public float LookupPricingDim(string PriceCode,
									string PriceGroup,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									RoundFirst roundFirst)
		{
			// Defaults the price book to 0.
			return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public float LookupPricingDim(string PriceCode,
									string PriceGroup,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									int priceBook,
									string bizSegment)
		{
			// Defaults the rounding order to NeitherRoundFirst.
			return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.NeitherRoundFirst, priceBook, bizSegment);
		}

		public float LookupPricingDim(string PriceCode,
									string PriceGroup,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode,
									int priceBook)
		{
			// Defaults the rounding order to NeitherRoundFirst.
			return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.NeitherRoundFirst, priceBook);
		}

		public float LookupPricingDim(string PriceCode,
									string PriceGroup,
									string Width,
									string Height,
									ref PricingReturnCodes ReturnCode)
		{
			// Defaults the rounding order to NeitherRoundFirst and the price book to 0.
			return LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, RoundFirst.NeitherRoundFirst, 0);
		}

		#endregion
	}
}
