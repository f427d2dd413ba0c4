/*
 * Loads touch-quote data for a quote's line item masters from SQL Server: line groups, product
 * categories, takeoff data, web view openings, MyBuild data, i360 configuration and
 * tablet/assessment information. It also saves a quotation's discounts. Most kinds of data have
 * two loaders: a quote-wide one that joins to LineItemMaster on QuoteID and hands rows out through
 * a dictionary keyed by LineItemMasterID, and a single-master one that filters on one
 * LineItemMasterID. Both loaders of a pair share one Read helper that reads columns by ordinal, so
 * each column-list constant must keep its order. The discount save runs inside the caller's
 * connection and transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Timers;
using System.Windows.Forms;
using System.Web;
using System.Web.Configuration;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Data.Common;
using System.Linq;
using System.Text;



using ZALDETIA.CommonLibrary;
using UpdatePK = ZALDETIA.UpdatePKBusinessLogic;
using ZALDETIA.ApplicationConfiguration;
using Newtonsoft.Json;
using ZALDETIA.CommonLibrary.Quotation;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
#region SaveLoadHelpers

        /// <summary>
        /// Saves each discount of the quotation through the SaveQuoteDiscount stored procedure and
        /// writes any new positive ID back onto the discount. It then passes the comma-joined IDs
        /// of all saved discounts to DeleteQuoteDiscounts. The caller must supply an open
        /// connection with trans begun on it. Any failing command throws, and the caller decides
        /// whether to commit or roll back.
        /// </summary>
        private void SaveQuoteDiscounts(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Collects the ID of every discount after its save, trailing comma included, for
            // example "12,7,".
            string IDs = string.Empty;
            foreach (QuoteDiscount qd in oQD.QuoteDiscounts)
            {
                // Each discount gets its own command on the shared connection and transaction, so
                // the saves and the later delete all belong to the same transaction.
                SqlCommand cmd = new SqlCommand("SaveQuoteDiscount", pplusConn, trans);
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ID", qd.ID);
                cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);
                cmd.Parameters.AddWithValue("@Name", qd.Name);
                // PriceLevel and ValueType are sent to the procedure as 16-bit integers through
                // Convert.ToInt16.
                cmd.Parameters.AddWithValue("@PriceLevel", Convert.ToInt16(qd.PriceLevel));
                cmd.Parameters.AddWithValue("@Value", qd.Value);
                cmd.Parameters.AddWithValue("@ValueType", Convert.ToInt16(qd.ValueType));
                cmd.Parameters.AddWithValue("@IncludeCharges", qd.IncludeCharges);
                cmd.Parameters.AddWithValue("@IncludeSetupCharges", qd.IncludeSetupCharges);
                // ExecuteScalar returns the first column of the first row, or null when the
                // procedure returns no rows.
                object o = cmd.ExecuteScalar();
                if (o != null)
                {
                    int intID = Convert.ToInt32(o);
                    // Only a positive returned value replaces the ID. A null, zero or negative
                    // result leaves qd.ID unchanged. Example: a new discount with ID 0 whose
                    // procedure returns 12 becomes ID 12, while a discount with ID 7 and a result
                    // of 0 stays 7.
                    if (intID > 0)
                    {
                        qd.ID = Convert.ToInt32(o);
                    }
                }
                // The ID is appended whether or not it changed, so the list holds each discount's
                // final ID in collection order.
                IDs += qd.ID.ToString() + ",";
            }
            // Remove the last comma...
            if (IDs.Length > 0)
            {
                // Example: "12,7," becomes "12,7". With no discounts the string stays empty, and
                // the empty string is still passed to the delete.
                IDs = IDs.Substring(0, IDs.Length - 1);
            }
            // The delete runs only after every save, so the list already contains IDs the
            // procedure has just assigned.
            DeleteQuoteDiscounts(oQD.QuotationID, pplusConn, IDs, trans);
        }

        /// <summary>
        /// Calls the DeleteQuoteDiscounts stored procedure with the quote ID and the
        /// comma-separated ID string, on the caller's connection and transaction. Which rows it
        /// removes is decided inside the procedure.
        /// </summary>
        private void DeleteQuoteDiscounts(Guid QuoteID, SqlConnection pplusConn, string IDs, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("DeleteQuoteDiscounts", pplusConn, trans);
            cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
            cmd.Parameters.AddWithValue("@IDs", IDs);
            cmd.CommandType = System.Data.CommandType.StoredProcedure;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Reads every QuoteLineGroups row for the quote into a new collection in reader order. The
        /// result is empty when there are no rows. The query has no ORDER BY, so each group carries
        /// its own GroupOrder value instead.
        /// </summary>
        private TouchQuoteLineGroups LoadTouchQuoteLineGroups(Guid quoteID, SqlConnection pplusConn)
        {
            TouchQuoteLineGroups quoteLineGroups = new TouchQuoteLineGroups();

            using (var cmd = new SqlCommand(@"select GroupID, GroupName, GroupOrder, WBCProductCategory, SourceGroupID, BrandID from QuoteLineGroups where quoteid = @quoteid", pplusConn))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);

                using (var dataReader = cmd.ExecuteReader())
                {
                    while (dataReader.Read())
                    {
                        TouchQuoteLineGroup quoteLineGroup = new TouchQuoteLineGroup();
                        // Ordinals 0–2 are read with no null check, so GroupID, GroupName and
                        // GroupOrder must be non-null. A NULL there would make the typed getter
                        // throw SqlNullValueException.
                        quoteLineGroup.ID = dataReader.GetGuid(0);
                        quoteLineGroup.Name = dataReader.GetString(1);
                        quoteLineGroup.Order = dataReader.GetInt32(2);

                        // Category, source group and brand are optional. When the column is NULL,
                        // the property keeps the default of a new TouchQuoteLineGroup.
                        if (!dataReader.IsDBNull(3))
                        {
                            quoteLineGroup.WBCCategoryID = dataReader.GetInt32(3);
                        }
                        if (!dataReader.IsDBNull(4))
                        {
                            quoteLineGroup.SourceID = dataReader.GetGuid(4);
                        }
                        if (!dataReader.IsDBNull(5))
                        {
                            quoteLineGroup.BrandID = dataReader.GetInt32(5);
                        }

                        quoteLineGroups.Add(quoteLineGroup);
                    }
                }
            }

            return quoteLineGroups;
        }

        /// <summary>
        /// Load Line Item Master takeofdata for all line item masters for a given quote
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="quoteId"></param>
        /// <param name="lineMapping"></param>
        private void LoadQuoteLineItemMasterTouchQuoteTakeoffData(SqlConnection conn, Guid quoteId, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Load all line item master takeoff data mapped to the line item master id
            var lineItemMasterTakeoffData = new List<Tuple<Guid, TouchQuoteLineItemMasterTakeoffData>>();
            // The column-list constant is formatted with the "LIMTD." alias, and LineItemMasterID
            // is appended after it. The shared reader therefore still finds its fields at ordinals
            // 0–3, and the master ID is read by name.
            var selectCmdText = "select " + string.Format(LINE_ITEM_MASTER_TOUCH_QUOTE_TAKEOFF_DATA_COLUMNS, "LIMTD.") + ",LIMTD.LineItemMasterID from LineItemMastersTakeoffData LIMTD INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMTD.LineItemMasterID where LIM.QuoteID = @QuoteID";
            using (var selectCmd = conn.CreateCommand())
            {
                selectCmd.CommandText = selectCmdText;
                // The quote-wide queries set the configured CommandTimeOut because they cover
                // every master of the quote in one round trip.
                selectCmd.CommandTimeout = CommandTimeOut;
                selectCmd.Parameters.AddWithValue("@QuoteID", quoteId);

                using (var reader = selectCmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // Direct cast from the column value, so LineItemMasterID must be non-null
                        // in every row.
                        var id = (Guid)reader["LineItemMasterID"];
                        var takeoffData = ReadTouchQuoteLineItemMasterTakeoffData(reader);
                        lineItemMasterTakeoffData.Add(new Tuple<Guid, TouchQuoteLineItemMasterTakeoffData>(id, takeoffData));
                    }
                }
            }

            // Map them to the line item masters
            foreach (var tad in lineItemMasterTakeoffData)
            {
                // Mapping starts only after the reader is disposed. Rows whose master ID is not a
                // key in lineMapping are silently dropped.
                clsLineItemMaster lim;
                if (lineMapping.TryGetValue(tad.Item1, out lim))
                {
                    // The list is created on the first row for a master, and later rows for the
                    // same master are appended in reader order. Masters with no rows keep whatever
                    // TakeoffData they already had.
                    if (lim.TouchQuote.TakeoffData == null)
                    {
                        lim.TouchQuote.TakeoffData = new TouchQuoteLineItemMasterTakeoffDataList();
                    }

                    lim.TouchQuote.TakeoffData.Add(tad.Item2);
                }
            }
        }

        /// <summary>
        /// Loads Line Item Master takeoff data for selected line item master
        /// </summary>
        /// <param name="oIM"></param>
        /// <param name="pplusConn"></param>
        private void LoadLineItemMasterTouchQuoteTakeoffData(clsLineItemMaster oIM, SqlConnection pplusConn)
        {
            // Single-master variant of the same query. It uses an empty alias prefix and does not
            // set CommandTimeout, so the SqlCommand default of 30 seconds applies.
            using (var cmdSelect = new SqlCommand("select " + string.Format(LINE_ITEM_MASTER_TOUCH_QUOTE_TAKEOFF_DATA_COLUMNS, String.Empty) + " from LineItemMastersTakeoffData where LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                cmdSelect.CommandType = CommandType.Text;
                cmdSelect.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);

                using (var oReader = cmdSelect.ExecuteReader())
                {
                    // Because of the HasRows check, a master with no takeoff rows keeps its
                    // existing TakeoffData. Otherwise it is replaced by a fresh list rather than
                    // appended to.
                    if (oReader.HasRows)
                    {
                        var bomList = new TouchQuoteLineItemMasterTakeoffDataList();
                        while (oReader.Read())
                        {
                            bomList.Add(ReadTouchQuoteLineItemMasterTakeoffData(oReader));
                        }
                        oIM.TouchQuote.TakeoffData = bomList;
                    }
                }
            }
        }
        /// <summary>
        /// Read Line Item Master takeoff data from load
        /// </summary>
        /// <param name="oReader"></param>
        /// <returns></returns>
        private TouchQuoteLineItemMasterTakeoffData ReadTouchQuoteLineItemMasterTakeoffData(SqlDataReader oReader)
        {
            // Expects the reader to sit on a row whose first four columns are, in order: an Int64
            // ID, a non-null name, an optional decimal value and an optional string value. NULL
            // optional values leave the defaults of a new object.
            var data = new TouchQuoteLineItemMasterTakeoffData();

            data.ID = oReader.GetInt64(0);
            data.Name = oReader.GetString(1);

            if (!oReader.IsDBNull(2))
            {
                data.NumericValue = oReader.GetDecimal(2);
            }
            if (!oReader.IsDBNull(3))
            {
                data.StringValue = oReader.GetString(3);
            }
            return data;
        }
        /// <summary>
        /// Load Line Item Master Web View Information For All Line Item Master for a given quote
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="QuoteID"></param>
        /// <param name="lineMapping"></param>
        private void LoadQuoteLineItemMasterViewInformation(SqlConnection conn, Guid QuoteID, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Load All Web View Opening Information Mapped to the line item master id
            var lineItemMasterViewOpeningInformationList = new List<Tuple<Guid, FENMEROWebViewOpening>>();
            // Same pattern as the takeoff load: alias-prefixed column list first, then
            // LineItemMasterID appended and read by name.
            var selectCmdText = "SELECT " + string.Format(LINE_ITEM_MASTER_VIEW_OPENINGS_COLUMNS, "WVO.") + ",WVO.LineItemMasterID from WebViewOpenings WVO INNER JOIN LineItemMaster LIM ON WVO.LineItemMasterID = LIM.LineItemMasterID where LIM.QuoteID = @QuoteID";
            using (var selectCmd = conn.CreateCommand())
            {
                selectCmd.CommandText = selectCmdText;
                selectCmd.CommandTimeout = CommandTimeOut;
                selectCmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var reader = selectCmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = (Guid)reader["LineItemMasterID"];
                        lineItemMasterViewOpeningInformationList.Add(new Tuple<Guid, FENMEROWebViewOpening>(id, ReadLineItemMasterViewOpening(reader)));
                    }
                }
            }

            // Map them to the line item masters
            foreach (var viewOpeningInformation in lineItemMasterViewOpeningInformationList)
            {
                clsLineItemMaster lim;
                if (lineMapping.TryGetValue(viewOpeningInformation.Item1, out lim))
                {
                    // Every opening row is appended to the master's ViewOpenings, so a master can
                    // receive any number of openings. The list must already exist, since nothing
                    // here creates it.
                    lim.ViewOpenings.Add(viewOpeningInformation.Item2);
                }
            }
        }

        /// <summary>
        /// Loads Line Item Master View Information Selected Line Item Master 
        /// </summary>
        /// <param name="lim">Selected Line Item Master </param>
        /// <param name="pplusConn"></param>
        private void LoadLineItemMasterWebViewInformation(clsLineItemMaster lim, SqlConnection pplusConn)
        {
            // Single-master variant. It appends to the existing ViewOpenings list rather than
            // replacing it.
            using (var cmdSelect = new SqlCommand("SELECT " + string.Format(LINE_ITEM_MASTER_VIEW_OPENINGS_COLUMNS, String.Empty) + " from WebViewOpenings where LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                cmdSelect.CommandType = CommandType.Text;
                cmdSelect.Parameters.AddWithValue("@LineItemMasterID", lim.LineItemMasterID);

                using (var oReader = cmdSelect.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        lim.ViewOpenings.Add(ReadLineItemMasterViewOpening(oReader));
                    }
                }
            }
        }
        /// <summary>
        /// Read Line Item Master View Opening Information From Load
        /// </summary>
        /// <param name="oReader">FENMERO SQL Reader</param>
        /// <returns>WebView Opening Information for a Line Item Master</returns>
        private FENMEROWebViewOpening ReadLineItemMasterViewOpening(SqlDataReader oReader)
        {
            var webView = new FENMEROWebViewOpening();

            // Ordinals 0–6 have no null check and must be non-null. The two enum casts convert the
            // integer without a range check, so a number outside the enum's defined members still
            // produces a value.
            webView.OpeningID = oReader.GetInt32(0);
            webView.PhotoID = oReader.GetInt32(1);
            webView.Name = oReader.GetString(2);
            webView.Width = oReader.GetDecimal(3);
            webView.Height = oReader.GetDecimal(4);
            webView.MeasurementType = (ManufacturerMeasurementTypes)oReader.GetInt32(5);
            webView.OpeningType = (WcpViewOpeningType)oReader.GetInt32(6);

            // The eight corner coordinates at ordinals 7–14 are optional. A NULL leaves the
            // property at its default.
            if (!oReader.IsDBNull(7))
            {
                webView.UpperLeftX = oReader.GetInt32(7);
            }
            if (!oReader.IsDBNull(8))
            {
                webView.UpperLeftY = oReader.GetInt32(8);
            }
            if (!oReader.IsDBNull(9))
            {
                webView.UpperRightX = oReader.GetInt32(9);
            }
            if (!oReader.IsDBNull(10))
            {
                webView.UpperRightY = oReader.GetInt32(10);
            }
            if (!oReader.IsDBNull(11))
            {
                webView.LowerLeftX = oReader.GetInt32(11);
            }
            if (!oReader.IsDBNull(12))
            {
                webView.LowerLeftY = oReader.GetInt32(12);
            }
            if (!oReader.IsDBNull(13))
            {
                webView.LowerRightX = oReader.GetInt32(13);
            }
            if (!oReader.IsDBNull(14))
            {
                webView.LowerRightY = oReader.GetInt32(14);
            }
            if (!oReader.IsDBNull(15))
            {
                // Convert.ToBoolean on an integer gives false for 0 and true for any other value,
                // for example 1 or -1 becomes true.
                webView.Confirmed = Convert.ToBoolean(oReader.GetInt32(15));
            }

            return webView;
        }
        /// <summary>
        /// Load My Build Line Information For All Line Item Master for a given quote
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="QuoteID"></param>
        /// <param name="lineMapping"></param>
        private void LoadQuoteLineItemMasterMyBuildLineInformation(SqlConnection conn, Guid QuoteID, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Load All My Build Line Information mapped to the line item master id
            var mybuildInformationList = new List<Tuple<Guid, LineItemMasterMyBuildInfo>>();
            // MyBuild rows for the whole quote, joined through LineItemMaster, with
            // LineItemMasterID appended after the formatted column list.
            var selectCmdText = "SELECT " + string.Format(LINE_ITEM_MASTER_MY_BUILD_INFORMATION_COLUMNS, "LIMMB.") + ",LIMMB.LineItemMasterID from LineItemMasterMyBuild LIMMB INNER JOIN LineItemMaster LIM ON LIMMB.LineItemMasterID = LIM.LineItemMasterID where LIM.QuoteID = @QuoteID";
            using (var selectCmd = conn.CreateCommand())
            {
                selectCmd.CommandText = selectCmdText;
                selectCmd.CommandTimeout = CommandTimeOut;
                selectCmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var reader = selectCmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = (Guid)reader["LineItemMasterID"];
                        mybuildInformationList.Add(new Tuple<Guid, LineItemMasterMyBuildInfo>(id, ReadLineItemMasterMyBuildInfo(reader)));
                    }
                }
            }

            // Map them to Line Item Master
            foreach (var mybuildInformation in mybuildInformationList)
            {
                clsLineItemMaster lim;
                // If a master has several rows, each row overwrites the previous one, so the last
                // row in reader order wins. lim.MyBuild must already exist.
                if (lineMapping.TryGetValue(mybuildInformation.Item1, out lim))
                {
                    LineItemMasterMyBuildInfo mybuild = mybuildInformation.Item2;
                    lim.MyBuild.MyBuildLineID = mybuild.LineID;
                    lim.MyBuild.MyBuildDataNative = mybuild.DataNative;
                }
            }
        }

        /// <summary>
        ///  Load My Build Line Information for selected line item master
        /// </summary>
        /// <param name="lim">selected line item master</param>
        /// <param name="pplusConn"></param>
        private void LoadLineItemMasterMyBuildLineInformation(clsLineItemMaster lim, SqlConnection pplusConn)
        {
            using (var cmdSelect = new SqlCommand("SELECT " + string.Format(LINE_ITEM_MASTER_MY_BUILD_INFORMATION_COLUMNS, String.Empty) + " from LineItemMasterMyBuild where LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                cmdSelect.CommandType = CommandType.Text;
                cmdSelect.Parameters.AddWithValue("@LineItemMasterID", lim.LineItemMasterID);

                using (var oReader = cmdSelect.ExecuteReader())
                {
                    // Only the first returned row is used. Without a row, the master's MyBuild
                    // values stay untouched.
                    if (oReader.Read())
                    {
                        var myBuild = ReadLineItemMasterMyBuildInfo(oReader);
                        lim.MyBuild.MyBuildLineID = myBuild.LineID;
                        lim.MyBuild.MyBuildDataNative = myBuild.DataNative;
                    }
                }
            }
        }
        /// <summary>
        /// Read My Build Line Information for selected line item master
        /// </summary>
        /// <param name="oReader">FENMERO SQL Reader</param>
        /// <returns>Line Item Master My Build Information</returns>
        private LineItemMasterMyBuildInfo ReadLineItemMasterMyBuildInfo(SqlDataReader oReader)
        {
            // Ordinal 0 must be a non-null Guid. Ordinal 1 is cast straight to byte[], so a DBNull
            // there would throw InvalidCastException.
            return new LineItemMasterMyBuildInfo
            {
                LineID = oReader.GetGuid(0),
                DataNative = (byte[])oReader[1]
            };
        }
        /// <summary>
        /// Load i360 Line Information For All Line Item Master for a given quote
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="quoteId"></param>
        /// <param name="lineMapping"></param>
        private void LoadQuoteLineItemMasteri360LineInformation(SqlConnection conn, Guid quoteId, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Load i360 Line Information mapped to the line item master id
            var i360InformationList = new List<Tuple<Guid, LineItemMasteri360Info>>();
            // i360 configuration rows for the whole quote. The constant's columns come first so
            // that Readi360ConfigurationInfo can read ordinals 0–3.
            var selectCmdText = "SELECT " + string.Format(LINE_ITEM_MASTER_I360_LINE_INFORMATION_COLUMNS, "LIMPC360XML.") + ",LIMPC360XML.LineItemMasterID from LineItemMasterProductConfigurator360XML LIMPC360XML INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMPC360XML.LineItemMasterID where LIM.QuoteID = @QuoteID";
            using (var selectCmd = conn.CreateCommand())
            {
                selectCmd.CommandText = selectCmdText;
                selectCmd.CommandTimeout = CommandTimeOut;
                selectCmd.Parameters.AddWithValue("@QuoteID", quoteId);

                using (var reader = selectCmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = (Guid)reader["LineItemMasterID"];
                        i360InformationList.Add(new Tuple<Guid, LineItemMasteri360Info>(id, Readi360ConfigurationInfo(reader)));
                    }
                }
            }

            // Map it to Line Item Masters
            foreach (var i360Info in i360InformationList)
            {
                clsLineItemMaster lim;
                // Skip the line item master if its i360 line XML is already found.
                if (lineMapping.TryGetValue(i360Info.Item1, out lim) && string.IsNullOrEmpty(lim.i360LineXML))
                {
                    // Example: if a master's first row has XML "A", that row sets all four fields
                    // and later rows are ignored. A NULL XML column arrives as an empty string, so
                    // a following row for the same master can still fill the fields. A master
                    // whose i360LineXML was already set before this call is never changed.
                    LineItemMasteri360Info info = i360Info.Item2;
                    lim.i360LineXML = info.XML;
                    lim.i360ConfiguratorVersion = info.ConfiguratorVersion;
                    lim.i360ConfigurationVersion = info.ConfigurationVersion;
                    lim.i360ConfigurationName = info.ConfigurationName;
                }
            }
        }

        /// <summary>
        /// Load i360 Line Information For selected line item master 
        /// </summary>
        /// <param name="lim">selected line item master</param>
        /// <param name="pplusConn"></param>
        private void LoadLineItemMasteri360LineInformation(clsLineItemMaster lim, SqlConnection pplusConn)
        {
            // TOP 1 without ORDER BY returns one row chosen by SQL Server when several exist. The
            // loop body therefore runs at most once, and with no rows the master's i360 fields are
            // left unchanged.
            using (var cmdSelect = new SqlCommand("SELECT TOP 1 " + string.Format(LINE_ITEM_MASTER_I360_LINE_INFORMATION_COLUMNS, String.Empty) + " from LineItemMasterProductConfigurator360XML where LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                cmdSelect.CommandType = CommandType.Text;
                cmdSelect.Parameters.AddWithValue("@LineItemMasterID", lim.LineItemMasterID);

                using (var oReader = cmdSelect.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        var info = Readi360ConfigurationInfo(oReader);
                        lim.i360LineXML = info.XML;
                        lim.i360ConfiguratorVersion = info.ConfiguratorVersion;
                        lim.i360ConfigurationVersion = info.ConfigurationVersion;
                        lim.i360ConfigurationName = info.ConfigurationName;
                    }
                }
            }
        }

        /// <summary>
        /// Read i360 Line Information From Load
        /// </summary>
        /// <param name="oReader">FENMERO SQL Reader</param>
        /// <returns></returns>
        private LineItemMasteri360Info Readi360ConfigurationInfo(SqlDataReader oReader)
        {
            // Each field starts as an empty string, so a DBNull column becomes "" rather than
            // null. Any other value is taken through ToString.
            string i360LineXML = string.Empty;
            string i360ConfiguratorVersion = string.Empty;
            string i360ConfigurationName = string.Empty;
            string i360ConfigurationVersion = string.Empty;

            object o = oReader[0];
            if (o != System.DBNull.Value)
            {
                i360LineXML = o.ToString();
            }
            o = oReader[1];
            if (o != System.DBNull.Value)
            {
                i360ConfiguratorVersion = o.ToString();
            }
            o = oReader[2];
            if (o != System.DBNull.Value)
            {
                i360ConfigurationVersion = o.ToString();
            }
            o = oReader[3];
            if (o != System.DBNull.Value)
            {
                i360ConfigurationName = o.ToString();
            }


            // The argument order is XML, configurator version, configuration version, then
            // configuration name. This matches ordinals 0, 1, 2 and 3 read above.
            return new LineItemMasteri360Info(i360LineXML, i360ConfiguratorVersion, i360ConfigurationVersion, i360ConfigurationName);
        }

        /// <summary>
        /// Loads tablet and assessment information for every master of the quote. Each row is read
        /// into its own new object, and its fields are copied onto the matching master's
        /// TouchQuote. When a master has several rows, the last one in reader order wins.
        /// </summary>
        private void LoadQuoteLineItemMasterTouchQuoteTabletInformation(SqlConnection conn, Guid quoteId, Dictionary<Guid, clsLineItemMaster> lineMapping)
        {
            // Load All Tablet Line Information mapped to the line item master id
            var touchQuoteLineMasterInformationList = new List<Tuple<Guid, TouchQuoteLineItemMasterData>>();
            var selectCmdText = "select " + string.Format(LINE_ITEM_MASTER_TABLET_INFORMATION_COLUMNS, "LIMTI.") + ",LIMTI.LineItemMasterID from LineItemMasterTabletInformation LIMTI INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LIMTI.LineItemMasterID where LIM.QuoteID = @QuoteID";
            using (var selectCmd = conn.CreateCommand())
            {
                selectCmd.CommandText = selectCmdText;
                selectCmd.CommandTimeout = CommandTimeOut;
                selectCmd.Parameters.AddWithValue("@QuoteID", quoteId);

                using (var reader = selectCmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = (Guid)reader["LineItemMasterID"];
                        // Passing null as the known object makes the reader build a fresh data
                        // object for each row, so rows for different masters never share state.
                        var touchQuoteData = ReadTouchQuoteLineItemMasterTabletInformation(reader, null);
                        touchQuoteLineMasterInformationList.Add(new Tuple<Guid, TouchQuoteLineItemMasterData>(id, touchQuoteData));
                    }
                }
            }

            //Map them to line item master
            foreach (var tqInfo in touchQuoteLineMasterInformationList)
            {
                clsLineItemMaster lim;
                if (lineMapping.TryGetValue(tqInfo.Item1, out lim))
                {
                    // All eleven fields are overwritten, including those whose columns were NULL.
                    // NULL columns arrive as the defaults of the new object and replace whatever
                    // the master held.
                    TouchQuoteLineItemMasterData data = tqInfo.Item2;
                    lim.TouchQuote.TabletInformation = data.TabletInformation;
                    lim.TouchQuote.AssessmentConfiguratorID = data.AssessmentConfiguratorID;
                    lim.TouchQuote.AssessmentConfiguratorVersion = data.AssessmentConfiguratorVersion;
                    lim.TouchQuote.AssessmentProductKnowledgeVer = data.AssessmentProductKnowledgeVer;
                    lim.TouchQuote.AssessmentBrandID = data.AssessmentBrandID;
                    lim.TouchQuote.AssessmentPKCultureID = data.AssessmentPKCultureID;
                    lim.TouchQuote.AssessmentUnitConfigurationNative = data.AssessmentUnitConfigurationNative;
                    lim.TouchQuote.AssessmentMismatches = data.AssessmentMismatches;
                    lim.TouchQuote.AssessmentStackedUnitConfigurationNative = data.AssessmentStackedUnitConfigurationNative;
                    lim.TouchQuote.ProductId = data.ProductId;
                    lim.TouchQuote.AssessmentGrid = data.AssessmentGrid;
                }
            }
        }

        /// <summary>
        /// Single-master variant. It reads the first row straight into oIM.TouchQuote, so the
        /// return value is not needed. Unlike the quote-wide copy, a NULL assessment column leaves
        /// the master's previous value in place. TabletInformation, however, is always replaced.
        /// </summary>
        private void LoadLineItemMasterTouchQuoteTabletInformation(clsLineItemMaster oIM, SqlConnection pplusConn)
        {
            using (var cmdSelect = new SqlCommand("select " + string.Format(LINE_ITEM_MASTER_TABLET_INFORMATION_COLUMNS, String.Empty) + " from LineItemMasterTabletInformation where LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                cmdSelect.CommandType = CommandType.Text;
                cmdSelect.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);
                using (var oReader = cmdSelect.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        ReadTouchQuoteLineItemMasterTabletInformation(oReader, oIM.TouchQuote);
                    }
                }
            }
        }

        private TouchQuoteLineItemMasterData ReadTouchQuoteLineItemMasterTabletInformation(SqlDataReader oReader, TouchQuoteLineItemMasterData known)
        {
            // With a known object, the row's values are written into it in place. Otherwise a new
            // object is created and returned.
            TouchQuoteLineItemMasterData data = known ?? new TouchQuoteLineItemMasterData();

            // TabletInformation is always a brand-new object, so no tablet values from an earlier
            // load carry over, even when known is supplied.
            TouchQuoteLineItemMasterTabletInformation tabletInformation = new TouchQuoteLineItemMasterTabletInformation();

            // Ordinals 0–10 fill the tablet information. All of them are optional and keep their
            // defaults when NULL.
            if (!oReader.IsDBNull(0))
            {
                tabletInformation.ManufacturerBrandID = oReader.GetInt32(0);
            }
            if (!oReader.IsDBNull(1))
            {
                tabletInformation.WBCProductCategory = oReader.GetInt32(1);
            }
            if (!oReader.IsDBNull(2))
            {
                tabletInformation.WBCProductType = oReader.GetInt32(2);
            }
            if (!oReader.IsDBNull(3))
            {
                tabletInformation.OpeningCondition = oReader.GetInt32(3);
            }
            if (!oReader.IsDBNull(4))
            {
                tabletInformation.Location = oReader.GetString(4);
            }
            if (!oReader.IsDBNull(5))
            {
                tabletInformation.QuoteLineOptionID = oReader.GetGuid(5);
            }
            if (!oReader.IsDBNull(6))
            {
                tabletInformation.QuoteLineGroupID = oReader.GetGuid(6);
            }
            if (!oReader.IsDBNull(7))
            {
                tabletInformation.OpeningConditionText = oReader.GetString(7);
            }
            if (!oReader.IsDBNull(8))
            {
                tabletInformation.WBCProductTypeText = oReader.GetString(8);
            }
            if (!oReader.IsDBNull(9))
            {
                tabletInformation.ItemName = oReader.GetString(9);
            }
            if (!oReader.IsDBNull(10))
            {
                tabletInformation.LineNumber = oReader.GetInt32(10);
            }

            data.TabletInformation = tabletInformation;

            // Ordinals 11–20 hold the assessment data, set directly on data rather than on the
            // tablet information.
            if (!oReader.IsDBNull(11))
            {
                data.AssessmentConfiguratorID = oReader.GetGuid(11);
            }
            if (!oReader.IsDBNull(12))
            {
                data.AssessmentConfiguratorVersion = oReader.GetGuid(12);
            }
            if (!oReader.IsDBNull(13))
            {
                data.AssessmentProductKnowledgeVer = oReader.GetInt32(13);
            }
            if (!oReader.IsDBNull(14))
            {
                data.AssessmentBrandID = oReader.GetInt32(14);
            }
            if (!oReader.IsDBNull(15))
            {
                data.AssessmentPKCultureID = oReader.GetInt32(15);
            }
            if (!oReader.IsDBNull(16))
            {
                // The unit configuration bytes are stored as read, with no unzipping.
                data.AssessmentUnitConfigurationNative = (byte[])oReader[16];
            }
            if (!oReader.IsDBNull(17))
            {
                // Column 17 holds compressed bytes. Zip.UnZipData turns them into an XML string,
                // which is loaded into a freshly created mismatch list.
                var xmlString = Zip.UnZipData((byte[])oReader[17]);
                data.AssessmentMismatches = new AssessmentMismatchQuestionList();
                data.AssessmentMismatches.LoadSerialization(xmlString);
            }
            if (!oReader.IsDBNull(18))
            {
                // The stacked unit configuration is kept as raw bytes, like ordinal 16.
                data.AssessmentStackedUnitConfigurationNative = (byte[])oReader[18];
            }
            if (!oReader.IsDBNull(19))
            {
                data.ProductId = oReader.GetInt32(19);
            }
            if (!oReader.IsDBNull(20))
            {
                // Same unzip-and-deserialize path as the mismatches, producing a new
                // AssessmentGrid.
                var xmlString = Zip.UnZipData((byte[])oReader[20]);
                data.AssessmentGrid = new AssessmentGrid();
                data.AssessmentGrid.LoadSerialization(xmlString);
            }

            return data;
        }

        /// <summary>
        /// Reads the product categories linked to the quote, in reader order. Both columns are read
        /// with typed getters and must be non-null. The result is an empty collection when the
        /// quote has no categories.
        /// </summary>
        private TouchQuoteProductCategories LoadTouchQuoteProductCategories(Guid QuoteID, SqlConnection FENMEROConnection)
        {
            var touchQuoteProductCategories = new TouchQuoteProductCategories();

            using (var cmd = new SqlCommand(@"SELECT ID, ProductCategory 
                                  FROM WBCProductCategoryToQuote
                                  WHERE QuoteID = @QuoteID", FENMEROConnection))
            {
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var dataReader = cmd.ExecuteReader())
                {
                    while (dataReader.Read())
                    {
                        TouchQuoteProductCategory category = new TouchQuoteProductCategory();
                        category.ID = dataReader.GetInt32(0);
                        category.Category = dataReader.GetInt32(1);
                        touchQuoteProductCategories.Add(category);
                    }
                }
            }

            return touchQuoteProductCategories;
        }

        #endregion SaveLoadHelpers
    }
}
