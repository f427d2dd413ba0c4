/*
 * Reads and writes SQL Server records for quotes and their line items: line-level installation
 * charges, additional charges, adjusted work-order prices, quote date ranges, special order
 * attachments and warranty info, plus lookups of a quote by PO number or design name. The public
 * overrides mostly wrap their work in m_oRetry.ExecuteWithRetry, which supplies the connection
 * (and, for deletes, a transaction), so each lambda must be safe to run again from the start. The
 * private save helpers instead take an open connection and transaction from their caller, and
 * every command they build is bound to that transaction. Most saves follow one pattern: fill a
 * DataSet by key, change the row found or add a new one, then call Update with commands produced
 * by SqlCommandBuilder or set by hand.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.Linq;
using System.Security;
using System.Security.Cryptography;
using System.Text;

using FENMERO.ParadigmSqlRetry.SqlServer;
using Newtonsoft.Json;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;



namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Data access methods.  All access should go through here or a class derived from ARemoteDataAccessSQL.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Runs directly on the caller's connection, without the retry wrapper and without setting
        /// a transaction on its commands. It works in three phases: read the charge rows, read the
        /// dimension overrides into the same list, then load range data for each charge. The range
        /// loop comes only after both readers are disposed, so the extra commands it issues never
        /// overlap an open reader on this connection.
        /// </summary>
        public override ChargeList LoadLineLevelInstallationCharges(Guid lineItemId, System.Data.SqlClient.SqlConnection pplusConn)
        {
            // Execute a direct query
            var oList = new ChargeList();
            // ReadLineItemInstallationCharge reads this result by ordinal from 0 to 56, so adding,
            // removing or reordering a column here needs the same change there. The LEFT JOINs
            // leave ChargeName and CategoryName null when no catalog charge matches, while the
            // line item's own stored names come back as the Original columns. Under SQL null logic
            // `Deleted <> 1` also drops rows whose Deleted is NULL. Rows come back in creation
            // order.
            const string SQL = @"SELECT liic.ChargeID,liic.UserContext,liic.PriceType,liic.IsOverrideCharge,
                                                                    liic.Discountable,liic.ListPrice,liic.DealerPrice,
                                                                    liic.CustomerPrice,liic.MarkupPct,liic.MarkupAmt,
                                                                    liic.DealerMarkupPct,liic.DealerMarkupAmt,liic.Tax1,liic.Tax2,
                                                                    liic.Tax3,liic.Tax4,liic.DealerExtendedPrice,liic.CustomerExtendedPrice,
                                                                    liic.CustomerIsTaxable,liic.DealerIsTaxable,liic.Quantity,liic.CreateDate,
                                                                    liic.LastEditDate,liic.DealerTaxSelection,liic.CustomerTaxSelection,
                                                                    liic.ApplyMarkups,liic.ApplyDealerMarkups,liic.TotalDealerPrice,
                                                                    liic.TotalCustomerPrice,liic.Invoiceable,liic.NeedsIntegration,
                                                                    liic.Deleted,ichg.ChargeName,icat.CategoryName, 
                                                                    liic.DealerChargeType, liic.DealerMaterialType, liic.DealerMaterialPrice,
                                                                    liic.DealerMaterialPercent, liic.DealerMaterialUsesChargeQty, liic.DealerLaborType,
                                                                    liic.DealerLaborPrice, liic.DealerLaborPercent, 
                                                                    liic.DealerLaborUsesChargeQty, liic.DealerQuantityType, liic.DealerQuantity, 
                                                                    liic.CustomerChargeType, liic.CustomerMaterialType, liic.CustomerMaterialPrice,
                                                                    liic.CustomerMaterialPercent, liic.CustomerMaterialUsesChargeQty, liic.CustomerLaborType,
                                                                    liic.CustomerLaborPrice, liic.CustomerLaborPercent, 
                                                                    liic.CustomerLaborUsesChargeQty, liic.CustomerQuantityType,
                                                                    liic.ChargeName AS OriginalChargeName, liic.CategoryName AS OriginalCategoryName
                                                                    FROM LineItemInstallationCharges liic 
                                                                        LEFT JOIN InstallationChargesV2 as ichg
                                                                            ON liic.ChargeID = ichg.InstallationChargeID
                                                                        LEFT JOIN InstallationCategories as icat
                                                                            ON ichg.CategoryID = icat.ID
                                                                    WHERE liic.LineItemID = @LineItemID AND Deleted <> 1 ORDER BY liic.createdate";

            using (SqlCommand command = pplusConn.CreateCommand())
            {
                command.CommandText = SQL;
                // The Guid value makes AddWithValue send the parameter as uniqueidentifier.
                command.Parameters.AddWithValue("@LineItemID", lineItemId);
                using (var r = command.ExecuteReader())
                {
                    while (r.Read())
                    {
                        // Called while the reader is positioned on a row; each row becomes one
                        // Charge.
                        oList.Add(ReadLineItemInstallationCharge(r));
                    }
                }
            }

            // Get dimension overrides
            using (var comand = new SqlCommand())
            {
                // The column-list format string has its placeholder filled with an empty string.
                // The reader below reads ordinals 0 and 1 with GetDecimal, so the first two
                // columns of that list must be decimal width and height values.
                comand.CommandText = "SELECT " + string.Format(LINE_ITEM_INSTALLATION_CHARGE_DIMENSION_OVERRIDES_COLUMNS, string.Empty) + " FROM LineItemInstallationChargeDimensionOverrides WHERE LineItemID = @LineItemID";
                comand.Connection = pplusConn;
                comand.Parameters.AddWithValue("@LineItemID", lineItemId);
                using (var r = comand.ExecuteReader())
                {
                    // There is no ORDER BY and no row limit. With several override rows, each
                    // non-null value overwrites the one before it, so the last row read wins for
                    // that dimension. A null value leaves any earlier value in place. With no
                    // rows, the list's override properties are never set.
                    while (r.Read())
                    {
                        if (!(r[0] is DBNull))
                        {
                            // GetDecimal throws if the column is not a SQL decimal; the value is
                            // widened to double for the list.
                            oList.WidthOverride = Convert.ToDouble(r.GetDecimal(0));
                        }
                        if (!(r[1] is DBNull))
                        {
                            oList.HeightOverride = Convert.ToDouble(r.GetDecimal(1));
                        }
                    }
                }
            }

            foreach (var l in oList)
            {
                // Loads range data into each charge using the same connection; an empty list skips
                // this step entirely.
                InstallationRangesForLineLevelChargeGet(l, pplusConn);
            }

            // An empty list is returned when the line item has no non-deleted charges, although
            // the overrides query still runs.
            return oList;
        }

        /// <summary>
        /// Read a single LineItem installation charge row
        /// </summary>
        /// <param name="r">SQLDataReader pointing at row</param>
        /// <returns>Installation Charge populated</returns>
        private Charge ReadLineItemInstallationCharge(SqlDataReader r)
        {
            // Use the invariant culture for the date format
            IFormatProvider provider = CultureInfo.InvariantCulture;

            // Every field is mapped by ordinal against the SELECT in
            // LoadLineLevelInstallationCharges.
            var oC = new Charge();
            oC.ChargeID = r.GetInt32(0);
            // Integer columns are cast straight to enums with no range check, so an unknown stored
            // value becomes an unnamed enum value instead of failing.
            oC.UserContext = (UserContexts)r.GetInt32(1);
            oC.PriceType = (ChargePriceType)r.GetInt32(2);
            oC.IsOverrideCharge = r.GetBoolean(3);
            oC.Discountable = r.GetBoolean(4);
            oC.ListPrice = Convert.ToDouble(r[5]);
            oC.DealerPrice = Convert.ToDouble(r[6]);
            oC.CustomerPrice = Convert.ToDouble(r[7]);
            oC.MarkupPct = Convert.ToDouble(r[8]);
            oC.MarkupAmt = Convert.ToDouble(r[9]);
            oC.DealerMarkupPct = Convert.ToDouble(r[10]);
            oC.DealerMarkupAmt = Convert.ToDouble(r[11]);
            // The tax columns go through ToString and back through double.Parse, both under the
            // current culture, so the round trip agrees. A null column gives an empty string, and
            // double.Parse throws FormatException on it.
            oC.Tax1 = double.Parse(r[12].ToString());
            oC.Tax2 = double.Parse(r[13].ToString());
            oC.Tax3 = double.Parse(r[14].ToString());
            oC.Tax4 = double.Parse(r[15].ToString());
            oC.DealerExtendedPrice = Convert.ToDouble(r[16]);
            oC.CustomerExtendedPrice = Convert.ToDouble(r[17]);
            oC.CustomerIsTaxable = r.GetBoolean(18);
            oC.DealerIsTaxable = r.GetBoolean(19);
            // The generic Quantity column fills the customer-side quantity as a decimal; the
            // dealer-side quantity comes from column 44.
            oC.CustomerChargeQuantity = r.GetDecimal(20);
            if (!(r[21] is DBNull))
            {
                // Formatting to whole seconds and parsing back drops the fractional part. For
                // example, 10:15:30.457 is stored on the Charge as 10:15:30.000. A null date
                // leaves CreateDate at its default.
                oC.CreateDate = DateTime.ParseExact(((DateTime)r[21]).ToString("yyyy-MM-dd HH:mm:ss", provider), "yyyy-MM-dd HH:mm:ss", provider);
            }
            if (!(r[22] is DBNull))
            {
                oC.LastEditDate = DateTime.ParseExact(((DateTime)r[22]).ToString("yyyy-MM-dd HH:mm:ss", provider), "yyyy-MM-dd HH:mm:ss", provider);
            }
            oC.DealerTaxSelection = (InstallationTaxSelections)r.GetInt32(23);
            oC.CustomerTaxSelection = (InstallationTaxSelections)r.GetInt32(24);
            oC.ApplyMarkups = r.GetBoolean(25);
            oC.ApplyDealerMarkups = r.GetBoolean(26);
            oC.TotalDealerPrice = Convert.ToDouble(r[27]);
            oC.TotalCustomerPrice = Convert.ToDouble(r[28]);
            // Unboxing DBNull to bool throws, so Invoiceable must not be null, unlike the guarded
            // flags that follow.
            oC.Invoiceable = (bool)r[29];
            // From here on every column is null-guarded, so a null column leaves the Charge's
            // default value in place.
            if (!(r[30] is DBNull))
            {
                oC.NeedsIntegration = (bool)r[30];
            }
            if (!(r[31] is DBNull))
            {
                oC.Deleted = (bool)r[31];
            }
            if (!(r[32] is DBNull))
            {
                // Columns 32 and 33 come from the catalog joins and are null when the charge no
                // longer exists in the catalog.
                oC.ChargeName = (string)r[32];
            }
            if (!(r[33] is DBNull))
            {
                oC.CategoryName = (string)r[33];
            }
            if (!(r[34] is DBNull))
            {
                // The type columns are read with GetByte, so they must be tinyint in the database;
                // the byte is widened to int and then cast to the enum.
                oC.DealerChargeType = (InstallationChargeTypes)(int)r.GetByte(34);
            }
            if (!(r[35] is DBNull))
            {
                oC.DealerMaterialType = (InstallationMaterialTypes)(int)r.GetByte(35);
            }
            if (!(r[36] is DBNull))
            {
                oC.DealerMaterialPrice = r.GetDecimal(36);
            }
            if (!(r[37] is DBNull))
            {
                oC.DealerMaterialPercent = r.GetDecimal(37);
            }
            if (!(r[38] is DBNull))
            {
                oC.DealerMaterialUsesChargeQty = r.GetBoolean(38);
            }
            if (!(r[39] is DBNull))
            {
                oC.DealerLaborType = (InstallationLaborTypes)(int)r.GetByte(39);
            }
            if (!(r[40] is DBNull))
            {
                oC.DealerLaborPrice = r.GetDecimal(40);
            }
            if (!(r[41] is DBNull))
            {
                oC.DealerLaborPercent = r.GetDecimal(41);
            }
            if (!(r[42] is DBNull))
            {
                oC.DealerLaborUsesChargeQty = r.GetBoolean(42);
            }
            if (!(r[43] is DBNull))
            {
                oC.DealerQuantityType = (InstallationQuantityTypes)(int)r.GetByte(43);
            }
            if (!(r[44] is DBNull))
            {
                oC.DealerChargeQuantity = r.GetDecimal(44);
            }
            if (!(r[45] is DBNull))
            {
                oC.CustomerChargeType = (InstallationChargeTypes)(int)r.GetByte(45);
            }
            if (!(r[46] is DBNull))
            {
                oC.CustomerMaterialType = (InstallationMaterialTypes)(int)r.GetByte(46);
            }
            if (!(r[47] is DBNull))
            {
                oC.CustomerMaterialPrice = r.GetDecimal(47);
            }
            if (!(r[48] is DBNull))
            {
                oC.CustomerMaterialPercent = r.GetDecimal(48);
            }
            if (!(r[49] is DBNull))
            {
                oC.CustomerMaterialUsesChargeQty = r.GetBoolean(49);
            }
            if (!(r[50] is DBNull))
            {
                oC.CustomerLaborType = (InstallationLaborTypes)(int)r.GetByte(50);
            }
            if (!(r[51] is DBNull))
            {
                oC.CustomerLaborPrice = r.GetDecimal(51);
            }
            if (!(r[52] is DBNull))
            {
                oC.CustomerLaborPercent = r.GetDecimal(52);
            }
            if (!(r[53] is DBNull))
            {
                oC.CustomerLaborUsesChargeQty = r.GetBoolean(53);
            }
            if (!(r[54] is DBNull))
            {
                oC.CustomerQuantityType = (InstallationQuantityTypes)(int)r.GetByte(54);
            }
            if (!(r[55] is DBNull))
            {
                // Columns 55 and 56 are the names stored on the line item row itself, kept apart
                // from the current catalog names read at 32 and 33.
                oC.OriginalChargeName = r.GetString(55);
            }
            if (!(r[56] is DBNull))
            {
                oC.OriginalCategoryName = r.GetString(56);
            }

            // With no AppConfig, ChargeUsesImperialUnits keeps its default. Otherwise it is the
            // inverse of the metric setting, so a metric setting of true gives imperial false.
            if (AppConfig != null)
            {
                oC.ChargeUsesImperialUnits = !AppConfig.InstallationChargesUseMetricUnits;
            }

            return oC;
        }

        /// <summary>
        /// The list is created inside the lambda, so a retried attempt starts from an empty list
        /// instead of appending rows read by a failed attempt.
        /// </summary>
        public override List<LineItemAdditionalCharge> GetLineItemAdditionalChargesByLineItemID(Guid gLineItemID)
        {
            return m_oRetry.ExecuteWithRetry(
                conn =>
                {
                    var lstLineItemAdditionalCharges = new List<LineItemAdditionalCharge>();

                    using (var cmd = new SqlCommand("GetLineItemAdditionalChargesByLineItemID", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        // Only this stored procedure call sets CommandTimeOut; the other
                        // retry-wrapped lookups in this class use the command's default timeout.
                        cmd.CommandTimeout = CommandTimeOut;

                        cmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier);
                        cmd.Parameters["@LineItemID"].Value = gLineItemID;

                        using (SqlDataReader webdrDataReader = cmd.ExecuteReader())
                        {
                            while (webdrDataReader.Read())
                            {
                                var oLineItemAdditionalCharge = new LineItemAdditionalCharge();
                                // Columns are read by name, so the procedure's column order does
                                // not matter. A null column leaves that property at its default.
                                if (webdrDataReader["LineItemAdditionalChargeID"] is System.DBNull == false)
                                    oLineItemAdditionalCharge.LineItemAdditionalChargeID =
                                        Convert.ToInt32(webdrDataReader["LineItemAdditionalChargeID"]);
                                if (webdrDataReader["AppointmentID"] is System.DBNull == false)
                                    oLineItemAdditionalCharge.AppointmentID = Convert.ToInt32(webdrDataReader["AppointmentID"]);
                                if (webdrDataReader["LineItemID"] is System.DBNull == false)
                                    oLineItemAdditionalCharge.LineItemID = new Guid(webdrDataReader["LineItemID"].ToString());
                                if (webdrDataReader["Description"] is System.DBNull == false)
                                    oLineItemAdditionalCharge.Description = webdrDataReader["Description"].ToString();
                                if (webdrDataReader["Amount"] is System.DBNull == false)
                                    oLineItemAdditionalCharge.Amount = Convert.ToDecimal(webdrDataReader["Amount"]);
                                if (webdrDataReader["QuoteID"] is System.DBNull == false)
                                    oLineItemAdditionalCharge.QuoteID = new Guid(webdrDataReader["QuoteID"].ToString());

                                // One object is added per row read; a line item with no charges
                                // gives an empty list.
                                lstLineItemAdditionalCharges.Add(oLineItemAdditionalCharge);
                            }
                        }
                    }

                    return lstLineItemAdditionalCharges;
                }
            );
        }

        /// <summary>
        /// Returns true on the first row whose value differs from Price, and false when there are
        /// no rows or every row matches. For example, rows 100.0 then 95.5 with Price 100 return
        /// true on the second row. The comparison is exact double equality, so 99.999999 counts as
        /// different from 100.
        /// </summary>
        public override bool WorkOrderPricingAdjusted(Guid LineItemID, double Price)
        {
            return m_oRetry.ExecuteWithRetry(
                conn =>
                {
                    using (var commQuoteSummary = new SqlCommand("GetReturnedUnitsAdjustedPriceByLineItemID", conn))
                    {
                        commQuoteSummary.CommandType = CommandType.StoredProcedure;
                        commQuoteSummary.Parameters.AddWithValue("@LineItemID", LineItemID);

                        using (var dr = commQuoteSummary.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                if (Convert.ToDouble(dr[0]) != Price)
                                {
                                    return true;
                                }
                            }
                        }
                    }
                    return false;
                }
            );            
        }
        //save Quote Date group
        private void SaveQuoteProductGroupDates(clsQuotation oQD,System.Data.SqlClient.SqlConnection pplusConn,System.Data.SqlClient.SqlTransaction trans)
        {
            // Nothing is written unless at least one of the six dates is set. When all are
            // MinValue, an existing QuoteDates row is left as it was rather than cleared.
            if (oQD.StartQuoteDate != DateTime.MinValue ||
                oQD.StartOrderDate != DateTime.MinValue ||
                oQD.StartShipDate != DateTime.MinValue ||
                oQD.StopQuoteDate != DateTime.MinValue ||
                oQD.StopOrderDate != DateTime.MinValue ||
                oQD.StopShipDate != DateTime.MinValue)
            {
                //get existing data
                SqlCommand sqlComQR;
                SqlParameter paramQuoteID;
                // Runs inside the caller's transaction. The select includes ID so that, together
                // with AddWithKey, the table carries the key that SqlCommandBuilder needs to
                // generate UPDATE commands.
                sqlComQR = new SqlCommand("select ID, QuoteID, StartQuoteDate, StartOrderDate, StartShipDate, StopQuoteDate, StopOrderDate, StopShipDate from QuoteDates where QuoteID = @QuoteID", pplusConn, trans);
                paramQuoteID = new SqlParameter("@QuoteID", System.Data.SqlDbType.UniqueIdentifier);
                paramQuoteID.Value = oQD.QuotationID;
                sqlComQR.Parameters.Add(paramQuoteID);
                sqlComQR.CommandType = CommandType.Text;

                //create a dataset to use with table updates
                SqlDataAdapter oDA = new SqlDataAdapter(sqlComQR);
                // AddWithKey loads primary key schema into the filled table, so Update can match
                // the changed row back to its database row.
                oDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

                //let .Net build insert/update/delete commands (If you let .NET create the Command objects at run-time, you don't have to hand code any Command objects.)
                SqlCommandBuilder CommBuild = new SqlCommandBuilder(oDA); //Initializes an instance of the SqlCommandBuilder class.
                oDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey; //should allow both update and insert in same script

                DataSet ds = new DataSet();
                // Only the first row is used below, so at most one QuoteDates row per quote is
                // read or written here.
                oDA.Fill(ds, "QuoteDates");

                DataRow newRow;
                bool bInserted = false;
                // With no row found, a new row holding only QuoteID is built; otherwise the first
                // existing row is edited in place and becomes an UPDATE.
                if (ds.Tables[0].Rows.Count == 0)
                {
                    //insert new QuoteDates record
                    bInserted = true;
                    newRow = ds.Tables[0].NewRow();
                    newRow["QuoteID"] = oQD.QuotationID;
                }
                else
                {
                    //update existing QuoteDates record
                    newRow = ds.Tables[0].Rows[0];
                }

                //move data
                if (oQD.StartQuoteDate != DateTime.MinValue)
                {
                    // A date equal to DateTime.MinValue counts as unset and is written as NULL.
                    // For example, a set StartQuoteDate with a MinValue StopQuoteDate stores
                    // StopQuoteDate as NULL and clears any earlier value.
                    newRow["StartQuoteDate"] = oQD.StartQuoteDate;
                }
                else
                {
                    newRow["StartQuoteDate"] = System.DBNull.Value;
                }

                if (oQD.StartOrderDate != DateTime.MinValue)
                {
                    newRow["StartOrderDate"] = oQD.StartOrderDate;
                }
                else
                {
                    newRow["StartOrderDate"] = System.DBNull.Value;
                }

                if(oQD.StartShipDate != DateTime.MinValue)
                {
                    newRow["StartShipDate"] = oQD.StartShipDate;
                }
                else
                {
                    newRow["StartShipDate"] = System.DBNull.Value;
                }

                if (oQD.StopQuoteDate != DateTime.MinValue)
                {
                    newRow["StopQuoteDate"] = oQD.StopQuoteDate;
                }
                else
                {
                    newRow["StopQuoteDate"] = System.DBNull.Value;
                }

                if (oQD.StopOrderDate != DateTime.MinValue)
                {
                    newRow["StopOrderDate"] = oQD.StopOrderDate;
                }
                else
                {
                    newRow["StopOrderDate"] = System.DBNull.Value;
                }

                if (oQD.StopShipDate != DateTime.MinValue)
                {
                    newRow["StopShipDate"] = oQD.StopShipDate;
                }
                else
                {
                    newRow["StopShipDate"] = System.DBNull.Value;
                }

                if (bInserted)
                {
                    // A row made with NewRow stays detached until added, and only an added row
                    // makes Update issue an INSERT.
                    ds.Tables[0].Rows.Add(newRow);
                }

                // Update the source table.
                oDA.Update(ds, "QuoteDates");
            }
        }

        //saves the special order attachment (only meant for multiples)
        private void SaveQuoteSpecialOrderAttachment(clsQuotation oQD, System.Data.SqlClient.SqlConnection pplusConn, System.Data.SqlClient.SqlTransaction trans)
        {
            //delete all QuoteSpecialOrderAttachment records
            SqlCommand sqlDel = new SqlCommand("delete from QuoteSpecialOrderAttachment where QuoteID = @QuoteID", pplusConn, trans);
            // All of the quote's attachment rows are deleted first, so the save replaces the full
            // set. Because it runs in the caller's transaction, a rollback restores the old rows.
            SqlParameter paramQuoteID = new SqlParameter("@QuoteID", System.Data.SqlDbType.UniqueIdentifier);
            paramQuoteID.Value = oQD.QuotationID;
            sqlDel.Parameters.Add(paramQuoteID);
            sqlDel.CommandType = CommandType.Text;
            sqlDel.ExecuteNonQuery();
                        
            //get existing data
            SqlCommand sqlComQR;
            // `where 1 = 0` returns no rows but still gives the adapter the table schema, which
            // SqlCommandBuilder needs to build the INSERT command.
            sqlComQR = new SqlCommand("select * from QuoteSpecialOrderAttachment where 1 = 0", pplusConn, trans);
            sqlComQR.CommandType = CommandType.Text;

            //create a dataset to use with table updates
            SqlDataAdapter oDA = new SqlDataAdapter(sqlComQR);//Initializes an instance of the SqlDataAdapter class.
            // With no rows loaded, every row added below is new and becomes an INSERT on Update.
            oDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;

            //let .Net build insert/update/delete commands (If you let .NET create the Command objects at run-time, you don't have to hand code any Command objects.)
            SqlCommandBuilder CommBuild = new SqlCommandBuilder(oDA); //Initializes an instance of the SqlCommandBuilder class.
            oDA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey; //should allow both update and insert in same script

            DataSet ds = new DataSet();
            oDA.Fill(ds, "QuoteSpecialOrderAttachment");
            
            // A null file-name array leaves only the delete in effect, so the quote ends up with
            // no attachments.
            if (oQD.SpecialOrderAttachmentFileNameMulti != null)
            {
                // The data array is indexed with the file-name array's index, so it must be at
                // least as long as the name array or an IndexOutOfRangeException is thrown.
                for (int i = 0; i < oQD.SpecialOrderAttachmentFileNameMulti.Length; i++)
                {
                    //insert new QuoteSpecialOrderAttachment record
                    DataRow newRow = ds.Tables["QuoteSpecialOrderAttachment"].NewRow();
                    newRow["QuoteID"] = oQD.QuotationID;
                    newRow["SpecialOrderAttachmentFileName"] = oQD.SpecialOrderAttachmentFileNameMulti[i];
                    newRow["SpecialOrderAttachmentData"] = oQD.SpecialOrderAttachmentDataMulti[i];

                    ds.Tables["QuoteSpecialOrderAttachment"].Rows.Add(newRow);
                }
            }

            // Update the source table.
            oDA.Update(ds, "QuoteSpecialOrderAttachment");
        }

        //saves the special order attachment (only meant for multiples)
        private void SaveLineItemSpecialOrderAttachment(clsLineItem oLI, System.Data.SqlClient.SqlConnection pplusConn, System.Data.SqlClient.SqlTransaction trans)
        {
            //delete all LineItemsSpecialOrderAttachment records
            SqlCommand sqlDel = new SqlCommand("dbo.DeleteLineItemsSpecialOrderAttachment", pplusConn, trans);
            // The delete goes through a stored procedure in the caller's transaction, so the
            // inserts below replace the line item's full attachment set.
            sqlDel.CommandType = CommandType.StoredProcedure;
            sqlDel.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
            sqlDel.ExecuteNonQuery();
                        
            //get existing data
            SqlCommand sqlComQR;
            // As in the quote version, the empty query only supplies the schema for the DataTable.
            sqlComQR = new SqlCommand("select * from LineItemsSpecialOrderAttachment where 1 = 0", pplusConn, trans);
            sqlComQR.CommandType = CommandType.Text;

            //create a dataset to use with table updates
            SqlDataAdapter oDA = new SqlDataAdapter(sqlComQR);

            //let .Net build insert/update/delete commands (If you let .NET create the Command objects at run-time, you don't have to hand code any Command objects.)
            SqlCommandBuilder CommBuild = new SqlCommandBuilder(oDA); //Initializes an instance of the SqlCommandBuilder class.

            DataSet ds = new DataSet();
            oDA.Fill(ds, "LineItemsSpecialOrderAttachment");

            // An UpdateBatchSize of 0 lets the adapter send as many inserts per batch as the
            // server can take. Batching requires the insert command's UpdatedRowSource to be None
            // or OutputParameters, which the command below sets.
            oDA.UpdateBatchSize = 0;

            // Replaces the builder-made INSERT with a stored procedure. Each parameter takes its
            // value from the added row through its SourceColumn mapping.
            oDA.InsertCommand = new SqlCommand("dbo.SaveLineItemSpecialOrderAttachment", pplusConn, trans)
            {
                CommandType = CommandType.StoredProcedure,
                UpdatedRowSource = UpdateRowSource.None
            };
            // The attachment bytes are sent as an Image parameter, while the file name goes as
            // VarChar of size 100.
            oDA.InsertCommand.Parameters.AddRange(new[]
                                                  {
                                                      new SqlParameter("@LineItemID",
                                                                       SqlDbType.UniqueIdentifier, 8,
                                                                       "LineItemID"),
                                                      new SqlParameter("@SpecialOrderAttachmentFileName",
                                                                       SqlDbType.VarChar, 100,
                                                                       "SpecialOrderAttachmentFileName"),
                                                      new SqlParameter("@SpecialOrderAttachmentData",
                                                                       SqlDbType.Image)
                                                  });
            // The constructor overload used for the data parameter takes no source column, so the
            // mapping is set here instead.
            oDA.InsertCommand.Parameters["@SpecialOrderAttachmentData"].SourceColumn =
                "SpecialOrderAttachmentData";

            // A null name array leaves the line item with no attachments after the delete; the
            // data array must be at least as long as the name array.
            if (oLI.SpecialOrderAttachmentFileNameMulti != null)
            {
                for (int i = 0; i < oLI.SpecialOrderAttachmentFileNameMulti.Length; i++)
                {
                    //insert new LineItemsSpecialOrderAttachment record
                    DataRow newRow = ds.Tables["LineItemsSpecialOrderAttachment"].NewRow();
                    newRow["LineItemID"] = oLI.LineItemID;
                    newRow["SpecialOrderAttachmentFileName"] = oLI.SpecialOrderAttachmentFileNameMulti[i];
                    newRow["SpecialOrderAttachmentData"] = oLI.SpecialOrderAttachmentDataMulti[i];

                    ds.Tables["LineItemsSpecialOrderAttachment"].Rows.Add(newRow);
                }
            }

            // Update the source table.
            oDA.Update(ds, "LineItemsSpecialOrderAttachment");
        }

        
        /// <summary>
        /// Save the warranty info for a quote, doesn't create a new quote
        /// </summary>
        /// <param name="Quote">the quote</param>
        /// <param name="pplusConn">open database connection</param>
        /// <param name="trans">the transaction</param>
        private void SaveQuoteWarrantyInfo(clsQuotation Quote, System.Data.SqlClient.SqlConnection pplusConn, System.Data.SqlClient.SqlTransaction trans)
        {

            SqlCommand command;
            SqlParameter param;
            SqlDataAdapter adapter;
            DataSet ds;
            DataRow dr = null;
            bool doAdd = false;
            int WarrantyInfoID = 0;
            #region Save the main warranty info

            // The select comes from QuoteWarrantyInfo.CommandString(true) and is filtered by
            // @QuoteID. The code below reads its ID and QuoteID columns, so the select must return
            // both.
            command = new SqlCommand(QuoteWarrantyInfo.CommandString(true), pplusConn, trans);
            param = new SqlParameter("@QuoteID", System.Data.SqlDbType.UniqueIdentifier);
            param.Value = Quote.QuotationID;
            command.Parameters.Add(param);
            command.CommandTimeout = CommandTimeOut;
            command.CommandType = CommandType.Text;

            adapter = new SqlDataAdapter(command);
            ds = new DataSet();

            SqlCommandBuilder CommBuild = new SqlCommandBuilder(adapter);
            adapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "QuoteWarrantyInfo");

            // When no warranty row exists, a new row holding only QuoteID is built and
            // WarrantyInfoID stays 0. Otherwise the first row is reused and its ID is kept for the
            // line items.
            if (ds.Tables[0].Rows.Count == 0)
            {
                dr = ds.Tables[0].NewRow();
                dr["QuoteID"] = Quote.QuotationID;
                doAdd = true;
            }
            else
            {
                dr = ds.Tables[0].Rows[0];
                WarrantyInfoID = int.Parse(ds.Tables[0].Rows[0]["ID"].ToString());
            }

            // The warranty object copies its values into the row; the row is passed by ref.
            Quote.WarrantyInfo.FillWarrantyInfoRow(ref dr);
            if (doAdd)
            {
                ds.Tables[0].Rows.Add(dr);
            }

            // Inserts the new row or updates the existing one in the caller's transaction.
            adapter.Update(ds, "QuoteWarrantyInfo");

            #endregion

            #region Set the warranty info ID (isn't autoincrement)
            // A newly inserted row's ID is not known yet, so the same adapter refills and reads
            // the ID from the first row. For example, a first save inserts the row, the refill
            // returns ID 42, and 42 is stored on Quote.WarrantyInfo and used as
            // @QuoteWarrantyInfoID below.
            if(WarrantyInfoID == 0)
            {
                ds = new DataSet();
                adapter.Fill(ds, "QuoteWarrantyInfo");
                WarrantyInfoID = int.Parse(ds.Tables[0].Rows[0]["ID"].ToString());
                Quote.WarrantyInfo.ID = WarrantyInfoID;
            }
            #endregion

            #region Save the warranty ine info items
            // Loads the existing line item rows for this warranty info, using the ID from the
            // steps above.
            command = new SqlCommand(QuoteWarrantyLineItem.CommandString(true), pplusConn, trans);
            param = new SqlParameter("@QuoteWarrantyInfoID", System.Data.SqlDbType.Int);
            param.Value = WarrantyInfoID;
            command.Parameters.Add(param);
            command.CommandTimeout = CommandTimeOut;
            command.CommandType = CommandType.Text;

            adapter = new SqlDataAdapter(command);
            ds = new DataSet();

            CommBuild = new SqlCommandBuilder(adapter);
            adapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "QuoteWarrantyInfoLineItems");

            // Maps each kept database ID to its row index in the filled table, so the update loop
            // can find the row for an item with an existing ID.
            Dictionary<int, int> idToIndex = new Dictionary<int, int>();
            #region Delete all the ones that are no longer in the list
            foreach(DataRow row in ds.Tables[0].Rows)
            {
                QuoteWarrantyLineItem temp = new QuoteWarrantyLineItem();
                temp.ID = int.Parse(row["ID"].ToString());

                //if the item is not in the quote's list, delete it
                if(Quote.WarrantyInfo.LineItems.Contains(temp))
                {
                    idToIndex[temp.ID] = ds.Tables[0].Rows.IndexOf(row);
                }
                else
                {
                    // The delete runs as its own SQL command in the same transaction. The DataRow
                    // stays Unchanged in the table, so adapter.Update later leaves it alone.
                    DeleteQuoteWarrantyInfoLineItem(pplusConn, temp.ID, trans);
                }
            }
            #endregion

            #region Insert/update the ones that are in the list
            int i = 0;
            bool doReadBack = false;
            foreach(QuoteWarrantyLineItem WarrantyLineItem in Quote.WarrantyInfo.LineItems)
            {
                doAdd = false;
                // An ID of 0 marks a new item: it gets a new row tied to the warranty info, and a
                // read-back is requested so the item can learn its database ID.
                if(WarrantyLineItem.ID == 0)
                {
                    dr = ds.Tables[0].NewRow();
                    dr["QuoteWarrantyInfoID"] = WarrantyInfoID;
                    doAdd = doReadBack = true;
                }
                else
                {
                    // A non-zero ID must be one of the rows loaded above; an ID missing from the
                    // database throws KeyNotFoundException.
                    i = idToIndex[WarrantyLineItem.ID];
                    dr = ds.Tables[0].Rows[i];
                }

                // The item writes its values into either the new row or the existing row.
                WarrantyLineItem.FillWarrantyInfoLineItemRow(ref dr);
                if(doAdd)
                {
                    ds.Tables[0].Rows.Add(dr);
                }
            }
            #endregion

            // One Update sends INSERTs for added rows and UPDATEs for changed ones.
            adapter.Update(ds, "QuoteWarrantyInfoLineItems");

            if(doReadBack)
            {
                // Runs only when at least one item was new. The list is rebuilt from the database
                // with the same select, so every item is replaced by a fresh object carrying its
                // stored ID.
                Quote.WarrantyInfo.LineItems.Clear();

                // The reader must be closed, as it is after the loop, before any other command
                // runs on this connection.
                SqlDataReader r = command.ExecuteReader();
                while (r.Read())
                {
                    QuoteWarrantyLineItem item = new QuoteWarrantyLineItem();
                    item.LoadWarrantyInfoLineItem(r);
                    Quote.WarrantyInfo.LineItems.Add(item);
                }
                r.Close();
            }
            #endregion
        }

        public override void DeleteQuoteWarrantyInfoLineItem(int ID)
        {
            // Runs the transactional overload inside the retry wrapper, which supplies both the
            // connection and the transaction.
            m_oRetry.ExecuteWithRetry(
                (conn, trans) =>
                {
                    DeleteQuoteWarrantyInfoLineItem(conn, ID, trans);
                }
            );
        }

        /// <summary>
        /// Delete a given quote warranty info line item (from the db)
        /// </summary>
        /// <param name="pplusConn">the connection</param>
        /// <param name="ID">the ID of the row to delete</param>
        /// <param name="trans">the transaction</param>
        private void DeleteQuoteWarrantyInfoLineItem(System.Data.SqlClient.SqlConnection pplusConn, int ID, System.Data.SqlClient.SqlTransaction trans)
        {
            // Deletes one line item row by ID; an ID that matches no row deletes nothing and
            // raises no error.
            using (SqlCommand command = new SqlCommand("delete from QuoteWarrantyInfoLineItems where ID = @ID", pplusConn, trans))
            {
                command.Parameters.AddWithValue("@ID", ID);
                command.CommandTimeout = CommandTimeOut;
                command.ExecuteNonQuery();
            }
        }

        public override bool FindQuoteForWarrantyInfo(string poNumber, out Guid quoteID, out string originalWarrantyInfoOrderNumber)
        {
            // Out parameters cannot be used inside a lambda, so the values are collected in locals
            // and copied out after the retry call.
            Guid quoteIDtemp = Guid.Empty;
            string originalWarrantyInfoOrderNumbertemp = String.Empty;
            bool retVal = m_oRetry.ExecuteWithRetry(
                conn =>
                {
                    using (var command = new SqlCommand("FindQuoteForWarrantyInfo", conn))
                    {
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@PONumber", poNumber);
                        using (var r = command.ExecuteReader())
                        {

                            // Only the first row is read. A row is enough to return true, even
                            // when both of its columns are null and the outputs keep Guid.Empty
                            // and an empty string.
                            if (r.Read())
                            {
                                if (r["QuoteID"] != DBNull.Value)
                                {
                                    quoteIDtemp = (Guid)r["QuoteID"];
                                }
                                if (r["OriginalOrderNumber"] != DBNull.Value)
                                {
                                    originalWarrantyInfoOrderNumbertemp = (string)r["OriginalOrderNumber"];
                                }
                                return true;
                            }
                        }
                    }
                    return false;
                }
            );
            // When no row is found, the caller still gets Guid.Empty and an empty string rather
            // than values left unassigned.
            quoteID = quoteIDtemp;
            originalWarrantyInfoOrderNumber = originalWarrantyInfoOrderNumbertemp;
            return retVal;
        }

        public override Guid FindQuoteByDesignName(string DesignName, bool SetReadOnly)
        {
            // Returns Guid.Empty when the procedure returns no row or a null QuoteID; when there
            // are several rows, only the first is used.
            return m_oRetry.ExecuteWithRetry(
                conn =>
                {
                    Guid retVal = Guid.Empty;

                    using (var command = new SqlCommand("FindQuoteByDesignName", conn))
                    {
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.AddWithValue("@DesignName", DesignName);
                        using (var r = command.ExecuteReader())
                        {

                            if (r.Read())
                            {
                                // In the data access version, SetReadOnly has no effect.
                                if (r["QuoteID"] != DBNull.Value)
                                {
                                    retVal = (Guid)r["QuoteID"];                                    
                                }
                            }
                        }
                    }
                    return retVal;
                }
            );
        }

        public override string LoadEDIString(Guid lineItemID)
        {
            // Runs the overload that takes a connection inside the retry wrapper, so a transient
            // failure repeats the whole load.
            return m_oRetry.ExecuteWithRetry(
                conn =>
                {
                    return LoadEDIString(lineItemID, conn);
                }
            );
        }
    }
}
