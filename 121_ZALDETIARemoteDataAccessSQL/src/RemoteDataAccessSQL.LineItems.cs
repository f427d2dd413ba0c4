/*
 * Loads a quote's line item masters and their child lines, and deletes or reads credit memos and
 * client notes, running every database call through the m_oRetry wrapper. The public
 * GetAllLineItemMasters picks a loader from the quote's row schema version. The V2 loader runs a
 * fixed series of steps inside one retried callback, and a progress marker lets a retry resume
 * after the last finished step. Once the callback returns, stock unit descriptions and defaults
 * are applied to the loaded lines. Two-step quotes can keep customer pricing in ExtraFields slots
 * 10 and 11, which the TwoStep helpers copy in either direction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL
    {
        #region quote line item reads

        /// <summary>
        /// Gets all lines of a quote. In the Base context unit drawings are not loaded.
        /// </summary>
        public override LineItemMasterList GetAllLineItemMasters(Guid QuoteID)
        {
            // Drawings are skipped only when Context is Base; in every other context the default
            // options are used, so drawings load and nothing else about loading changes.
            return GetAllLineItemMasters(QuoteID, new LineLoadingOptions { SkipLoadingUnitDrawings = Context == RemoteDataAccessSQLContext.Base });
        }

        #region private fxns for GetAllLineItemMastersV1

        /// <summary>
        /// Returns the quote's masters in the order the chosen loader produces them. Unit
        /// configurations are loaded at the end of this method, after the loader has returned, so
        /// they are not part of any retried database work.
        /// </summary>
        public override LineItemMasterList GetAllLineItemMasters(Guid quoteID, LineLoadingOptions loadingOptions)
        {
            string cmdString;

            LineItemMasterList rc = new LineItemMasterList();

            // Pre-condition
            loadingOptions = loadingOptions ?? new LineLoadingOptions();
            // The loader is chosen from the quote's row schema version. VersionOne quotes go through the
            // bulk V2 loader, and all other versions load each line one at a time.
            var eQuoteRowSchemaVersion = GetQuoteSchemaVersion(quoteID);

            if (eQuoteRowSchemaVersion == QuoteRowSchemaVersions.VersionOne)
            {
                // The V2 loader applies SkipLoadingUnitDrawings itself, and the unit configuration
                // step below still runs for its result.
                rc = GetAllLineItemMastersV2(quoteID, loadingOptions);
            }
            else
            {
                // The callback can run more than once, so everything it builds has to start fresh
                // on each attempt.
                m_oRetry.ExecuteWithRetry((conn) =>
                {
                    // A new list is created on each attempt, so lines added before a failed
                    // attempt do not appear twice in the result after the retry.
                    rc = new LineItemMasterList();

                    cmdString = "dbo.GetAllLineItemMasters";

                    using (SqlCommand oCmd = new SqlCommand(cmdString, conn))
                    {
                        oCmd.CommandTimeout = CommandTimeOut;
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.Parameters.AddWithValue("@QuoteID", quoteID);

                        using (var reader = oCmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // Column 0 of each row is taken as the master's Guid. That id, the
                                // loading options and the schema version are passed to
                                // LoadLineItemMaster, which builds the full master for that row.
                                rc.Add(LoadLineItemMaster(reader.GetGuid(0),
                                                          loadingOptions,
                                                          eQuoteRowSchemaVersion));
                            }
                        }
                    }
                });
            }

            // Post-condition

            if (loadingOptions.LoadUnitConfigurations)
            {
                foreach (clsLineItemMaster lineItemMaster in rc)
                {
                    // Runs on the final list, whichever loader built it. It runs only when the
                    // caller asks for unit configurations.
                    lineItemMaster.EnsureUnitConfigurationLoaded(true);
                }
            }

            return rc;
        }

        /// <summary>
        /// Copies known extra fields out to the customer price fields
        /// </summary>
        private static void TwoStepCopyExtraFieldsToCustomerPrices(LineItemMasterList lineItemMasterList)
        {
            // Walks every line of every master, including nested children at any depth, without
            // recursion. It restores customer price and markup values that were stored as strings
            // in ExtraFields slots 10 and 11.
            foreach (clsLineItemMaster lineItemMaster in lineItemMasterList)
            {
                Stack<clsLineItem> processing = new Stack<clsLineItem>(); //use a stack to preserve foreach order

                foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                    processing.Push(lineItem);

                // Each popped line is handled, and then its children are pushed, so the loop ends
                // only when the whole tree under the master has been visited.
                while (processing.Count > 0)
                {
                    clsLineItem oSUModule = processing.Pop();

                    if (!String.IsNullOrEmpty((String)oSUModule.ExtraFields[10]))
                    {
                        oSUModule.CustomerPrice = Convert.ToDouble(oSUModule.ExtraFields[10]);
                        oSUModule.CustomerExtendedPrice = oSUModule.CustomerPrice * oSUModule.Quantity;
                    }

                    // Slot 11 holds the markup percentage as text, and only a non-empty value
                    // replaces MarkupPct.
                    if (!String.IsNullOrEmpty((string)oSUModule.ExtraFields[11]))
                    {
                        oSUModule.MarkupPct = Convert.ToDouble(oSUModule.ExtraFields[11]);
                    }

                    // Children go onto the same stack, so sub-lines below sub-lines are handled in
                    // the same loop.
                    foreach (clsLineItem child in oSUModule.LineItems)
                        processing.Push(child);
                }
            }
        }

        /// <summary>
        /// Does the reverse of TwoStepCopyExtraFieldsToCustomerPrices for one master tree. It saves
        /// the current customer price and markup into ExtraFields 10 and 11, then replaces them
        /// with the two-step values.
        /// </summary>
        private void TwoStepCopyCustomerPricesToExtraFields(clsLineItemMaster lineItemMaster)
        {
            Stack<clsLineItem> processing = new Stack<clsLineItem>(); //use a stack to preserve foreach order

            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
                processing.Push(lineItem);

            while (processing.Count > 0)
            {
                clsLineItem oSUModule = processing.Pop();

                // The saving must happen before the overwrite below, or the customer values would
                // be lost. ToString uses the current culture, the same culture the reverse copy
                // parses with.
                oSUModule.ExtraFields[10] = oSUModule.CustomerPrice.ToString();
                oSUModule.ExtraFields[11] = oSUModule.MarkupPct.ToString();

                // After the swap, the customer fields hold the two-step price, extended price and
                // markup. The displaced customer figures exist only in the ExtraFields slots.
                oSUModule.CustomerPrice = oSUModule.TwoStepPrice;
                oSUModule.CustomerExtendedPrice = oSUModule.TwoStepExtendedPrice;
                // The markup passes through a string and back into a double before it is stored.
                oSUModule.MarkupPct = Convert.ToDouble(oSUModule.TwoStepMarkupPct.ToString());

                foreach (clsLineItem child in oSUModule.LineItems)
                    processing.Push(child);
            }
        }

        /// <summary>
        /// Checks to see whether or not the quote is a 2-step quote
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn">the Paradigm Plus connection</param>
        /// <param name="trans">A transaction to use (or null if not there)</param>
        /// <returns>true if quote is 2-step, false otherwise</returns>
        private bool IsQuoteTwoStep(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // A quote counts as two-step only when its QuoteType is 1. When no quote row matches,
            // ExecuteScalar returns null; a NULL column arrives as DBNull. Both give false, as
            // does any other type value.
            const string GETQUOTETYPE_STRING = "SELECT QuoteType FROM Quotes WHERE QuoteID=@QuoteID";
            bool isTwoStep = false;

            // The command joins the caller's transaction when one is given. A null trans runs it
            // outside any transaction, which is how the V2 loader calls it.
            using (SqlCommand cmd = new SqlCommand(GETQUOTETYPE_STRING, pplusConn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);

                object oSPRC = cmd.ExecuteScalar();

                isTwoStep = (oSPRC != null && oSPRC != DBNull.Value && Convert.ToInt32(oSPRC) == 1);
            }

            return isTwoStep;
        }


        /// <summary>
        /// Checks to see whether or not the LIM is a 2-step LIM
        /// </summary>
        private bool IsLIMOnATwoStepQuote(Guid lineItemMasterID, SqlConnection conn)
        {
            // Reaches the quote through the master's QuoteID, so only the master id is needed. No
            // matching master, or a NULL type, gives false, the same as IsQuoteTwoStep.
            const string GETQUOTETYPE_STRING = "SELECT Q.QuoteType FROM Quotes Q JOIN LineItemMaster LIM ON Q.QuoteID = LIM.QuoteID WHERE LIM.LineItemMasterID=@LineItemMasterID";
            bool isTwoStep = false;

            using (SqlCommand cmd = new SqlCommand(GETQUOTETYPE_STRING, conn))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.Text;
                cmd.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);

                object oSPRC = cmd.ExecuteScalar();

                isTwoStep = (oSPRC != null && oSPRC != DBNull.Value && Convert.ToInt32(oSPRC) == 1);
            }

            return isTwoStep;
        }
        #endregion
        #endregion


        #region Credit Memo

        public override void DeleteCreditMemo(Guid ID)
        {
            // The delete runs on the connection and transaction that the retry wrapper supplies.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd2 = new SqlCommand("dbo.DeleteCreditMemo", conn, trans))
                {
                    cmd2.CommandType = CommandType.StoredProcedure;
                    cmd2.Parameters.AddWithValue("@ID", ID);
                    cmd2.ExecuteNonQuery();
                }
            });

            // The ERP delete message is sent only after the stored procedure call returns without
            // throwing, and only when an AppConfig exists with discount and charge sync turned on.
            // The key and the resource path are both built from the memo's ID.
            if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
            {
                SendDeleteMessage(CommonLibrary.SeparationMode.ApiMessageKeyType.CreditMemoID, ID.ToString(), "fenmero/v1/creditmemo/" + ID.ToString());
            }
        }

        public override CreditMemo GetCreditMemo(Guid ID)
        {
            // Returns whatever the callback returns. If no row matches, the caller gets a fresh
            // CreditMemo whose fields are left as its constructor made them, not null, so callers
            // cannot tell a missing memo by a null check.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                CreditMemo oCreditMemo = new CreditMemo();
                using (SqlCommand cmd = new SqlCommand("dbo.GetCreditMemo", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@CreditMemoID", ID);

                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        if (rdr.Read())
                        {
                            // CreditMemoID is taken from the argument, not from the row.
                            oCreditMemo.CreditMemoID = ID;
                            // ClientID, Amount, DateEntered and EnteredBy are read without a
                            // DBNull check, so a NULL in any of them makes the cast or conversion
                            // throw. Description, QuoteID, Status and CreditMemoTypeID are set
                            // only when the column holds a value.
                            oCreditMemo.ClientID = (Guid)rdr["ClientID"];
                            oCreditMemo.Amount = Convert.ToDouble(rdr["Amount"]); ;
                            oCreditMemo.DateEntered = ((DateTime)rdr["DateEntered"]);

                            if ((rdr["Description"] != DBNull.Value))
                            {
                                oCreditMemo.Description = (String)rdr["Description"];
                            }

                            oCreditMemo.EnteredBy = (Guid)rdr["EnteredBy"];

                            if (rdr["QuoteID"] != DBNull.Value)
                            {
                                oCreditMemo.QuoteID = (Guid)rdr["QuoteID"];
                            }

                            if (rdr["Status"] != DBNull.Value)
                            {
                                // The stored integer is cast straight to CreditMemoStatus; a
                                // number with no named member still casts without error.
                                oCreditMemo.Status = (CreditMemoStatus)Convert.ToInt32(rdr["Status"]);
                            }

                            if (rdr["CreditMemoTypeID"] != DBNull.Value)
                            {
                                oCreditMemo.CreditMemoTypeID = (Guid)rdr["CreditMemoTypeID"];
                            }
                        }
                    }

                }

                return oCreditMemo;
            });
        }
        #endregion

        public override void DeleteClientNotes(Guid ClientID)
        {
            // Removes every note for the client in one stored procedure call, inside the retry
            // wrapper's transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("dbo.DeleteClientNotes", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        public override void DeleteClientNote(Guid ID)
        {
            // Removes a single note by its own ID, not by client.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("dbo.DeleteClientNote", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }
            });
        }
        
        public override void SaveClientNotes(ClientNoteList alClientNotes, Guid ClientID)
        {
            // Saves the notes one call at a time, in list order, with no transaction opened here.
            // If a save throws, the notes after it are not attempted, and the ones already saved
            // stay saved.
            foreach (ClientNote cl in alClientNotes)
            {
                SaveClientNote(cl, ClientID);
            }
        }

        #region fxns for GetAllLineItemMasters2

        /// <summary>
        /// Gets all line item masters for a quote, loading all child line items of the quote in one go.
        /// </summary>
        private LineItemMasterList GetAllLineItemMastersV2(Guid QuoteID, LineLoadingOptions loadingOptions)
        {
            clsLineItemMaster oIM;
            LineItemMasterList rc = null;

            // linesRead keeps the masters in read order for the result. lineMapping finds a master
            // by its id for the attachment steps.
            List<clsLineItemMaster> linesRead = null;
            Dictionary<Guid, clsLineItemMaster> lineMapping = null;
            // All loader state is declared outside the retry callback. A retried attempt therefore
            // sees what earlier attempts finished and skips those steps, rather than starting the
            // whole load again.
            var completedStep = LoadAllLinesForQuoteStepCompleted.None;
            bool haveAddlDrawings = false;
            Dictionary<Guid, LineItemMetaData> childLineMapping = null;
            LineItemTables eLineItemTablesInUse = LineItemTables.None;
            bool StoreTwoStepCustomerPricingInExtraFields = false;
            Dictionary<Guid, StockUnitDescription> limStockUnitDescriptions = null;
            Dictionary<Guid, StockUnitDescription> liStockUnitDescriptions = null;

            // Every step follows the same pattern: run only if completedStep is below the step's
            // marker, then raise the marker once the step succeeds. A failure leaves the marker at
            // the last finished step, so the next attempt starts at the failed one.
            m_oRetry.ExecuteWithRetry((conn) =>
            {
                #region

                #region Load Lines

                if (completedStep < LoadAllLinesForQuoteStepCompleted.LoadLines)
                {
                    // The result and both collections are rebuilt here only. A failure while the
                    // rows are being read leaves the marker unchanged, so the retry starts with
                    // empty collections and adds no duplicates.
                    rc = new LineItemMasterList();

                    linesRead = new List<clsLineItemMaster>();
                    lineMapping = new Dictionary<Guid, clsLineItemMaster>();

                    using (SqlCommand oCmd = conn.CreateCommand())
                    {
                        oCmd.CommandText = "LoadAllLineItemMasterV2";
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = CommandTimeOut;
                        oCmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                // The id comes from the LineItemMasterID column.
                                // FillLineItemMasterObject sets the other fields from the same
                                // row.
                                Guid Id = (Guid)oReader["LineItemMasterID"];
                                bool bEffectiveDatesPresent = false;

                                oIM = new clsLineItemMaster();

                                oIM.LineItemMasterID = Id;
                                oIM.AssociatedProductGroups = new List<string>();

                                FillLineItemMasterObject(oIM, oReader,
                                                         ref bEffectiveDatesPresent);

                                linesRead.Add(oIM);
                                // If an id came back twice, the mapping would keep the later
                                // object while linesRead would hold both.
                                lineMapping[Id] = oIM;
                            }
                        }
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.LoadLines;
                }
                #endregion

                #region Load Line Information

                // A quote with no lines skips every remaining step. The code after the callback
                // checks the same condition before it touches the description dictionaries, which
                // are still null in that case.
                if (linesRead.Count == 0)
                    return;

                #region Hash Drawings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineHashDrawings)
                {
                    // Line drawing hashes follow the caller's option; the step marker still
                    // advances when they are skipped.
                    if (! loadingOptions.SkipLoadingUnitDrawings)
                    {
                        LoadQuoteLineItemMasterHashDrawings(conn, QuoteID, lineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineHashDrawings;
                }
                #endregion

                #region Addl Drawings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineAdditionalDrawings)
                {
                    // The result is kept so that the hash step below runs only when additional
                    // drawings were found. The same variable is later reused for child lines.
                    haveAddlDrawings = LoadQuoteLineItemMasterAdditionalDrawings(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineAdditionalDrawings;
                }
                #endregion

                #region Addl Drawings Hash
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineAdditionalHashDrawings)
                {
                    // If a retry resumes at this step, the flag still holds the value from the
                    // earlier attempt, because it lives outside the callback.
                    if (haveAddlDrawings)
                    {
                        LoadQuoteLineItemMasterAdditionalDrawingHashDrawings(conn, QuoteID, lineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineAdditionalHashDrawings;
                }
                #endregion

                #region TouchQuote Tablet Info
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineTouchQuoteTabletInformation)
                {
                    // This and the following line-level steps up to product groups run whenever
                    // the quote has lines, with no option or table check.
                    LoadQuoteLineItemMasterTouchQuoteTabletInformation(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineTouchQuoteTabletInformation;
                }
                #endregion

                #region TouchQuote Takeoff Data
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineTouchQuoteTakeoffData)
                {
                    LoadQuoteLineItemMasterTouchQuoteTakeoffData(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineTouchQuoteTakeoffData;
                }
                #endregion

                #region Load i360
                if (completedStep < LoadAllLinesForQuoteStepCompleted.Linei360LineInformation)
                {
                    LoadQuoteLineItemMasteri360LineInformation(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.Linei360LineInformation;
                }
                #endregion

                #region Load MyBuild
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineMyBuildLineInformation)
                {
                    LoadQuoteLineItemMasterMyBuildLineInformation(conn, QuoteID, lineMapping);                    

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineMyBuildLineInformation;
                }
                #endregion

                #region Load Views
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineViewInformation)
                {
                    LoadQuoteLineItemMasterViewInformation(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineViewInformation;
                }
                #endregion

                #region Reorder Details

                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineReorderDetails)
                {
                    LoadQuoteLineItemMasterReorderDetails(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineReorderDetails;
                }
                #endregion

                #region Load product groups

                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineAssociatedProductGroups)
                {
                    LoadQuoteLineItemMasterAssociatedProductGroups(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineAssociatedProductGroups;
                }
                #endregion

                #endregion

                #region Load all the child lines

                if (completedStep < LoadAllLinesForQuoteStepCompleted.LoadAllChildLines)
                {
                    // Child lines are loaded for the whole quote at once. Their mapping, keyed by
                    // line Guid, feeds every child step that follows and the final pass after the
                    // callback.
                    childLineMapping = LoadAllLineItemsForQuote(conn, QuoteID, lineMapping);

                    completedStep = LoadAllLinesForQuoteStepCompleted.LoadAllChildLines;
                }
                #endregion

                #region get Line tables in use

                if (completedStep < LoadAllLinesForQuoteStepCompleted.GetChildLineTablesInUse)
                {
                    // The result is a LineItemTables flags value. Most child steps below run their
                    // query only when their own bit is set, which avoids queries for tables that
                    // are not in use.
                    eLineItemTablesInUse = GetLineItemTablesInUse(conn);

                    completedStep = LoadAllLinesForQuoteStepCompleted.GetChildLineTablesInUse;
                }
                #endregion

                #region Child Hash Drawings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineHashDrawings)
                {
                    if (!loadingOptions.SkipLoadingUnitDrawings)
                    {
                        LoadQuoteLineItemHashDrawings(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineHashDrawings;
                }
                #endregion

                #region Children Discounts
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineDiscounts)
                {
                    // Each bitwise AND keeps only the one flag tested. A result of zero means that
                    // table is not in use, and the step is marked done without loading anything.
                    if ((eLineItemTablesInUse & LineItemTables.LineItemDiscounts) != 0)
                    {
                        LoadQuoteLineItemDiscounts(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineDiscounts;
                }
                #endregion

                #region Children PriceMods (Markup/Cost Mult)
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLinePriceMods)
                {
                    // Plain price mods load with no table check. The same loader is called again
                    // with true for customer price mods, but only when that table is in use.
                    LoadQuoteLineItemPriceMods(conn, QuoteID, childLineMapping, false);

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLinePriceMods;
                }
                #endregion

                #region Children DiscountCodes
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineDiscountCodes)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemDiscountCodes) != 0)
                    {
                        LoadQuoteLineItemDiscountCodes(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineDiscountCodes;
                }
                #endregion

                #region Children CustomerPriceMods
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineCustomerPriceMods)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemCustomerPriceMods) != 0)
                    {
                        LoadQuoteLineItemPriceMods(conn, QuoteID, childLineMapping, true);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineCustomerPriceMods;
                }
                #endregion

                #region Children ManagedAccessories
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineManagedAccessories)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemAccessoryManagement) != 0)
                    {
                        LoadQuoteLineItemManagedAccessoriesInformation(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineManagedAccessories;
                }
                #endregion

                #region Children Cost Modifiers
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineCostMods)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemCostMods) != 0)
                    {
                        LoadQuoteLineItemCostMods(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineCostMods;
                }
                #endregion

                #region ChildTwostepCompanyDiscounts
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineTwoStepCompanyDiscounts)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemTwoStepCompanyDiscounts) != 0)
                    {
                        LoadQuoteLineItemTwoStepCompanyDiscounts(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineTwoStepCompanyDiscounts;
                }
                #endregion

                #region LoadLineItemPromotions
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLinePromotions)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemPromotions) != 0)
                    {
                        LoadQuoteLineItemPromotions(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLinePromotions;
                }
                #endregion

                #region LoadLineItemAppliedCustomerPromotions
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineAppliedCustomerPromotions)
                {
                    // Applied customer promotions need two things: an AppConfig with
                    // ShowPromotionalCustomerPricing, and the customer promotions table in use.
                    if ((AppConfig != null && AppConfig.ShowPromotionalCustomerPricing))
                    {
                        if ((eLineItemTablesInUse & LineItemTables.LineItemCustomerPromotions) != 0)
                        {
                            LoadQuoteLineItemAppliedCustomerPromotions(conn, QuoteID, childLineMapping);
                        }
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineAppliedCustomerPromotions;
                }
                #endregion

                #region Children PO Line Items
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLinePOLineItems)
                {
                    if ((eLineItemTablesInUse & LineItemTables.POLineItems) != 0)
                    {
                        LoadQuotePOLineItem(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLinePOLineItems;
                }
                #endregion

                #region Children Product Group - Date Mappings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineProductGroupDates)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemDates) != 0)
                    {
                        LoadQuoteLineItemProductGroupDates(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineProductGroupDates;
                }
                #endregion

                #region Children Additional Drawings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineAdditionalDrawings)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemAdditionalDrawings) != 0)
                    {
                        // haveAddlDrawings now takes the child-level result, replacing the
                        // line-level value. When the table is not in use it is set to false, so
                        // the child hash step below cannot act on the line-level flag.
                        haveAddlDrawings = LoadQuoteLineItemAdditionalDrawings(conn, QuoteID, childLineMapping);
                    }
                    else
                    {
                        haveAddlDrawings = false;
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineAdditionalDrawings;
                }
                #endregion

                #region ChildAdditionalHashDrawings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineAdditionalHashDrawings)
                {
                    if (haveAddlDrawings)
                    {
                        LoadQuoteLineItemAdditionalDrawingHashDrawings(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineAdditionalHashDrawings;
                }
                #endregion
                
                #region EDI Strings
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineEDIString)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineitemEDIString) != 0)
                    {
                        LoadQuoteEDIString(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineEDIString;
                }
                #endregion

                #region Special Order Attachment
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineSpecialOrderAttachment)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemsSpecialOrderAttachment) != 0)
                    {
                        LoadQuoteLineItemSpecialOrderAttachment(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineSpecialOrderAttachment;
                }
                #endregion

                #region Children Tax Information
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineTaxes)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemsTaxes) != 0)
                    {
                        LoadQuoteLineItemsTaxes(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineTaxes;
                }
                #endregion

                #region Children touch times
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineTouchTimes)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemTouchTimes) != 0)
                    {
                        LoadQuoteLineItemTouchTimes(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineTouchTimes;
                }
                #endregion

                #region Load all warranties
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineWarranties)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemWarranties) != 0)
                    {
                        LoadQuoteLineItemWarranties(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineWarranties;
                }
                #endregion

                #region Children Installation Charges
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineInstallationCharges)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemInstallationCharges) != 0)
                    {
                        LoadQuoteLineLevelInstallationCharges(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineInstallationCharges;
                }
                #endregion

                #region Children Installation Charge Dimension Overrides
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineInstallationChargeDimensionOverrides)
                {
                    // Dimension overrides are gated by the same installation charges bit as the
                    // charges themselves.
                    if ((eLineItemTablesInUse & LineItemTables.LineItemInstallationCharges) != 0)
                    {
                        LoadQuoteLineLevelInstallationChargeDimensionOverrides(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineInstallationChargeDimensionOverrides;
                }
                #endregion

                #region Children Retention items
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineRetentions)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemRetentions) != 0)
                    {
                        LoadQuoteLineItemRetentions(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineRetentions;
                }
                #endregion

                #region Children Held Items
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineHeldItems)
                {
                    if ((eLineItemTablesInUse & LineItemTables.LineItemHeldItems) != 0)
                    {
                        LoadQuoteLineItemHeldItems(conn, QuoteID, childLineMapping);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineHeldItems;
                }
                #endregion

                #region Children Pricing Steps (for 2-step copy pricing to extra fields)

                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineStoreTwoStepCustomerPricingInExtraFields)
                {
                    if (AppConfig != null && AppConfig.TwoStepStoresCustomerPricingInExtraFields)
                    {
                        // Checked only when the configuration stores two-step customer pricing in
                        // extra fields. The flag is used after the callback, where the slot 10 and
                        // 11 values are copied back into the customer price fields.
                        StoreTwoStepCustomerPricingInExtraFields = IsQuoteTwoStep(QuoteID, conn, null);
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineStoreTwoStepCustomerPricingInExtraFields;
                }

                #endregion

                #region load SKUS
                // Now get the client sku ids from the ESKUs associated with these lines (if any lines have them).
                if (completedStep < LoadAllLinesForQuoteStepCompleted.LineStockUnitDescriptions)
                {
                    // This only checks whether any master has a nonzero ClientSKUID. A single
                    // match is enough to fetch the descriptions for the whole quote; with none, an
                    // empty dictionary saves the query.
                    bool skuFound = false;

                    foreach (clsLineItemMaster clim in linesRead)
                    {
                        if (clim.ClientSKUID != 0)
                        {
                            skuFound = true;
                            break;
                        }
                    }

                    if (skuFound)
                    {
                        limStockUnitDescriptions = m_oSKUDataAccess.GetQuoteLineItemMasterStockUnitDescriptions(conn, QuoteID);
                    }
                    else
                    {
                        limStockUnitDescriptions = new Dictionary<Guid, StockUnitDescription>();
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.LineStockUnitDescriptions;
                }
                // This is the same check for child lines. Their descriptions are keyed by line
                // item id, while the master dictionary is keyed by master id.
                if (completedStep < LoadAllLinesForQuoteStepCompleted.ChildLineStockUnitDescriptions)
                {
                    bool skuFound = false;

                    foreach (LineItemMetaData oMeta in childLineMapping.Values)
                    {
                        if (oMeta.LineItemObject.ClientSKUID != 0)
                        {
                            skuFound = true;
                            break;
                        }
                    }

                    if (skuFound)
                    {
                        liStockUnitDescriptions = m_oSKUDataAccess.GetQuoteLineItemStockUnitDescriptions(conn, QuoteID);
                    }
                    else
                    {
                        liStockUnitDescriptions = new Dictionary<Guid, StockUnitDescription>();
                    }

                    completedStep = LoadAllLinesForQuoteStepCompleted.ChildLineStockUnitDescriptions;
                }

                #endregion
                #endregion
            });

            // The return is needed here because an empty quote leaves the description dictionaries
            // and childLineMapping null, and the loops below would fail on them.
            if (linesRead.Count == 0)
            {
                return rc;
            }

            StockUnitDescription oSKU = null;

            foreach (clsLineItemMaster oLIM in linesRead)
            {
                // Each master is sorted before anything else is done to it.
                oLIM.SortGreaterThanZero();

                // A master with no entry is reset to SKU id 0, version 0 and no SKU object.
                // Whatever the row fill set is replaced, so only the dictionary decides the final
                // SKU.
                if (limStockUnitDescriptions.TryGetValue(oLIM.LineItemMasterID, out oSKU))
                {
                    oLIM.ClientSKUID = oSKU.SKUID;
                    oLIM.ClientSKUVersion = oSKU.Version;
                    oLIM.ClientSKU = oSKU;
                }
                else
                {
                    oLIM.ClientSKUID = 0;
                    oLIM.ClientSKUVersion = 0;
                    oLIM.ClientSKU = null;
                }

                if (StoreTwoStepCustomerPricingInExtraFields)
                    TwoStepCopyExtraFieldsToCustomerPrices(new LineItemMasterList {oLIM});
                // The master's own StopType is passed down through SetStopTypeForAll, after the
                // pricing copy.
                oLIM.SetStopTypeForAll(oLIM.StopType);

                // Masters are added in the order the stored procedure returned them.
                rc.Add(oLIM);
            }

            // Child lines are finished through the mapping, not the master trees, so every loaded
            // line is visited once whatever its depth.
            foreach (LineItemMetaData oMeta in childLineMapping.Values)
            {
                clsLineItem NLine = oMeta.LineItemObject;

                // Child SKU fields follow the same rule as masters: set from the dictionary, or
                // else cleared.
                if (liStockUnitDescriptions.TryGetValue(oMeta.LineItemID, out oSKU))
                {
                    NLine.ClientSKUID = oSKU.SKUID;
                    NLine.ClientSKUVersion = oSKU.Version;
                    NLine.ClientSKU = oSKU;
                }
                else
                {
                    NLine.ClientSKUID = 0;
                    NLine.ClientSKUVersion = 0;
                    NLine.ClientSKU = null;
                }

                // A missing PO line, attachment name list or attachment data list is replaced with
                // an empty object or array. Callers of this loader therefore never get null for
                // these three fields.
                if (NLine.POLineItem == null) NLine.POLineItem = new clsPOLineItem();

                if (NLine.SpecialOrderAttachmentFileNameMulti == null)
                    NLine.SpecialOrderAttachmentFileNameMulti = new string[0];

                if (NLine.SpecialOrderAttachmentDataMulti == null)
                    NLine.SpecialOrderAttachmentDataMulti = new byte[0][];
            }

            return rc;
        }
        #endregion
    }
}
