/*
 * Writes a quotation's touch-quote data and the touch-quote, build and 360 configuration data of
 * its line items to SQL Server, using stored procedures and inline SQL on a connection and
 * transaction the caller supplies. The collection savers share one pattern: each item is saved in
 * turn, any id the database returns is written back onto the item, the ids are joined into a
 * comma-separated list, and a matching delete procedure is then called with the owner's id and
 * that list. The single-record savers either write the record or delete it, depending on whether
 * the in-memory object holds data. Only the product-category save is public; it runs inside
 * m_oRetry.ExecuteWithRetry, which supplies the connection and transaction.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Linq;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Update Quotations
        /// <summary>
        /// Saves each line group of the quote's touch-quote data, then calls DeleteLineGroups with
        /// the ids of every group just saved; nothing runs when TouchQuote is null. The delete must
        /// come after the loop so that ids newly assigned by SaveQuoteLineGroups are already in the
        /// list.
        /// </summary>
        private void SaveTouchQuoteLineGroups(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oQD.TouchQuote != null)
            {
                string ids = string.Empty;
                foreach (TouchQuoteLineGroup oGroup in oQD.TouchQuote.LineGroups)
                {
                    using (var oComm = new SqlCommand("SaveQuoteLineGroups", pplusConn, trans))
                    {
                        oComm.CommandType = CommandType.StoredProcedure;
                        // A group with an empty Guid has not been saved yet, so it is sent as NULL
                        // rather than as the all-zero Guid; the id the procedure returns then
                        // replaces it below.
                        if (oGroup.ID == System.Guid.Empty) oComm.Parameters.AddWithValue("@GroupID", DBNull.Value); else oComm.Parameters.AddWithValue("@GroupID", oGroup.ID);
                        oComm.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);
                        oComm.Parameters.AddWithValue("@GroupName", oGroup.Name);
                        oComm.Parameters.AddWithValue("@GroupOrder", oGroup.Order);
                        // Zero or negative category ids, empty source ids and a null brand are all
                        // stored as NULL, so an unset value never reaches the database as 0 or as
                        // an empty Guid.
                        if (oGroup.WBCCategoryID > 0) oComm.Parameters.AddWithValue("@WBCProductCategory", oGroup.WBCCategoryID); else oComm.Parameters.AddWithValue("@WBCProductCategory", DBNull.Value);
                        if (oGroup.SourceID != System.Guid.Empty) oComm.Parameters.AddWithValue("@SourceGroupID", oGroup.SourceID); else oComm.Parameters.AddWithValue("@SourceGroupID", DBNull.Value);
                        if (oGroup.BrandID != null) oComm.Parameters.AddWithValue("@BrandID", oGroup.BrandID); else oComm.Parameters.AddWithValue("@BrandID", DBNull.Value);
                        var NewID = oComm.ExecuteScalar();
                        // The scalar is parsed as a Guid through its string form. When it is null
                        // the group keeps its current ID, which is still added to the list below.
                        if (NewID != null) oGroup.ID = new Guid(NewID.ToString());
                        // For groups with ids A and B the list grows to "A,B,". The trailing comma
                        // is trimmed after the loop.
                        ids += oGroup.ID.ToString() + ",";
                    }
                }
                // If there are no groups the list stays empty, and DeleteLineGroups is still
                // called with an empty string.
                if (ids.Length > 0) ids = ids.Substring(0, ids.Length - 1);
                DeleteTouchQuoteLineGroups(oQD.QuotationID, pplusConn, ids, trans);

            }
        }

        /// <summary>
        /// Public entry point. The lambda passes the connection and transaction from the retry
        /// helper to the private overload, so every save and the final delete run together on each
        /// attempt.
        /// </summary>
        public override void SaveTouchQuoteProductCategories(Guid quoteID, TouchQuoteProductCategories categories)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) => SaveTouchQuoteProductCategories(quoteID, categories, conn, trans));
        }

        /// <summary>
        /// Saves each product category mapping of a quote and then calls
        /// DeleteWBCProductCategoryToQuoteMappings with the ids that were saved. A null categories
        /// collection skips both steps.
        /// </summary>
        private void SaveTouchQuoteProductCategories(Guid quoteID, TouchQuoteProductCategories categories, SqlConnection FENMEROConnection, SqlTransaction trans)
        {
            if (categories != null)
            {
                string ids = string.Empty;
                foreach (TouchQuoteProductCategory oPC in categories)
                {
                    var oComm = new SqlCommand("SaveWBCProductCategoryToQuoteMappings", FENMEROConnection, trans)
                    {
                        CommandType = CommandType.StoredProcedure
                    };
                    oComm.Parameters.AddWithValue("@MappingID", oPC.ID);
                    oComm.Parameters.AddWithValue("@QuoteID", quoteID);
                    // The category is sent as an Int32 produced by Convert.ToInt32.
                    oComm.Parameters.AddWithValue("@ProductCategory", Convert.ToInt32(oPC.Category));
                    var NewID = oComm.ExecuteScalar();
                    if (NewID != null)
                    {
                        // Only a positive returned id replaces the mapping's ID. For example, a
                        // mapping with ID 12 whose call returns 0 keeps 12, and 12 goes into the
                        // list.
                        if (Convert.ToInt32(NewID) > 0) oPC.ID = Convert.ToInt32(NewID);
                    }
                    ids += oPC.ID.ToString() + ",";
                }
                // The trailing comma is removed, so "12,15," becomes "12,15". With no categories
                // an empty string is passed to the delete procedure.
                if (ids.Length > 0) ids = ids.Substring(0, ids.Length - 1);
                DeleteTouchQuoteProductCategroies(quoteID, FENMEROConnection, ids, trans);
            }
        }

        /// <summary>
        /// Passes the quote id and the comma-separated list of mapping ids to
        /// DeleteWBCProductCategoryToQuoteMappings inside the caller's transaction.
        /// </summary>
        private void DeleteTouchQuoteProductCategroies(Guid QuoteID, SqlConnection FENMEROConnection, string IDs, SqlTransaction trans)
        {
            var oComm = new SqlCommand("DeleteWBCProductCategoryToQuoteMappings", FENMEROConnection, trans);
            oComm.Parameters.AddWithValue("@QuoteID", QuoteID);
            oComm.Parameters.AddWithValue("@IDs", IDs);
            oComm.CommandType = CommandType.StoredProcedure;
            oComm.ExecuteNonQuery();
        }

        /// <summary>
        /// Passes the quote id and an id list to DeleteQuoteLineOptions. Unlike the other delete
        /// helpers here, this command is built without a transaction.
        /// </summary>
        private void DeleteTouchQuoteLineOptions(Guid QuoteID, SqlConnection pplusConn, string IDs)
        {
            using (var oComm = new SqlCommand("DeleteQuoteLineOptions", pplusConn))
            {
                oComm.Parameters.AddWithValue("@QuoteID", QuoteID);
                oComm.Parameters.AddWithValue("@IDs", IDs);
                oComm.CommandType = CommandType.StoredProcedure;
                oComm.ExecuteNonQuery();
            }
        }
        /// <summary>
        /// Called by SaveTouchQuoteLineGroups after all groups are saved, with the quote id and the
        /// joined group ids, inside the same transaction.
        /// </summary>
        private void DeleteTouchQuoteLineGroups(Guid QuoteID, SqlConnection pplusConn, string IDs, SqlTransaction trans)
        {
            using (var oComm = new SqlCommand("DeleteLineGroups", pplusConn, trans))
            {
                oComm.Parameters.AddWithValue("@QuoteID", QuoteID);
                oComm.Parameters.AddWithValue("@IDs", IDs);
                oComm.CommandType = CommandType.StoredProcedure;
                oComm.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Called by SaveLineItemMasterTouchQuoteTakeoffData with the line item master id and the
        /// comma-separated ids of the takeoff rows just saved.
        /// </summary>
        private void DeleteLineItemMasterTouchQuoteTakeoffData(Guid lineitemMasterID, SqlConnection pplusConn, string IDs, SqlTransaction trans)
        {
            using (var oComm = new SqlCommand("DeleteLineItemMasterTakeoffData", pplusConn, trans))
            {
                oComm.Parameters.AddWithValue("@LineItemMasterID", lineitemMasterID);
                oComm.Parameters.AddWithValue("@IDs", IDs);
                oComm.CommandType = CommandType.StoredProcedure;
                oComm.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Takes no id list: the procedure gets only the line item master id. It is used when the
        /// touch-quote data reports no data.
        /// </summary>
        private void DeleteLineItemMasterTouchQuoteTabletInformationData(Guid lineitemMasterID, SqlConnection pplusConn, SqlTransaction trans)
        {
            using (var oComm = new SqlCommand("DeleteLineItemMasterTabletInformation", pplusConn, trans))
            {
                oComm.Parameters.AddWithValue("@LineItemMasterID", lineitemMasterID);
                oComm.CommandType = CommandType.StoredProcedure;
                oComm.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Runs an inline DELETE that removes every QuoteAttachments row for the line item master.
        /// It has no transaction and no id list, so no attachment rows are kept.
        /// </summary>
        private void DeleteLineItemMasterAttachments(Guid lineitemMasterID, SqlConnection pplusConn)
        {
            using (var oComm = new SqlCommand("DELETE FROM QuoteAttachments WHERE LineItemMasterID = @LineItemMasterID", pplusConn))
            {
                oComm.Parameters.AddWithValue("@LineItemMasterID", lineitemMasterID);
                oComm.CommandType = CommandType.Text;
                oComm.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Saves each takeoff value of the line item master and then calls the takeoff delete
        /// procedure with the saved ids. oIM.TouchQuote and its TakeoffData must not be null,
        /// because neither is checked.
        /// </summary>
        private void SaveLineItemMasterTouchQuoteTakeoffData(clsLineItemMaster oIM, SqlConnection pplusConn, SqlTransaction trans)
        {
            string TakeOffDataIDs = string.Empty;
            foreach (TouchQuoteLineItemMasterTakeoffData oTD in oIM.TouchQuote.TakeoffData)
            {
                using (var oComm = new SqlCommand("SaveLineItemMasterTakeoffData", pplusConn, trans))
                {
                    oComm.CommandType = CommandType.StoredProcedure;
                    oComm.Parameters.AddWithValue("@TakeoffDataID", oTD.ID);
                    oComm.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);
                    oComm.Parameters.AddWithValue("@Name", oTD.Name);
                    oComm.Parameters.AddWithValue("@NumericValue", oTD.NumericValue);
                    // An empty or null string value is stored as NULL. NumericValue is always sent
                    // as it is.
                    if (!string.IsNullOrEmpty(oTD.StringValue)) oComm.Parameters.AddWithValue("@StringValue", oTD.StringValue); else oComm.Parameters.AddWithValue("@StringValue", DBNull.Value);
                    var NewID = oComm.ExecuteScalar();
                    // As with the product categories, only a positive returned id overwrites
                    // oTD.ID; otherwise the current ID is added to the list.
                    if (NewID != null) if (Convert.ToInt32(NewID) > 0) oTD.ID = Convert.ToInt32(NewID);
                    TakeOffDataIDs += oTD.ID.ToString() + ",";
                }
            }
            // With no takeoff rows the list stays empty, and the delete procedure still runs with
            // the line item master id and an empty string.
            if (TakeOffDataIDs.Length > 0) TakeOffDataIDs = TakeOffDataIDs.Substring(0, TakeOffDataIDs.Length - 1);
            DeleteLineItemMasterTouchQuoteTakeoffData(oIM.LineItemMasterID, pplusConn, TakeOffDataIDs, trans);

        }

        /// <summary>
        /// Writes the tablet information for one line item master when HasData() is true; otherwise
        /// it calls the delete procedure for that line item master. Both paths use the caller's
        /// transaction.
        /// </summary>
        private void SaveLineItemMasterTouchQuoteTabletInformation(clsLineItemMaster oIM, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oIM.TouchQuote.HasData())
            {
                using (var oComm = new SqlCommand("SaveLineItemMasterTabletInformation", pplusConn, trans))
                {
                    oComm.CommandType = CommandType.StoredProcedure;
                    oComm.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);
                    // Each optional field below follows one rule: an empty string, a value of zero
                    // or less, or an empty Guid is sent as NULL. For example, a LineNumber of 0 is
                    // stored as NULL, not 0.
                    if (!string.IsNullOrEmpty(oIM.TouchQuote.TabletInformation.Location)) oComm.Parameters.AddWithValue("@Location", oIM.TouchQuote.TabletInformation.Location);
                    else oComm.Parameters.AddWithValue("@Location", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.ManufacturerBrandID > 0) oComm.Parameters.AddWithValue("@ManufacturerBrandID", oIM.TouchQuote.TabletInformation.ManufacturerBrandID);
                    else oComm.Parameters.AddWithValue("@ManufacturerBrandID", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.OpeningCondition > 0) oComm.Parameters.AddWithValue("@OpeningCondition", oIM.TouchQuote.TabletInformation.OpeningCondition);
                    else oComm.Parameters.AddWithValue("@OpeningCondition", DBNull.Value);
                    if (!string.IsNullOrEmpty(oIM.TouchQuote.TabletInformation.OpeningConditionText)) oComm.Parameters.AddWithValue("@OpeningConditionText", oIM.TouchQuote.TabletInformation.OpeningConditionText);
                    else oComm.Parameters.AddWithValue("@OpeningConditionText", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.QuoteLineGroupID != Guid.Empty) oComm.Parameters.AddWithValue("@QuoteLineGroupID", oIM.TouchQuote.TabletInformation.QuoteLineGroupID);
                    else oComm.Parameters.AddWithValue("@QuoteLineGroupID", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.QuoteLineOptionID != Guid.Empty) oComm.Parameters.AddWithValue("@QuoteLineOptionID", oIM.TouchQuote.TabletInformation.QuoteLineOptionID);
                    else oComm.Parameters.AddWithValue("@QuoteLineOptionID", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.WBCProductCategory > 0) oComm.Parameters.AddWithValue("@WBCProductCategory", oIM.TouchQuote.TabletInformation.WBCProductCategory);
                    else oComm.Parameters.AddWithValue("@WBCProductCategory", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.WBCProductType > 0) oComm.Parameters.AddWithValue("@WBCProductType", oIM.TouchQuote.TabletInformation.WBCProductType);
                    else oComm.Parameters.AddWithValue("@WBCProductType", DBNull.Value);
                    if (!string.IsNullOrEmpty(oIM.TouchQuote.TabletInformation.WBCProductTypeText)) oComm.Parameters.AddWithValue("@WBCProductTypeText", oIM.TouchQuote.TabletInformation.WBCProductTypeText);
                    else oComm.Parameters.AddWithValue("@WBCProductTypeText", DBNull.Value);
                    if (!string.IsNullOrEmpty(oIM.TouchQuote.TabletInformation.ItemName)) oComm.Parameters.AddWithValue("@ItemName", oIM.TouchQuote.TabletInformation.ItemName);
                    else oComm.Parameters.AddWithValue("@ItemName", DBNull.Value);
                    if (oIM.TouchQuote.TabletInformation.LineNumber > 0) oComm.Parameters.AddWithValue("@LineNumber", oIM.TouchQuote.TabletInformation.LineNumber);
                    else oComm.Parameters.AddWithValue("@LineNumber", DBNull.Value);
                    // Both branches add the same eight assessment parameters, so the procedure
                    // always receives the same set, filled with values or with NULL. They use
                    // explicit SqlDbType types, so a DBNull value still has a declared
                    // UniqueIdentifier, Int or VarBinary type.
                    if (oIM.TouchQuote.HasAssessmentUnitConfiguration())
                    {
                        oComm.Parameters.Add("@AssessmentConfiguratorID", SqlDbType.UniqueIdentifier).Value = oIM.TouchQuote.AssessmentConfiguratorID;
                        oComm.Parameters.Add("@AssessmentConfiguratorVersion", SqlDbType.UniqueIdentifier).Value = oIM.TouchQuote.AssessmentConfiguratorVersion;
                        oComm.Parameters.Add("@AssessmentPKVersion", SqlDbType.Int).Value = oIM.TouchQuote.AssessmentProductKnowledgeVer;
                        oComm.Parameters.Add("@AssessmentBrandID", SqlDbType.Int).Value = oIM.TouchQuote.AssessmentBrandID;
                        oComm.Parameters.Add("@AssessmentPKCultureID", SqlDbType.Int).Value = oIM.TouchQuote.AssessmentPKCultureID;
                        // The unit configuration is passed in its native form as VarBinary, with
                        // no conversion in this method.
                        oComm.Parameters.Add("@AssessmentUnitConfigurationComp", SqlDbType.VarBinary).Value = oIM.TouchQuote.AssessmentUnitConfigurationNative;
                        // The stacked configuration is optional even when a unit configuration
                        // exists, so it gets its own check and is NULL when absent.
                        if (oIM.TouchQuote.HasAssessmentStackedUnitConfiguration())
                        {
                            oComm.Parameters.Add("@AssessmentStackedUnitConfigurationComp", SqlDbType.VarBinary).Value = oIM.TouchQuote.AssessmentStackedUnitConfigurationNative;
                        }
                        else
                        {
                            oComm.Parameters.Add("@AssessmentStackedUnitConfigurationComp", SqlDbType.VarBinary).Value = DBNull.Value;
                        }

                        oComm.Parameters.Add("@ProductId", SqlDbType.Int).Value = oIM.TouchQuote.ProductId;
                    }
                    else
                    {
                        oComm.Parameters.Add("@AssessmentConfiguratorID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
                        oComm.Parameters.Add("@AssessmentConfiguratorVersion", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
                        oComm.Parameters.Add("@AssessmentPKVersion", SqlDbType.Int).Value = DBNull.Value;
                        oComm.Parameters.Add("@AssessmentBrandID", SqlDbType.Int).Value = DBNull.Value;
                        oComm.Parameters.Add("@AssessmentPKCultureID", SqlDbType.Int).Value = DBNull.Value;
                        oComm.Parameters.Add("@AssessmentUnitConfigurationComp", SqlDbType.VarBinary).Value = DBNull.Value;
                        oComm.Parameters.Add("@AssessmentStackedUnitConfigurationComp", SqlDbType.VarBinary).Value = DBNull.Value;
                        oComm.Parameters.Add("@ProductId", SqlDbType.Int).Value = DBNull.Value;
                    }
                    if (oIM.TouchQuote.HasAssessmentMismatches())
                    {
                        // Mismatches are serialized to a string and compressed with Zip.ZipData
                        // before being stored as VarBinary. When there are none, the parameter is
                        // NULL.
                        string ss = oIM.TouchQuote.AssessmentMismatches.GetSerialization();
                        oComm.Parameters.Add("@AssessmentMismatchesComp", SqlDbType.VarBinary).Value = CommonLibrary.Zip.ZipData(ss);
                    }
                    else
                    {
                        oComm.Parameters.Add("@AssessmentMismatchesComp", SqlDbType.VarBinary).Value = DBNull.Value;
                    }
                    if (oIM.TouchQuote.HasAssessmentGrid())
                    {
                        // The assessment grid is handled in the same way: serialized, zipped and
                        // sent as VarBinary, or NULL when absent.
                        string ss = oIM.TouchQuote.AssessmentGrid.GetSerialization();
                        oComm.Parameters.Add("@AssessmentGridComp", SqlDbType.VarBinary).Value = CommonLibrary.Zip.ZipData(ss);
                    }
                    else
                    {
                        oComm.Parameters.Add("@AssessmentGridComp", SqlDbType.VarBinary).Value = DBNull.Value;
                    }
                    oComm.ExecuteNonQuery();
                }
            }
            else
            {
                DeleteLineItemMasterTouchQuoteTabletInformationData(oIM.LineItemMasterID, pplusConn, trans);
            }
        }
        /// <summary>
        /// Keeps at most one LineItemMasterMyBuild row per line item master. When MyBuild has no
        /// data the row is deleted; otherwise it is updated if it exists and inserted if not, in
        /// one batch. The command is created from the connection and enlisted in the caller's
        /// transaction, and it runs as plain text.
        /// </summary>
        private void SaveLineItemMasterMyBuildInformation(clsLineItemMaster oIM, SqlConnection pplusConn, SqlTransaction trans)
        {
            using (var oComm = pplusConn.CreateCommand())
            {
                oComm.Transaction = trans;
                // @LineItemMasterID is added before the branch because both the DELETE and the
                // upsert statements use it.
                oComm.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);
                if (!oIM.MyBuild.HasData())
                {
                    oComm.CommandText = "DELETE FROM LineItemMasterMyBuild WHERE LineItemMasterID = @LineItemMasterID";
                }
                else
                {
                    // The IF EXISTS check and the UPDATE or INSERT run as one batch, so one round
                    // trip covers both a new row and an existing one.
                    oComm.CommandText = "IF EXISTS (SELECT 1 FROM LineItemMasterMyBuild WHERE LineItemMasterID = @LineItemMasterID) "
                                     + "BEGIN "
                                     + "UPDATE LineItemMasterMyBuild SET MyBuildLineID=@MyBuildLineID,MyBuildData=@MyBuildData WHERE LineItemMasterID = @LineItemMasterID "
                                     + "END "
                                     + "ELSE "
                                     + "BEGIN "
                                     + "INSERT LineItemMasterMyBuild (LineItemMasterID, MyBuildLineID,MyBuildData) VALUES (@LineItemMasterID, @MyBuildLineID,@MyBuildData) "
                                     + "END";
                    oComm.Parameters.AddWithValue("@MyBuildLineID", oIM.MyBuild.MyBuildLineID);
                    // The build data is passed in its native form through AddWithValue, so its SQL
                    // type comes from the runtime type of MyBuildDataNative.
                    oComm.Parameters.AddWithValue("@MyBuildData", oIM.MyBuild.MyBuildDataNative);
                }
                oComm.ExecuteNonQuery();
            }
        }
        /// <summary>
        /// Keeps the 360 configuration XML row of a line item master in step with i360LineXML, in
        /// the same delete-or-upsert way as the MyBuild saver. A null or empty XML string deletes
        /// the row, and any other value updates the existing row or inserts a new one.
        /// </summary>
        private void SaveLineItemMaster360LineInformation(clsLineItemMaster oIM, SqlConnection pplusConn, SqlTransaction trans)
        {
            using (var oComm = pplusConn.CreateCommand())
            {
                oComm.Transaction = trans;
                oComm.Parameters.AddWithValue("@LineItemMasterID", oIM.LineItemMasterID);
                if (string.IsNullOrEmpty(oIM.i360LineXML))
                {
                    oComm.CommandText = "DELETE FROM LineItemMasterProductConfigurator360XML WHERE LineItemMasterID = @LineItemMasterID";
                }
                else
                {
                    oComm.CommandText = "IF EXISTS (SELECT 1 FROM LineItemMasterProductConfigurator360XML WHERE LineItemMasterID = @LineItemMasterID) "
                                     + "BEGIN "
                                     + "UPDATE LineItemMasterProductConfigurator360XML SET ProductConfigurator360XML=@ProductConfigurator360XML,ConfiguratorVersion=@ConfiguratorVersion,ConfigurationVersion=@ConfigurationVersion,ConfigurationName=@ConfigurationName WHERE LineItemMasterID = @LineItemMasterID "
                                     + "END "
                                     + "ELSE "
                                     + "BEGIN "
                                     + "INSERT LineItemMasterProductConfigurator360XML (LineItemMasterID,ProductConfigurator360XML,ConfiguratorVersion,ConfigurationVersion,ConfigurationName) VALUES (@LineItemMasterID,@ProductConfigurator360XML,@ConfiguratorVersion,@ConfigurationVersion,@ConfigurationName) "
                                     + "END";
                    // The three version and name values are written only together with the XML.
                    // When the XML is empty they are not saved, because the whole row is deleted.
                    oComm.Parameters.AddWithValue("@ProductConfigurator360XML", oIM.i360LineXML);
                    oComm.Parameters.AddWithValue("@ConfiguratorVersion", oIM.i360ConfiguratorVersion);
                    oComm.Parameters.AddWithValue("@ConfigurationVersion", oIM.i360ConfigurationVersion);
                    oComm.Parameters.AddWithValue("@ConfigurationName", oIM.i360ConfigurationName);

                }
                oComm.ExecuteNonQuery();

            }
        }
        #endregion
    }
}
