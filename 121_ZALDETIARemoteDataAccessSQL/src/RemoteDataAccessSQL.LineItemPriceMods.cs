/*
 * Loads and saves per-line pricing data for quotes in SQL Server: cost modifiers, price modifiers,
 * customer price modifiers and applied promotions. It also looks up line item master hash codes
 * and saves a line item master. Quote-wide loaders run one joined query for the whole quote,
 * buffer each row as a (LineItemID, value) pair, and only after the reader closes attach the
 * values to line objects found in a caller-supplied mapping. Per-line loaders query a single line
 * on the caller's open connection. Row readers turn each row into a clsNameValueVisible or
 * AppliedPromotion. Promotion writes delete and then re-add rows through stored procedures inside
 * the caller's transaction, while the public methods run their work through
 * m_oRetry.ExecuteWithRetry, which supplies the connection and, where asked, the transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns the cost modifiers of one line, in ModOrder order, using the caller's already
        /// open connection. A line with no rows yields an empty list, not null. The rows are read
        /// by column name in ReadLineItemCostMod, so the column order produced by
        /// LINE_ITEM_COST_MODS_COLUMNS does not matter here.
        /// </summary>
        private clsNameValueVisibleList LoadLineItemCostMods(Guid LineItemID, SqlConnection pplusConn)
        {
            var varMods = new clsNameValueVisibleList();
            using (var varCmd = pplusConn.CreateCommand())
            {
                varCmd.CommandTimeout = CommandTimeOut;
                varCmd.Parameters.AddWithValue("@LineItemID", LineItemID);
                // The column list is formatted with an empty prefix because this query reads a
                // single table with no alias, so unqualified column names are unambiguous.
                varCmd.CommandText = "SELECT " + string.Format(LINE_ITEM_COST_MODS_COLUMNS, string.Empty) + " FROM LineItemCostMods WHERE LineItemID = @LineItemID ORDER BY ModOrder";
                using (var varDreader = varCmd.ExecuteReader())
                {
                    while (varDreader.Read())
                    {
                        varMods.Add(ReadLineItemCostMod(varDreader));
                    }
                }
            }
            return varMods;
        }

        /// <summary>
        /// Maps one LineItemCostMods row by column name. ModName, ModValue and ModVisible are read
        /// with no DBNull check, so those columns must hold values. Custom and override fall back
        /// to false when null. The remaining optional columns are left at the object's defaults
        /// when null.
        /// </summary>
        private clsNameValueVisible ReadLineItemCostMod(SqlDataReader myReader)
        {
            var oNV = new clsNameValueVisible();
            oNV.Name = (string)myReader["ModName"];
            // The unboxing cast requires ModValue to arrive as a SQL decimal. The value is then
            // kept as text, so 12.50 becomes "12.50"; decimal keeps its scale, and
            // Convert.ToString uses the current culture's separator.
            oNV.Value = Convert.ToString((decimal)myReader["ModValue"]);
            oNV.Visible = Convert.ToBoolean(myReader["ModVisible"]);

            // A null Custom is set to false explicitly rather than left alone, so the flag always
            // reflects this row.
            if (myReader["Custom"] != DBNull.Value)
            {
                oNV.Custom = Convert.ToBoolean(myReader["Custom"]);
            }
            else
            {
                oNV.Custom = false;
            }

            if (myReader["override"] != DBNull.Value)
            {
                oNV.Override = Convert.ToBoolean(myReader["override"]);
            }
            else
            {
                oNV.Override = false;
            }

            // ModItemNumber, ModQuantity, ModOverrideType and SequenceID are only assigned when
            // present, so a null column leaves whatever the new object already holds.
            if (myReader["ModItemNumber"] != DBNull.Value)
            {
                oNV.ModItemNumber = (String)myReader["ModItemNumber"];
            }

            if (myReader["ModQuantity"] != DBNull.Value)
            {
                oNV.ModQuantity = Convert.ToSingle(myReader["ModQuantity"]);
            }

            if (myReader["ModOverrideType"] != DBNull.Value)
            {
                // The stored integer is cast straight to the enum with no range check; a number
                // the enum does not define still produces a value, just one with no named member.
                oNV.ModOverrideType = (PriceModOverrideType)Convert.ToInt32(myReader["ModOverrideType"]);
            }

            if (myReader["SequenceID"] != DBNull.Value)
            {
                // This is an unboxing cast, so SequenceID must be a SQL int; a bigint column would
                // fail here.
                oNV.SequenceID = (Int32)myReader["SequenceID"];
            }

            return oNV;
        }

        /// <summary>
        /// Loads either price modifiers or customer price modifiers for every line of a quote in
        /// one query. ForCustomerPriceMods picks both the source table and the deferred-conversion
        /// flag that decides the join key. All rows are buffered first and attached afterwards, so
        /// the reader is closed before any line object is touched. Within one line, modifiers keep
        /// the ModOrder order of the result set.
        /// </summary>
        private void LoadQuoteLineItemPriceMods(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping, bool ForCustomerPriceMods)
        {
            var deferredConversion = ForCustomerPriceMods ? DeferredConversion.LineItemCustomerPriceMods : DeferredConversion.LineItemPriceMods;
            var queryString = ForCustomerPriceMods ? "LineItemCustomerPriceMods" : "LineItemPriceMods";
            // Once the matching deferred conversion has completed, lines are joined on the integer
            // LineItemIDInt; until then the join uses the Guid LineItemID column.
            var useInt = HasDeferredConversionCompleted(deferredConversion);
            List<Tuple<Guid, clsNameValueVisible>> loadedMods = null;


            loadedMods = new List<Tuple<Guid, clsNameValueVisible>>();
            using (var varCmd = conn.CreateCommand())
            {
                // Columns are prefixed with the LIPM alias because the query joins LineItems and
                // LineItemMaster, which could otherwise make shared column names ambiguous.
                var selectColumns = string.Format(LINE_ITEM_PRICE_MODS_COLUMNS, "LIPM.");
                var joinClause = useInt ? "LI.LineItemIDInt = LIPM.LineItemIDInt" : "LI.LineItemID = LIPM.LineItemID";

                // LI.LineItemID is appended after the formatted mod columns, so
                // ReadLineItemPriceMod's positional reads starting at ordinal 0 still land on the
                // mod columns. The extra column is then read by name. The quote filter goes
                // through LineItemMaster because lines reach their quote only via their master.
                varCmd.CommandText = $"SELECT {selectColumns},LI.LineItemID FROM {queryString} LIPM INNER JOIN LineItems LI ON {joinClause} INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID ORDER BY LIPM.ModOrder";
                varCmd.CommandTimeout = CommandTimeOut;
                varCmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (var varDreader = varCmd.ExecuteReader())
                {
                    while (varDreader.Read())
                    {
                        var lineItemID = (Guid)varDreader["LineItemID"];
                        loadedMods.Add(new Tuple<Guid, clsNameValueVisible>(lineItemID, ReadLineItemPriceMod(varDreader)));
                    }
                }
            }

            // Buffered rows are attached in read order, so each line's list grows in ModOrder
            // sequence, appended to whatever the list already holds.
            foreach (var data in loadedMods)
            {
                // A row whose line is not in childLineMapping is silently dropped rather than
                // raising an error.
                if (childLineMapping.TryGetValue(data.Item1, out LineItemMetaData lineItem))
                {
                    var realLine = lineItem.LineItemObject;
                    if (ForCustomerPriceMods)
                        realLine.PricingModifiersCustomer.Add(data.Item2);
                    else
                        realLine.PricingModifiers.Add(data.Item2);
                }
            }
        }

        private clsNameValueVisibleList LoadLineItemPriceMods(Guid LineItemID, SqlConnection pplusConn, long? LineItemIDInt)
        {
            var varPMods = new clsNameValueVisibleList();
            SqlDataReader varDreader = null;
            using (var varCmd = new SqlCommand())
            {
                varCmd.Connection = pplusConn;
                varCmd.CommandType = CommandType.Text;
                varCmd.CommandText = "SELECT " + string.Format(LINE_ITEM_PRICE_MODS_COLUMNS, string.Empty) + " FROM LineItemPriceMods WHERE ";
                if (LineItemIDInt.HasValue)
                {
                    varCmd.CommandText += "LineItemIDInt = @Line ORDER BY ModOrder";
                    varCmd.Parameters.AddWithValue("@Line", LineItemIDInt);
                }
                else
                {
                    varCmd.CommandText += "LineItemID = @Line ORDER BY ModOrder";
                    // The Guid parameter is typed explicitly as UniqueIdentifier instead of being
                    // inferred by AddWithValue.
                    varCmd.Parameters.Add("@Line", SqlDbType.UniqueIdentifier).Value = LineItemID;
                }
                varCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                using (varDreader = varCmd.ExecuteReader())
                {
                    while (varDreader.Read())
                    {
                        varPMods.Add(ReadLineItemPriceMod(varDreader));
                    }
                }
            }
            return varPMods;
        }

        /// <summary>
        /// Reads a price-mod row by ordinal, so it depends on LINE_ITEM_PRICE_MODS_COLUMNS listing
        /// exactly this order at ordinals 0 to 10: name, value, visible, custom, override, original
        /// value, item number, quantity, override type, sequence and grouper. Any extra selected
        /// column, such as the LineItemID added by the quote-wide loader, must come after these.
        /// parameterOrder is incremented after every read, so reordering or removing a read shifts
        /// every later field.
        /// </summary>
        private clsNameValueVisible ReadLineItemPriceMod(SqlDataReader oReader)
        {
            var oNV = new clsNameValueVisible();
            int parameterOrder = 0;
            oNV.Name = oReader[parameterOrder++].ToString();
            oNV.Value = Convert.ToString((decimal)oReader[parameterOrder++]);
            oNV.Visible = Convert.ToBoolean(oReader[parameterOrder++]);

            object custom = oReader[parameterOrder++];

            if (custom != DBNull.Value)
                oNV.Custom = Convert.ToBoolean(custom);
            else
                oNV.Custom = false;

            var over = oReader[parameterOrder++];

            if (over != DBNull.Value)
                oNV.Override = Convert.ToBoolean(over);
            else
                oNV.Override = false;

            var originalValue = oReader[parameterOrder++];

            // Unlike the other optional fields, a null original value is not left at its default
            // but becomes the string "0".
            oNV.OriginalValue = originalValue == DBNull.Value ? "0" : Convert.ToString(originalValue);

            //Overrides for each PriceMod
            object modItemNumber = oReader[parameterOrder++];

            if (modItemNumber != DBNull.Value)
                oNV.ModItemNumber = modItemNumber.ToString();

            object modQuantity = oReader[parameterOrder++];

            if (modQuantity != DBNull.Value)
                oNV.ModQuantity = Convert.ToSingle(modQuantity);

            object modOverrideType = oReader[parameterOrder++];

            if (modOverrideType != DBNull.Value)
                oNV.ModOverrideType = (PriceModOverrideType)Convert.ToInt32(modOverrideType);

            object sequenceID = oReader[parameterOrder++];

            // SequenceID is unboxed, so the column at this ordinal must be a SQL int.
            if (sequenceID != DBNull.Value)
                oNV.SequenceID = (int)sequenceID;

            object grouper = oReader[parameterOrder++];

            if (grouper != DBNull.Value)
                oNV.Grouper = grouper.ToString();

            return oNV;
        }

        /// <summary>
        /// Same lookup as LoadLineItemPriceMods but against LineItemCustomerPriceMods. It reuses
        /// ReadLineItemPriceMod because both tables are selected through the same
        /// LINE_ITEM_PRICE_MODS_COLUMNS list. The integer key again takes precedence over the Guid.
        /// </summary>
        private clsNameValueVisibleList LoadLineItemCustomerPriceMods(Guid LineItemID, SqlConnection pplusConn, long? LineItemIDInt)
        {
            SqlDataReader varDreader = null;
            SqlCommand varCmd = new SqlCommand();
            varCmd.Connection = pplusConn;
            varCmd.CommandType = CommandType.Text;
            varCmd.CommandText = "SELECT " + string.Format(LINE_ITEM_PRICE_MODS_COLUMNS, string.Empty) + " FROM LineItemCustomerPriceMods WHERE ";
            varCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
            if (LineItemIDInt.HasValue)
            {
                varCmd.CommandText += "LineItemIDInt = @Line ORDER BY ModOrder";
                varCmd.Parameters.AddWithValue("@Line", LineItemIDInt);
            }
            else
            {
                varCmd.CommandText += "LineItemID = @Line ORDER BY ModOrder";
                varCmd.Parameters.Add("@Line", SqlDbType.UniqueIdentifier).Value = LineItemID;
            }
            var varCPMods = new clsNameValueVisibleList();
            try
            {
                varDreader = varCmd.ExecuteReader();
                while (varDreader.Read())
                {
                    varCPMods.Add(ReadLineItemPriceMod(varDreader));
                }
            }
            finally
            {
                // The reader is disposed in finally so an exception thrown while reading rows
                // still releases it before the exception leaves the method.
                if (varDreader != null)
                    varDreader.Dispose();
            }
            return varCPMods;
        }

        /// <summary>
        /// Loads applied promotions for every line of a quote, buffering (LineItemID, promotion)
        /// pairs and attaching them after the reader closes. Unlike the price-mod loader, the join
        /// always uses LineItemIDInt with no Guid fallback. The query sets no ORDER BY, so the
        /// order of promotions on a line is whatever the server returns.
        /// </summary>
        private void LoadQuoteLineItemPromotions(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            var lineItemPromotions = new List<Tuple<Guid, AppliedPromotion>>();
            using (var varCmd = conn.CreateCommand())
            {
                var selectColumns = string.Format(LINE_ITEM_PROMOTIONS_COLUMNS, "LIP.");

                varCmd.CommandText = $"SELECT {selectColumns},LI.LineItemID FROM LineItemPromotions LIP INNER JOIN LineItems LI ON LI.LineItemIDInt = LIP.LineItemIDInt INNER JOIN LineItemMaster LIM ON LI.LineItemMasterID = LIM.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                varCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                varCmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (var varDreader = varCmd.ExecuteReader())
                {
                    while (varDreader.Read())
                    {
                        var lineItemId = (Guid)varDreader["LineItemID"];
                        lineItemPromotions.Add(new Tuple<Guid, AppliedPromotion>(lineItemId, ReadLineItemPromotion(varDreader)));
                    }
                }
            }

            foreach (var data in lineItemPromotions)
            {
                // Promotions for lines missing from childLineMapping are skipped, and matches are
                // appended to any promotions the line already has.
                if (childLineMapping.TryGetValue(data.Item1, out LineItemMetaData lineItem))
                    lineItem.LineItemObject.AppliedPromotions.Add(data.Item2);
            }
        }

        /// <summary>
        /// Appends the promotions of one line to oLI.AppliedPromotions without clearing it first.
        /// The integer key is required; a null lineItemIDInt throws NullReferenceException with the
        /// message below instead of querying.
        /// </summary>
        private void LoadLineItemPromotions(clsLineItem oLI, SqlConnection pplusConn, long? lineItemIDInt)
        {
            if (lineItemIDInt != null)
            {
                using (var varCmd = pplusConn.CreateCommand())
                {
                    var selectColumns = string.Format(LINE_ITEM_PROMOTIONS_COLUMNS, string.Empty);

                    varCmd.CommandText = $"SELECT {selectColumns} FROM LineItemPromotions WHERE LineItemIDInt = @LineItemIDInt";
                    varCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    varCmd.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                    using (var varDreader = varCmd.ExecuteReader())
                    {
                        while (varDreader.Read())
                        {
                            oLI.AppliedPromotions.Add(ReadLineItemPromotion(varDreader));
                        }
                    }
                }
            }
            else
                throw new NullReferenceException("Line item promotions require that the LineItems table be updated to use LineItemIDInt values.");
        }

        /// <summary>
        /// Reads by column name, so the extra LineItemID column in the quote-wide query does not
        /// disturb it. PromotionID must be non-null, while null unit counts leave the object's
        /// defaults.
        /// </summary>
        private AppliedPromotion ReadLineItemPromotion(SqlDataReader reader)
        {
            var oAP = new AppliedPromotion();
            oAP.PromotionID = (Convert.ToInt32(reader["PromotionID"]));

            if (reader["QualifyingUnitCount"] != DBNull.Value) oAP.QualifyingUnitCount = Convert.ToInt32(reader["QualifyingUnitCount"]);
            if (reader["AppliedUnitCount"] != DBNull.Value) oAP.AppliedUnitCount = Convert.ToInt32(reader["AppliedUnitCount"]);

            return oAP;
        }

        private void UpdateLineItemPromotions(clsLineItem oLI, SqlConnection pplusConn, long? lineItemIDInt, SqlTransaction trans)
        {
            // Existing rows are deleted first and then reinserted inside the same transaction, so
            // a failed insert rolls back the delete as well. A line with no promotions is left
            // with none stored.
            DeleteLineItemPromotions(lineItemIDInt, pplusConn, trans);

            // With no promotions the method ends right after the delete, so a null lineItemIDInt
            // only throws when there are promotions to write; for that case the delete itself also
            // did nothing.
            if (oLI.AppliedPromotions.Count > 0)
            {
                if (lineItemIDInt != null)
                {
                    // One command is built once with typed Int parameters, and only their values
                    // are reset per promotion. Three promotions therefore mean three
                    // ExecuteNonQuery calls on the same command inside the caller's transaction.
                    using (SqlCommand oCmd = new SqlCommand("dbo.AddLineItemPromotion", pplusConn, trans))
                    {
                        oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                        oCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;

                        oCmd.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                        oCmd.Parameters.Add("@PromotionID", SqlDbType.Int);
                        oCmd.Parameters.Add("@QualifyingUnitCount", SqlDbType.Int);
                        oCmd.Parameters.Add("@AppliedUnitCount", SqlDbType.Int);

                        foreach (AppliedPromotion oPn in oLI.AppliedPromotions)
                        {
                            oCmd.Parameters["@PromotionID"].Value = oPn.PromotionID;
                            oCmd.Parameters["@QualifyingUnitCount"].Value = oPn.QualifyingUnitCount;
                            oCmd.Parameters["@AppliedUnitCount"].Value = oPn.AppliedUnitCount;

                            oCmd.ExecuteNonQuery();
                        }
                    }
                }
                else
                    throw new NullReferenceException("Line item promotions require that the LineItems table be updated to use LineItemIDInt values.");
            }
        }

        /// <summary>
        /// Writes the line's EDI string through dbo.SaveLineItemEDIString, passing the quote's
        /// last-modified time with it. A null line or an empty EDIString causes no call at all, so
        /// this method never blanks a previously stored string.
        /// </summary>
        private void UpdateLineItemCustomerIntegrationData(clsLineItem LineItem, SqlConnection PPlusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            //Save EDI String
            if (LineItem != null && !string.IsNullOrEmpty(LineItem.EDIString))
            {
                using (SqlCommand oEDICmd = new SqlCommand("dbo.SaveLineItemEDIString", PPlusConn, trans))
                {
                    oEDICmd.CommandType = System.Data.CommandType.StoredProcedure;
                    oEDICmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    oEDICmd.Parameters.AddWithValue("@LineItemID", LineItem.LineItemID);
                    oEDICmd.Parameters.AddWithValue("@EDIString", LineItem.EDIString);
                    oEDICmd.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
                    oEDICmd.ExecuteNonQuery();
                }
            }

        }

        /// <summary>
        /// Removes all promotion rows for one line inside the caller's transaction. A null
        /// lineItemIDInt makes this a no-op rather than an error.
        /// </summary>
        private void DeleteLineItemPromotions(long? lineItemIDInt, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (lineItemIDInt != null)
            {
                using (SqlCommand oCmd = new SqlCommand("dbo.DeleteLineItemPromotions", pplusConn, trans))
                {
                    oCmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    oCmd.CommandType = CommandType.StoredProcedure;

                    oCmd.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                    oCmd.ExecuteNonQuery();
                }
            }
        }


        /// <summary>
        /// Returns HashCodes for every Line Item Master in a given Quote.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        public override WeltaRia.WebCommon.LineItemMasterHashCodeList GetHashCodesForLineItemMasters(Guid QuoteID)
        {
            // Returns one entry per line item master of the quote, or an empty list if there are
            // none. The list is created inside the lambda, so each invocation by ExecuteWithRetry
            // builds its own list from scratch.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                WeltaRia.WebCommon.LineItemMasterHashCodeList LIMHashCodeList = new WeltaRia.WebCommon.LineItemMasterHashCodeList();
                using (SqlCommand myCommand = new SqlCommand("select LineItemMasterID, HashCode, HashCodeNoLineItemNumbers, HashCodeLineItemNumbers from lineitemmaster where quoteid = @QuoteID", conn))
                {
                    SqlParameter quoteIDParam = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    quoteIDParam.Value = QuoteID;
                    myCommand.Parameters.Add(quoteIDParam);
                    using (SqlDataReader myReader = myCommand.ExecuteReader())
                    {
                        while (myReader.Read())
                        {
                            WeltaRia.WebCommon.LineItemMasterHashCode lineItemMasterHashCode = new WeltaRia.WebCommon.LineItemMasterHashCode();
                            // Values are read by ordinal matching the select list.
                            // LineItemMasterID must be non-null because GetGuid is called without
                            // a check, while the three hash columns are left unset when null.
                            lineItemMasterHashCode.LineItemMasterID = myReader.GetGuid(0);
                            if (!myReader.IsDBNull(1))
                            {
                                lineItemMasterHashCode.HashCode = myReader.GetString(1);
                            }
                            if (!myReader.IsDBNull(2))
                            {
                                lineItemMasterHashCode.HashCodeNoLineItemNumbers = myReader.GetString(2);
                            }
                            if (!myReader.IsDBNull(3))
                            {
                                // The HashCodeLineItemNumbers column at ordinal 3 is stored in the
                                // HashCodeLineNumbers property.
                                lineItemMasterHashCode.HashCodeLineNumbers = myReader.GetString(3);
                            }
                            LIMHashCodeList.Add(lineItemMasterHashCode);
                        }
                    }
                }

                return LIMHashCodeList;
            });
        }

        /// <summary>
        /// Returns the hash codes of the given line item master data that the server already holds.
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public override LineItemMasterHashCodeReturnDataList CheckLineItemMasterUnitHashCodes(LineItemMasterHashCodeData data)
        {
            // Builds a list containing only the hash codes the server already holds, each reported
            // by its ID with ServerHasData = true; hashes the server lacks are simply absent. The
            // checks run in a fixed order: unit configuration, unit drawing, top-level additional
            // drawings, then each line's drawing and additional drawings. An ID found in more than
            // one place gets one entry per match.
            LineItemMasterHashCodeReturnDataList oData = new LineItemMasterHashCodeReturnDataList();
            if (data.UnitConfigurationHash.HashCode != null && data.UnitConfigurationHash.HashCode.Length > 0)
            {
                // The configuration hash is checked with UnitHashExists, passing true as its third
                // argument, while every drawing hash below goes through UnitDrawingHashExists.
                if (UnitHashExists(data.UnitConfigurationHash.HashCode, data.UnitConfigurationHash.CheckDigit, true))
                {
                    LineItemMasterHashCodeReturnData hashcodereturndata = new LineItemMasterHashCodeReturnData();
                    hashcodereturndata.ID = data.UnitConfigurationHash.ID;
                    hashcodereturndata.ServerHasData = true;
                    oData.Add(hashcodereturndata);
                }
            }
            // Null or empty hash codes are skipped before any lookup is made.
            if (data.UnitDrawingHash.HashCode != null && data.UnitDrawingHash.HashCode.Length > 0)
            {
                if (UnitDrawingHashExists(data.UnitDrawingHash.HashCode, data.UnitDrawingHash.CheckDigit))
                {
                    LineItemMasterHashCodeReturnData hashcodereturndata = new LineItemMasterHashCodeReturnData();
                    hashcodereturndata.ID = data.UnitDrawingHash.ID;
                    hashcodereturndata.ServerHasData = true;
                    oData.Add(hashcodereturndata);
                }
            }

            // The top-level additional drawings are passed to the lookup without the null-or-empty
            // check applied to the other hashes.
            foreach (FENMEROHashCode additionalDrawingHash in data.AdditionalDrawings)
            {
                if (UnitDrawingHashExists(additionalDrawingHash.HashCode, additionalDrawingHash.CheckDigit))
                {
                    LineItemMasterHashCodeReturnData hashcodereturndata = new LineItemMasterHashCodeReturnData();
                    hashcodereturndata.ID = additionalDrawingHash.ID;
                    hashcodereturndata.ServerHasData = true;
                    oData.Add(hashcodereturndata);
                }
            }

            foreach (LineItemHashCodeData lineItemHashCodeData in data.LineItems)
            {
                if (lineItemHashCodeData.UnitDrawingHash.HashCode != null && lineItemHashCodeData.UnitDrawingHash.HashCode.Length > 0)
                {
                    if (UnitDrawingHashExists(lineItemHashCodeData.UnitDrawingHash.HashCode, lineItemHashCodeData.UnitDrawingHash.CheckDigit))
                    {
                        LineItemMasterHashCodeReturnData hashcodereturndata = new LineItemMasterHashCodeReturnData();
                        hashcodereturndata.ID = lineItemHashCodeData.UnitDrawingHash.ID;
                        hashcodereturndata.ServerHasData = true;
                        oData.Add(hashcodereturndata);
                    }
                }

                // Each line's additional drawings are filtered for empty hashes before the lookup,
                // the same way as the line's own drawing hash.
                foreach (FENMEROHashCode lineItemAdditionalHash in lineItemHashCodeData.AdditionalDrawings)
                {
                    if (lineItemAdditionalHash.HashCode != null && lineItemAdditionalHash.HashCode.Length > 0)
                    {
                        if (UnitDrawingHashExists(lineItemAdditionalHash.HashCode, lineItemAdditionalHash.CheckDigit))
                        {
                            LineItemMasterHashCodeReturnData hashcodereturndata = new LineItemMasterHashCodeReturnData();
                            hashcodereturndata.ID = lineItemAdditionalHash.ID;
                            hashcodereturndata.ServerHasData = true;
                            oData.Add(hashcodereturndata);
                        }
                    }
                }
            }

            return oData;
        }

        /// <summary>
        /// Runs the static EnsureUnitDrawingHashEntryExists with the connection and transaction
        /// supplied by m_oRetry, passing the old hash code and old checksum through unchanged.
        /// </summary>
        private void EnsureUnitDrawingHashEntryExists(string hashCode, int checkDigit, byte[] drawingData, int commandTimeOut, string oldHashCode, int oldCheckSum)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                RemoteDataAccessSQLStatic.EnsureUnitDrawingHashEntryExists(hashCode, checkDigit, drawingData, conn, commandTimeOut, oldHashCode,
                    oldCheckSum, trans);
            });
        }

        /// <summary>
        /// Adds/Updates a Line Item Master, ignoring all lines except those that have changed
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="oIM"></param>
        /// <returns></returns>
        public override Boolean AddSmartLineItemMaster(Guid QuoteID, clsLineItemMaster oIM)
        {
            // Defaults to no quote history (Guid.Empty) and saves only changed lines.
            return AddSmartLineItemMaster(QuoteID, oIM, Guid.Empty, false);
        }

        /// <summary>
        /// Adds/Updates a Line Item Master, ignoring all lines except those that have changed
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="oIM"></param>
        /// <returns></returns>
        public override Boolean AddSmartLineItemMaster(Guid QuoteID, clsLineItemMaster oIM, Guid quoteHistoryID)
        {
            // Keeps the caller's history ID and still saves only changed lines.
            return AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID, false);
        }

        /// <summary>
        /// Custom method that adds/updates a line item master, see overrides for more info.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="oIM">The object to save.</param>
        /// <param name="quoteHistoryID">The quote history ID to use for any history generated from the LIM save. Can be Guid.Empty if there is no history associated with this save.</param>
        /// <param name="ForceSaveAllLines">Test saves and Admin resaves need to ignore unchanged lines and forcefully save all lines. Save when you're positive you need all lines resaved and aren't sure if you have all the new lines</param>
        /// <returns></returns>
        public bool AddSmartLineItemMaster(Guid QuoteID, clsLineItemMaster oIM, Guid quoteHistoryID, bool ForceSaveAllLines)
        {
            // Passes null for the last-modified time, the history action override and the hash
            // code type version, which SaveLineItemMaster receives unchanged.
            return AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID, ForceSaveAllLines, null, null, null);
        }

        /// <summary>
        /// Adds/Updates a Line Item Master, ignoring all lines except those that have changed
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="oIM">The object to save.</param>
        /// <param name="quoteHistoryID">The quote history ID to use for any history generated from the LIM save.</param>
        /// <param name="ForceSaveAllLines">Test saves and Admin resaves need to ignore unchanged lines and forcefully save all lines. Save when you're positive you need all lines resaved and aren't sure if you have all the new lines</param>
        /// <param name="quoteLastModified">The date that the quote was last modified.</param>
        /// <param name="overrideHistoryAction">If provided and not null, uses any value provided while generating history instead of <see cref="HistoryAction.Save"/>.</param>
        /// <param name="quoteHashCodeTypeVersion">If not null, details the version modification for Quote HashCodes.</param>
        /// <returns></returns>
        public override bool AddSmartLineItemMaster(Guid QuoteID, clsLineItemMaster oIM, Guid quoteHistoryID, bool ForceSaveAllLines, DateTime? quoteLastModified, HistoryAction? overrideHistoryAction, ParadigmPlus.WebCommon.QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion)
        {
            // The whole save runs as one lambda under m_oRetry, which supplies both connection and
            // transaction. If ExecuteWithRetry invokes it again, SaveLineItemMaster runs again
            // from the start with the same arguments.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
                                                              SaveLineItemMaster(QuoteID, oIM, quoteHistoryID, ForceSaveAllLines, quoteLastModified, overrideHistoryAction, conn, null, quoteHashCodeTypeVersion, trans));
        }
    }
}
