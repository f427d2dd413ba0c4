/*
 * Builds and edits credit and return child quotations from the main form. OpenCreditOrReturn
 * creates the child, either from the parent or as a blank read-only quote. It then either reopens
 * an existing return in the quote view or goes through DisplayReturnCreditForm. GetReturnFormSetup
 * prepares the line selection form: it sets the columns and hidden lines, and lines up the
 * return's line item masters with the parent's by position by inserting zero-quantity clones
 * linked through SourceLineItemMaster and SourceLineItem. AfterReturnForm then drops lines with no
 * requested quantity, applies restocking to prices, makes quantities negative and re-adds the LIMs
 * that setup set aside. The two methods share listLIM, so the list filled during setup must be the
 * one passed to AfterReturnForm.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;


namespace WeltaRia.ClientApplication
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Returns false only when DisplayReturnCreditForm reports false. Both quotes are passed by
        /// ref because a child may be created here and the form may replace either object. Any
        /// child type other than Credit or Return throws before anything is changed.
        /// </summary>
        private bool OpenCreditOrReturn(ChildQuoteTypes Type, ref clsQuotation oParentQuote, ref clsQuotation oChildQuote, List<Guid> HiddenLineIDs)
        {
            // Starts true because the path that reopens an existing return never shows the form
            // and so has nothing that can fail.
            bool created = true;

            if (Type != ChildQuoteTypes.Credit && Type != ChildQuoteTypes.Return)
                throw new NotSupportedException("OpenCreditOrReturn does not handle child type " + Type.ToString());

            // Captured before a child is created below, so a child built in this call never takes
            // the reopen path.
            bool existing = (oChildQuote != null);

            if (oChildQuote == null)
            {
                if (oParentQuote != null)
                {
                    // Vendor-independent prices are kept only when the setting is
                    // CompanyPreferenceDriven; any other value passes false to CreateChildQuote.
                    bool keepVendorPrices = AppObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.CompanyPreferenceDriven;
                    oChildQuote = oParentQuote.CreateChildQuote(Type, keepVendorPrices);
                    if (oChildQuote.QuoteHeader != null)
                    {
                        double tax;
                        // The header values are parsed with the invariant culture, so "0.075"
                        // reads the same on any machine. When a value is missing or not a number,
                        // TryParse fails and the tax keeps whatever CreateChildQuote gave it.
                        if (double.TryParse(oChildQuote.QuoteHeader.GetStandardQuoteHeaderNodeValue("tax3"), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out tax))
                        {
                            oChildQuote.Tax3 = tax;
                        }
                        if (double.TryParse(oChildQuote.QuoteHeader.GetStandardQuoteHeaderNodeValue("tax4"), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out tax))
                        {
                            oChildQuote.Tax4 = tax;
                        }
                    }
                }
                else
                {
                    // With no parent there is nothing to copy, so a blank quote of the requested
                    // type is made and locked.
                    oChildQuote = new clsQuotation();
                    oChildQuote.ChildType = Type;
                    oChildQuote.ReadOnly = true;

                }

                // A new return that will be shown in the quote view must be editable there, so
                // this undoes the lock set above; credits stay read-only.
                if (Type == ChildQuoteTypes.Return && AppObject.AppConfig.ShowReturnsInQuoteView)
                    oChildQuote.ReadOnly = false;
            }

            // An existing return with the quote view enabled is opened straight into the quote
            // view, skipping the selection form.
            if (existing && AppObject.AppConfig.ShowReturnsInQuoteView && Type == ChildQuoteTypes.Return)
            {
                this.Current_OpenQuote(oChildQuote.QuotationID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab,
                   false, true, false, false, true, string.Empty, false);
                // The parent is attached only if opening the quote added an entry for it in m_oCQ;
                // otherwise the lookup is skipped.
                if (m_oCQ.ContainsKey(oChildQuote.QuotationID))
                {
                    CurrentQuote oCurrentQuote = m_oCQ[oChildQuote.QuotationID];
                    // Storing the parent on the m_oCQ entry is what lets DisplayReturnFormCallback
                    // later find it, snapshot it and hand it back to the form.
                    oCurrentQuote.ParentQuote = oParentQuote;
                    m_oCQ[oChildQuote.QuotationID] = oCurrentQuote;
                    if (oChildQuote.LineItemMasterCount() > 0)
                    {
                        // With the Quote process, when the form first loads, the first LIM will automatically receive Line Focus
                        // We need to also set the SelectedLIMID to mimic that behavior though.
                        this.m_oQuoteControl.SelectLineItemMaster(oChildQuote.LineItemMasters[0].LineItemMasterID, oChildQuote.QuotationID);
                    }
                }

            }
            else
            {
                // Every other case goes through the form: new children, credits, and returns when
                // the quote view is off. The final argument here is true, while the callback
                // passes false.
                created = DisplayReturnCreditForm(Type, ref oParentQuote, ref oChildQuote, HiddenLineIDs, true);
                // The quote view opens only when the form reports success, so a canceled or failed
                // form leaves the return closed and created false.
                if (created && AppObject.AppConfig.ShowReturnsInQuoteView && Type == ChildQuoteTypes.Return)
                {
                    this.Current_OpenQuote(oChildQuote.QuotationID, true, this.AppObject.User.ApplicationPreferences.DefaultStartTab,
                          false, true, false, false, true, string.Empty, false);
                    if (m_oCQ.ContainsKey(oChildQuote.QuotationID))
                    {
                        CurrentQuote oCurrentQuote = m_oCQ[oChildQuote.QuotationID];
                        oCurrentQuote.ParentQuote = oParentQuote;
                        m_oCQ[oChildQuote.QuotationID] = oCurrentQuote;
                        if (oChildQuote.LineItemMasterCount() > 0)
                        {
                            // With the Quote process, when the form first loads, the first LIM will automatically receive Line Focus
                            // We need to also set the SelectedLIMID to mimic that behavior though.
                            this.m_oQuoteControl.SelectLineItemMaster(oChildQuote.LineItemMasters[0].LineItemMasterID, oChildQuote.QuotationID);

                        }
                    }
                }
            }
            return created;

        }

        /// <summary>
        /// Reopens the return form for a return already open in the quote view, looked up in m_oCQ
        /// by quoteID. It snapshots the quotes first, restores them if the form fails, and saves
        /// the return if it succeeds.
        /// </summary>
        private void DisplayReturnFormCallback(Guid quoteID)
        {
            CurrentQuote oCurrentQuote = m_oCQ[quoteID];

            // Only the top-level lines of each LIM are checked. The first Dealer line in Service
            // context stops the method with a message, before any snapshot or change.
            foreach (clsLineItemMaster li in oCurrentQuote.oCurrentOpenQuote.LineItemMasters)
            {
                foreach (clsLineItem rootLine in li.LineItems)
                {
                    if (rootLine.ConfiguratorType == ConfiguratorTypes.Dealer &&
                         rootLine.UserContext == UserContexts.Service)
                    {
                        ZALDETIABox.Show(Strings.ReturnsCannotBeAddedToThisServiceOrderBecauseThisServiceOrderContainsDealerServiceLines, Strings.Returns);
                        return;
                    }
                }
            }
            // A return with no parent is standalone; this flag decides whether a parent snapshot
            // is taken and restored.
            bool isNotRCQ = false;
            if (oCurrentQuote.ParentQuote == null)
                isNotRCQ = true;
            // The form edits the quotes in place through the ref arguments, so zipped
            // serializations are taken first so that a failed form can be rolled back.
            byte[] CurrentOpenSerializationZipped = ZALDETIA.CommonLibrary.Zip.ZipData(oCurrentQuote.oCurrentOpenQuote.GetSerialization(true));
            byte[] ParentSerializationZipped = null;
            if (!isNotRCQ)
                ParentSerializationZipped = ZALDETIA.CommonLibrary.Zip.ZipData(oCurrentQuote.ParentQuote.GetSerialization(true));

            bool success = DisplayReturnCreditForm(ChildQuoteTypes.Return, ref oCurrentQuote.ParentQuote,
                ref oCurrentQuote.oCurrentOpenQuote, null, false);
            // The form may attach a parent, so it is cleared here to keep a standalone return
            // parentless.
            if (isNotRCQ)
            {
                oCurrentQuote.ParentQuote = null;
            }
            // Runs whether or not the form succeeded. The quote control is notified only when the
            // hardcoded order type differs from the current one.
            OrderType oType = oCurrentQuote.oCurrentOpenQuote.GetHardcodedOrderType(AppObject.DataAccess.GetOrderTypes());
            if (oType != null && oCurrentQuote.oCurrentOpenQuote.OrderType != oType.ID)
            {
                oCurrentQuote.oCurrentOpenQuote.OrderType = oType.ID;
                m_oQuoteControl.OrderTypeChanged(oCurrentQuote.oCurrentOpenQuote.QuotationID);
            }
            if (!success)
            {
                // New quote objects are loaded from the snapshots and replace the edited ones on
                // the entry, discarding everything the form changed.
                oCurrentQuote.oCurrentOpenQuote = new clsQuotation();
                oCurrentQuote.oCurrentOpenQuote.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData(CurrentOpenSerializationZipped));
                if (!isNotRCQ)
                {
                    oCurrentQuote.ParentQuote = new clsQuotation();
                    oCurrentQuote.ParentQuote.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData(ParentSerializationZipped));
                }
            }
            else
            {
                // A successful form is saved at once under QuoteSaveContext.Return.
                Current_SaveQuote(oCurrentQuote.oCurrentOpenQuote, true, true, true, true, true, false, false, false, false, false, false, QuoteSaveContext.Return, false);
            }
            if (oCurrentQuote.oCurrentOpenQuote.LineItemMasterCount() > 0)
            {
                // With the Quote process, when the form first loads, the first LIM will automatically receive Line Focus
                // We need to also set the SelectedLIMID to mimic that behavior though.
                this.m_oQuoteControl.SelectLineItemMaster(oCurrentQuote.oCurrentOpenQuote.LineItemMasters[0].LineItemMasterID,
                    oCurrentQuote.oCurrentOpenQuote.QuotationID);
            }
        }

        /// <summary>
        /// Depth-first, pre-order walk that adds every descendant of LI but not LI itself, so the
        /// caller adds the root. For A with children B (which has child C) and D, it adds B, C, D
        /// in that order.
        /// </summary>
        private void AddChildLineItemIDs(clsLineItem LI, List<Guid> HiddenLineIDs)
        {
            foreach (clsLineItem liTemp in LI.LineItems)
            {
                HiddenLineIDs.Add(liTemp.LineItemID);
                AddChildLineItemIDs(liTemp, HiddenLineIDs);
            }
        }

        /// <summary>
        /// Returns the ID of the first top-level line whose Installable is SubItem, or Guid.Empty
        /// when none is found. Nested lines are not searched.
        /// </summary>
        private Guid FindInstallLIID(clsLineItemMaster LIM)
        {
            foreach (clsLineItem LI in LIM.LineItems)
            {
                if (LI.Installable == ZALDETIA.CommonLibrary.Quotation.Installable.SubItem)
                {
                    return LI.LineItemID;
                }
            }
            return Guid.Empty;
        }

        /// <summary>
        /// The clone is marked AddedForReturn and linked to the parent LIM, then inserted at Index
        /// so the return's LIM at that position matches the parent's. SetLISourceLI links each
        /// cloned line to its parent line and zeroes its quantity, so AfterReturnForm drops it
        /// unless the user requests a quantity.
        /// </summary>
        private void CloneAndInsertLIM(clsLineItemMaster ParentLIM, clsQuotation TargetQuote, int Index, bool KeepVendorIndependentPricing)
        {

            clsLineItemMaster CloneLIM = ParentLIM.SmartClone(clsQuotation.LineNumberStart);

            CloneLIM.ResetFieldsForChildQuote(KeepVendorIndependentPricing);

            CloneLIM.ReturnLIM = ReturnLIMTypes.AddedForReturn;
            CloneLIM.SourceLineItemMaster = ParentLIM.LineItemMasterID;

            CloneLIM.Quantity = 0;

            // The parent and clone trees are walked in step by index, which relies on SmartClone
            // keeping the same line order and count.
            for (int i = 0; i < ParentLIM.LineItems.Count; i++)
            {
                SetLISourceLI(((clsLineItem)ParentLIM.LineItems[i]), ((clsLineItem)CloneLIM.LineItems[i]));
            }
            TargetQuote.InsertLineItemMaster(CloneLIM, Index);

        }

        /// <summary>
        /// Same cloning steps as CloneAndInsertLIM but for one line and its subtree, inserted among
        /// a LIM's top-level lines.
        /// </summary>
        private void CloneAndInsertLI(clsLineItem ParentLI, clsLineItemMaster TargetLIM, int Index)
        {
            clsLineItem CloneLI = ParentLI.SmartClone();
            CloneLI.ResetFieldsForChildQuote();
            CloneLI.SourceLineItem = ParentLI.LineItemID;

            CloneLI.Quantity = 0;


            for (int i = 0; i < ParentLI.LineItems.Count; i++)
            {
                SetLISourceLI(((clsLineItem)ParentLI.LineItems[i]), ((clsLineItem)CloneLI.LineItems[i]));
            }
            // Inserting at Index shifts later return lines right, so the next comparison again
            // pairs parent line i with return line i.
            TargetLIM.LineItems.Insert(Index, CloneLI);
        }
        /// <summary>
        /// Overload that inserts the cloned subtree among the children of a line instead of a LIM's
        /// top-level lines.
        /// </summary>
        private void CloneAndInsertLI(clsLineItem ParentLI, clsLineItem TargetLI, int Index)
        {
            clsLineItem CloneLI = ParentLI.SmartClone();
            CloneLI.ResetFieldsForChildQuote();
            CloneLI.SourceLineItem = ParentLI.LineItemID;

            CloneLI.Quantity = 0;

            for (int i = 0; i < ParentLI.LineItems.Count; i++)
            {
                SetLISourceLI(((clsLineItem)ParentLI.LineItems[i]), ((clsLineItem)CloneLI.LineItems[i]));
            }
            TargetLI.LineItems.Insert(Index, CloneLI);
        }
        /// <summary>
        /// Recursively lines up a return line's children with the parent's children by position.
        /// For parent children P1, P2, P3 and return children R1 (from P1) and R3 (from P3): at i=0
        /// it recurses into R1; at i=1 R3 does not come from P2, so a clone of P2 is inserted,
        /// giving R1, P2', R3; at i=2 R3 matches P3.
        /// </summary>
        private void CompareChildLI(clsLineItem ParentLI, clsLineItem ReturnLI)
        {
            clsLineItem oParentLine;
            clsLineItem oReturnLine;
            for (int i = 0; i < ParentLI.LineItems.Count; i++)
            {
                oParentLine = ParentLI.LineItems[i];
                // The count is read again each pass, so lines inserted in earlier passes are taken
                // into account.
                if (i < ReturnLI.LineItems.Count)
                {
                    oReturnLine = ReturnLI.LineItems[i];
                    if (oReturnLine.SourceLineItem != oParentLine.LineItemID)
                    {
                        // A freshly cloned subtree is already complete, so there is no recursion
                        // into it.
                        CloneAndInsertLI(oParentLine, ReturnLI, i);
                    }
                    else
                    {
                        CompareChildLI(oParentLine, oReturnLine);
                        // Only matched lines, which already existed on the return, go through
                        // SetPricesQuantityPositive; this is the counterpart of the
                        // SetQuantityNegative call in AfterReturnForm.
                        oReturnLine.SetPricesQuantityPositive(true, false);
                    }
                }
                else
                {
                    //Add whole tree
                    CloneAndInsertLI(oParentLine, ReturnLI, i);
                }
            }
        }

        /// <summary>
        /// Precondition: at every level, ClonedLI has at least as many children as SourceLI in the
        /// same order; otherwise the index lookup throws.
        /// </summary>
        private void SetLISourceLI(clsLineItem SourceLI, clsLineItem ClonedLI)
        {
            ClonedLI.SourceLineItem = SourceLI.LineItemID;
            ClonedLI.Quantity = 0;
            for (int i = 0; i < SourceLI.LineItems.Count; i++)
            {
                SetLISourceLI(((clsLineItem)SourceLI.LineItems[i]), ((clsLineItem)ClonedLI.LineItems[i]));
            }
        }
        /// <summary>
        /// Returns false only when a parent exists and is not Ordered; standalone returns always
        /// pass. hiddenLineIDs is by ref so that a null list is replaced by a new one the caller
        /// can see. listLIM collects return LIMs taken out of the quote while the form is shown.
        /// </summary>
        private bool GetReturnFormSetup(ProgrammingPoints.FormLISelectSetup setup, clsQuotation parentQuote,
        clsQuotation returnQuote, ref List<Guid> hiddenLineIDs, clsApplicationObject appObject, LineItemMasterList listLIM)
        {
            setup.LockLinesWithLockType = true;
            setup.ReadOnlyIfOrdered = false;

            bool NotRCQ = false;

            if (hiddenLineIDs == null)
            {
                hiddenLineIDs = new List<Guid>();
            }
            if (parentQuote == null)
            {
                NotRCQ = true;
            }
            if (!NotRCQ && parentQuote.Status != QuoteStatus.Ordered)
            {
                // It does not make much sense to do a Returns if the quote has not even be Ordered! 
                ZALDETIABox.Show(Strings.UnableToCreateAReturnWhenTheQuoteHasNotBeenOrdered, Strings.Returns, MessageBoxButtons.OK);
                return false;
            }
            // Reason codes are loaded before the branches because the reason code column is added
            // after them for both kinds of return.
            ReasonCodeList ReasonCodes = appObject.DataAccess.GetReasonCodes(true, false, true, false, false, false);
            // 18 is only the starting capacity. A return with a parent gets 16 columns and a
            // standalone return gets 15, because the available-quantity column needs a parent.
            setup.SQDs = new List<object>(18);
            setup.SQDs.Add(new SQDColLockedLine());
            setup.SQDs.Add(new SQDColOriginalOrderNumber());
            setup.SQDs.Add(new SQDColOriginalLineNumber());
            setup.SQDs.Add(new SQDColLineNumber());
            setup.SQDs.Add(new SQDColDescription());

            SQDColComments commentColumn = new SQDColComments(appObject.AppConfig.CommentRoomFieldTitle);
            setup.SQDs.Add(commentColumn);

            if (parentQuote != null)
            {
                // The sums cover both Return and ChangeOrder children of the parent, so the
                // available-quantity column can subtract what was already returned or changed.
                // Manufacturer users get a dataset back, while others have ds filled through ref.
                List<ChildQuoteTypes> ChildTypes = new List<ChildQuoteTypes>();
                ChildTypes.Add(ChildQuoteTypes.Return);
                ChildTypes.Add(ChildQuoteTypes.ChangeOrder);

                //get the sum of line items to show available quantity
                System.Data.DataSet ds = new System.Data.DataSet();
                if (appObject.User.Manufacturer)
                    ds = appObject.RemoteDataAccessSQL.SumOfLineItems(parentQuote.QuotationID, ChildTypes);
                else
                    appObject.RemoteDataAccess.SumOfLineItems(parentQuote.QuotationID, ChildTypes, ref ds);
                setup.SQDs.Add(new SQDColAvailableQuantity(ds));

                if (returnQuote != null)
                {
                    // After each pass, the return's LIM at limIndex is either a clone of the
                    // parent's LIM at limIndex or an existing LIM already linked to it.
                    for (int limIndex = 0; limIndex < parentQuote.LineItemMasters.Count; limIndex++)
                    {
                        clsLineItemMaster LIM = parentQuote.LineItemMasters[limIndex];

                        // Must include in hideIDs otherwise return form breaks with the removed contract services lines of both full orders and partially shipped orders.
                        if (parentQuote.ChildType == ChildQuoteTypes.ChangeOrder)
                        {
                            if (LIM.ContractAdjustment || LIM.Quantity < 0)
                            {
                                foreach (clsLineItem Line in LIM.LineItems)
                                {
                                    hiddenLineIDs.Add(Line.LineItemID);
                                    AddChildLineItemIDs(Line, hiddenLineIDs);
                                }
                            }
                        }


                        //Get documentation line and hide it
                        Guid installLineiD = FindInstallLIID(LIM);
                        if (installLineiD != Guid.Empty)
                            hiddenLineIDs.Add(installLineiD);

                        // When the return has a LIM at this position but it belongs elsewhere, a
                        // clone of the parent LIM is inserted ahead of it. For parent A, B and
                        // return B' (from B): at index 0, B' is AddedForReturn but not from A, so
                        // A' is inserted, giving A', B'; at index 1, B' matches B.
                        if (returnQuote.LineItemMasters.Count > limIndex)
                        {
                            clsLineItemMaster childLIM = returnQuote.LineItemMasters[limIndex];
                            if (childLIM.SourceLineItemMaster != LIM.LineItemMasterID || childLIM.ReturnLIM != ReturnLIMTypes.AddedForReturn)
                            {
                                // This can happen when:
                                // 1)  There are two Lim rows and the first one is being deleted.  
                                // 2)  A LIM is added to the Return that is NOT in the original quote.  
                                //     (When you do that we will contra the quantity later.)

                                if (childLIM.ReturnLIM != ReturnLIMTypes.AddedForReturn)
                                {
                                    //this LIM has not been used in the quote before.
                                    if (!listLIM.Contains(childLIM))
                                        listLIM.Add(childLIM);

                                    returnQuote.LineItemMasters.Remove(limIndex);

                                } //end-if not already used.

                                bool KeepVendorIndependentPricing = appObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.CompanyPreferenceDriven;
                                CloneAndInsertLIM(LIM, returnQuote, limIndex, KeepVendorIndependentPricing);
                            }
                            else
                            {
                                //Same LIM, but may have more lines. 
                                clsLineItem ReturnLI;
                                // Same position-by-position matching as CompareChildLI, applied to
                                // the LIM's top-level lines.
                                for (int i = 0; i < LIM.LineItems.Count; i++)
                                {
                                    clsLineItem LI = (clsLineItem)LIM.LineItems[i];
                                    if (i < childLIM.LineItems.Count)
                                    {
                                        //See if the sourcelineitem matches.  If not clone and insert the LI's from the parent into the Return quote
                                        ReturnLI = (clsLineItem)childLIM.LineItems[i];
                                        if (ReturnLI.SourceLineItem != LI.LineItemID)
                                        {
                                            CloneAndInsertLI(LI, childLIM, i);
                                        }
                                        else
                                        {
                                            CompareChildLI(LI, ReturnLI);
                                            ReturnLI.SetPricesQuantityPositive(true, false);
                                        }
                                    }
                                    else
                                    {
                                        //Add whole tree
                                        CloneAndInsertLI(LI, childLIM, i);
                                    }
                                }
                            }
                        }
                        else
                        {
                            //Create a new LIM for this return
                            bool KeepVendorIndependentPricing = appObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.CompanyPreferenceDriven;
                            CloneAndInsertLIM(LIM, returnQuote, limIndex, KeepVendorIndependentPricing);
                        }//end-if-else this is not the same type of LIM.

                    } // end-loop parent quote lim rows to add return and sets up the "source line item".

                    // Return LIMs past the parent's count have no parent LIM at their position, so
                    // they are all set aside.
                    for (int i = parentQuote.LineItemMasters.Count; i < returnQuote.LineItemMasters.Count; i++)
                    {
                        clsLineItemMaster LIM = returnQuote.LineItemMasters[i];
                        if (!listLIM.Contains(LIM))
                            listLIM.Add(LIM);
                    } // end-loop-for-extra-lims.

                    //Delete all LIMs and Lines not connected to the quote
                    for (int i = 0; i < listLIM.Count; i++)
                    {
                        clsLineItemMaster RetLIM = (clsLineItemMaster)listLIM[i];
                        if (RetLIM.ReturnLIM == ReturnLIMTypes.AddedForReturn && RetLIM.SourceLineItemMaster == Guid.Empty)
                        {
                            //new available
                            //Negative the qty as it is a new addition to returns from scratch
                            {
                                foreach (clsLineItem LI in RetLIM)
                                {
                                    LI.Quantity = LI.Quantity * -1;
                                }
                                continue;
                            }
                        }
                        returnQuote.LineItemMasters.Remove(RetLIM);

                    }//end-for
                }//end-if-return-form-exists
            }
            else
            {
                // In a standalone return only LIMs built from scratch stay in the quote with
                // flipped quantities. The rest go to listLIM and are removed in a separate pass
                // over listLIM rather than while this list is being enumerated.
                foreach (clsLineItemMaster LIM in returnQuote.LineItemMasters)
                {
                    //If it's standalone, we don't need to zero out reequest if it's from existing LIM which could be parent-return or existing added in return
                    if (LIM.ReturnLIM == ReturnLIMTypes.AddedForReturn && LIM.SourceLineItemMaster == Guid.Empty)
                    {
                        //new available
                        //Negative the qty as it is a new addition to returns from scratch
                        {
                            foreach (clsLineItem LI in LIM.LineItems)
                            {
                                LI.Quantity = LI.Quantity * -1;
                            }
                            continue;
                        }
                    }
                    listLIM.Add(LIM);
                }
                foreach (clsLineItemMaster LIM in listLIM)
                {
                    returnQuote.LineItemMasters.Remove(LIM);
                }
            }
            setup.SQDs.Add(new SQDColSelectedQuantity());
            setup.SQDs.Add(new SQDColRGAReasonCode(ReasonCodes));
            setup.SQDs.Add(new SQDColWOPricing());
            setup.SQDs.Add(new SQDColRGAOriginalPrice(appObject.AppConfig.DealerSystem));
            setup.SQDs.Add(new SQDColRGAPctDisplay());
            setup.SQDs.Add(new SQDColRGAOffsetDisplay());
            setup.SQDs.Add(new SQDColRGANetPrice());
            setup.SQDs.Add(new SQDColRGAExtendedNetPrice());
            SQDColNotes NotesColumn = new SQDColNotes(appObject, null, m_oProgrammingPoints);
            NotesColumn.Text = appObject.AppConfig.NewReturnButtonText + " " + appObject.AppConfig.NotesDisplayName;
            setup.SQDs.Add(NotesColumn);
            // Options 0 and 2 both follow the ShowAddRemoveForReturns setting; the remaining
            // options are fixed.
            setup.Names[0] = appObject.AppConfig.NewReturnButtonText;
            setup.Names[1] = Strings.ReferenceOrderGBXLabel;
            setup.Options[0] = appObject.AppConfig.ShowAddRemoveForReturns;
            setup.Options[2] = appObject.AppConfig.ShowAddRemoveForReturns;
            setup.Options[1] = false; //Show line buttons
            setup.Options[3] = false;
            setup.Options[4] = true;   //show linecopy button
            setup.Options[5] = false;  //Update invoice order button
            setup.Options[6] = true;   // Export data 

            // The title uses the parent's user quote number, or the return's own number when
            // standalone, with " - Completed" added when the return is already Ordered.
            if (returnQuote != null && returnQuote.Status == QuoteStatus.Ordered)
            {
                if (parentQuote != null)
                    setup.Names[2] = returnQuote.QuotationName + " " + parentQuote.UserQuoteNumber + " - Completed";
                else
                    setup.Names[2] = returnQuote.QuotationName + " " + returnQuote.UserQuoteNumber + " - Completed";
            }
            else
            {
                if (parentQuote != null)
                    setup.Names[2] = returnQuote.QuotationName + " " + parentQuote.UserQuoteNumber;
                else
                    setup.Names[2] = returnQuote.QuotationName + " " + returnQuote.UserQuoteNumber;
            }
            return true;
        }

        /// <summary>
        /// Finishes the return after the form, whether it was accepted or canceled. It relies on
        /// the LIM and line positions that GetReturnFormSetup aligned with the parent, and it puts
        /// back the LIMs that setup placed in listLIM.
        /// </summary>
        private void AfterReturnForm(clsQuotation parentQuote, clsQuotation returnQuote, clsApplicationObject appObject, bool canceled, ref bool completed, LineItemMasterList listLIM)
        {
            // A child number is fetched only when the setting is on, both quotes exist, the parent
            // has a number, the return has none and the network is available; otherwise the number
            // stays empty.
            if (appObject.AppConfig.EnableStandardChildQuoteNumbering)
            {
                if (returnQuote != null && parentQuote != null && !String.IsNullOrEmpty(parentQuote.UserQuoteNumber))
                {
                    if (returnQuote.UserQuoteNumber == null || returnQuote.UserQuoteNumber == String.Empty)
                    {
                        if (appObject.NetworkIsAvailable)
                            returnQuote.UserQuoteNumber = m_oProgrammingPoints.GetNextChildQuoteNumber(appObject, parentQuote.QuotationID);
                    }
                }
            }
            clsLineItemMaster LIM;
            ArrayList LIMToDelete = new ArrayList();
            ArrayList LIToDelete = new ArrayList();
            //Delete all the zero quantity ones
            if (!canceled && returnQuote != null)
            {
                // Lines and LIMs to delete are only collected during the walk, so LIMIndex and
                // LIIndex keep matching the parent's positions used for the price lookups.
                for (int LIMIndex = 0; LIMIndex < returnQuote.LineItemMasterCount(); LIMIndex++)
                {

                    LIM = returnQuote.LineItemMasters[LIMIndex];
                    Guid sourceLIMID = LIM.SourceLineItemMaster;

                    for (int LIIndex = 0; LIIndex < LIM.LineItems.Count; LIIndex++)
                    {
                        clsLineItem LI = (clsLineItem)LIM.LineItems[LIIndex];

                        if (LI.Quantity == 0) //Rule here is don't base return quotes if the person did not request a quantity.
                        {
                            LIToDelete.Add(LI);
                            continue;
                        }
                        else
                        {
                            if (appObject.AppConfig.DealerSystem)
                            {
                                // Dealer systems discount the customer price by the restock
                                // percentage and lock it. For example, 200 with RestockPct 0.15
                                // gives 200 × 0.85 = 170. Linked lines take the price from the
                                // parent line at the same LIM and line index; lines built from
                                // scratch discount their own price.
                                if (sourceLIMID == Guid.Empty)
                                {
                                    LI.CustomerPrice *= (1 - LI.RestockPct);
                                }
                                else //use pricing from parent
                                {
                                    LI.CustomerPrice = ((clsLineItem)parentQuote.LineItemMasters[LIMIndex].LineItems[LIIndex]).CustomerPrice * (1 - LI.RestockPct);
                                }
                                LI.CustomerPriceLocked = true;
                            }
                            else // Standard order 
                            {
                                // Standard orders discount the dealer price instead, starting from
                                // OriginalDealerPrice for lines built from scratch and from the
                                // parent line's DealerPrice for linked ones, without locking.
                                if (sourceLIMID == Guid.Empty)
                                {
                                    LI.DealerPrice = LI.OriginalDealerPrice * (1 - LI.RestockPct);
                                }
                                else //use pricing from parent 
                                {
                                    LI.DealerPrice = ((clsLineItem)parentQuote.LineItemMasters[LIMIndex].LineItems[LIIndex]).DealerPrice * (1 - LI.RestockPct);
                                }
                            }
                            LI.SetQuantityNegative(true, true);


                            // A non-empty comment replaces the line's Room, which matches the
                            // comment column being titled with CommentRoomFieldTitle in setup.
                            if ((LI.Comment != null) & (LI.Comment != String.Empty))
                                LI.Room = LI.Comment; //move comments to room	
                        }
                    }
                    foreach (clsLineItem LIDeleted in LIToDelete)
                    {
                        LIM.LineItems.Remove(LIDeleted);
                    }
                    LIToDelete.Clear();
                    // A LIM with no lines left is queued for deletion. Otherwise it takes the
                    // now-negative quantity of its first line, and the parent LIM it came from is
                    // marked as referenced by a return.
                    if (LIM.LineItems.Count == 0)
                    {
                        LIMToDelete.Add(LIM);
                    }
                    else
                    {
                        //THe LIM qty should match the first LI qty
                        LIM.Quantity = ((clsLineItem)LIM.LineItems[0]).Quantity;
                        foreach (clsLineItemMaster LIMp in parentQuote.LineItemMasters)
                        {
                            if (LIM.SourceLineItemMaster == LIMp.LineItemMasterID)
                            {
                                LIMp.ReturnLIM = ReturnLIMTypes.ExistingLIMReferencedForReturn;
                                break;
                            }
                        }
                    }
                }//end-for-loopthru-lims.

                // On the accepted path, emptied LIMs are also recorded on the quote's delete list
                // before being removed.
                foreach (clsLineItemMaster LIM1 in LIMToDelete)
                {
                    returnQuote.AddLineItemMasterToDeleteList(LIM1);
                    returnQuote.LineItemMasters.Remove(LIM1);
                }
            }//end-if-child-form-exists-and-was-not-canceled.


            //This does the same item above, but for the canceled ones.
            if (canceled)
            {
                // On cancel, quantities on AddedForReturn LIMs are turned back. Linked lines go
                // through SetQuantityNegative, while lines built from scratch have their sign
                // flipped again, undoing the flip made in setup.
                for (int LIMIndex = 0; LIMIndex < returnQuote.LineItemMasterCount(); LIMIndex++)
                {
                    //Clean up LIM's with no LI's, or with Zero Qty's 
                    LIM = returnQuote.LineItemMasters[LIMIndex];

                    for (int LIIndex = 0; LIIndex < LIM.LineItems.Count; LIIndex++)
                    {
                        clsLineItem LI = (clsLineItem)LIM.LineItems[LIIndex];

                        if (LIM.ReturnLIM == ReturnLIMTypes.AddedForReturn)
                        {
                            if (LIM.SourceLineItemMaster != Guid.Empty)
                            {
                                LI.SetQuantityNegative(true, true);
                            }
                            else
                            {
                                //we may not have the line associated to a LIM yet, just set it to negative
                                LI.Quantity *= -1;
                            }
                        }

                        if (LI.Quantity == 0)
                        {
                            LIToDelete.Add(LI);
                            continue;
                        }
                    }//end-for.

                    //Once we delete all the items in the LIToDelete we check to see if they were all deleted then
                    //delete the entire LIM.  This is why we capture the key values in a seperate list.  Its important that we delete from
                    //deepest level to the root otherwise we get an error dude to the nodes do not exist anymore later.
                    foreach (clsLineItem LIDeleted in LIToDelete)
                    {
                        LIM.LineItems.Remove(LIDeleted);
                    }
                    LIToDelete.Clear();

                    if (LIM.LineItems.Count == 0)
                    {
                        LIMToDelete.Add(LIM);
                    }
                }//end-for.

                // Canceled LIMs are removed without being added to the delete list.
                foreach (clsLineItemMaster LIM2 in LIMToDelete)
                {
                    returnQuote.LineItemMasters.Remove(LIM2);
                }
            }//end-if-for-deletion-of-0-qty-lims-lines-in-the-canceled-return-quote.

            if (returnQuote.ChildType == ChildQuoteTypes.Return)
            {
                // Returns keep no dealer vendors; other child types keep theirs.
                returnQuote.DealerVendors.Clear();
            }

            // Set-aside LIMs are appended back, except those built from scratch, which never left
            // the quote, and any that have no lines.
            foreach (clsLineItemMaster LIM3 in listLIM)
            {
                if (LIM3.ReturnLIM != ReturnLIMTypes.AddedForReturn || LIM3.SourceLineItemMaster != Guid.Empty)
                {
                    if (LIM3.LineItems.Count != 0)
                        returnQuote.LineItemMasters.Add(LIM3);
                }
            }//end-for.

            // Renumbering comes last, after all the removals and appends above have settled the
            // LIM order.
            returnQuote.ResetLineItemMasterNumber();
        }
    }
}
