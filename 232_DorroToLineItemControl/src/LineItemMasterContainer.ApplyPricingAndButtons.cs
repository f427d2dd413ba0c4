/*
 * Applies the pricing worksheet to the quote and handles the toolbar buttons that switch the
 * line-item view, child lines, custom data and price menu. It also lays out the summary totals.
 * OnApplyPricing picks the target lines and lets the BeforeApplyPricingWorksheet hook change them.
 * It then parses and checks the changes and walks each line's item tree, either repricing items or
 * collecting dealer-vendor item IDs. Next it updates matching setup charges, raises
 * VendorPricingGlobalChanges and may save the changes as quote preferences. The button handlers
 * all change a setting, clear the container, redraw its columns and call DisplayQuote to fill it
 * again.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;


namespace DorroTo.LineItemControl
{
    public partial class LineItemMasterContainer : UserControl
    {
        #region delegates / events

        /// <summary>
        /// Callback signatures for this control. The handlers below invoke the parameterless ones
        /// after redrawing, and pass a PricingGlobalChangesParam to the vendor one.
        /// </summary>
        public delegate void OnDisplayQuote();
        public delegate void OnLineItemViewChanged();
        public delegate void OnUpdatePricing();
        public delegate void VendorPricingGlobalChangesRequest(PricingGlobalChangesParam globalChanges);
        #endregion

        #region event handlers

        /// <summary>
        /// Runs when the worksheet's apply action fires. PricingUpdated is raised at the end even
        /// when parsing or the margin check failed and nothing was changed.
        /// </summary>
        private void OnApplyPricing(object sender, EventArgs e)
        {
            LineItemMasterList lineItemMasters = new LineItemMasterList();
            List<Guid> lineItemIDs = new List<Guid>();

            // With Apply To All checked, or with no line selected, every master in the quote is
            // targeted. Otherwise only the selected line's master is targeted.
            if (pricingWorksheetControl.ApplyToAll || wpfLineItemControl1.LineItemContainer.SelectedLineItem == null)
            {
                lineItemMasters = m_oQuote.LineItemMasters;
            }
            else if (wpfLineItemControl1.LineItemContainer.SelectedLineItem != null)
            {
                lineItemMasters.Add(wpfLineItemControl1.LineItemContainer.SelectedLineItem.LineItemMaster);
            }

            // The hook receives the quote, the target lines and the setup-charge flag. Later code
            // reads LinesToUpdate, ApplyChangesToSetupCharge and HideUpdatePreferenceMessage back
            // from these parameters.
            BeforeApplyPricingWorksheetParameters oParameters = new BeforeApplyPricingWorksheetParameters();
            oParameters.Quote = m_oQuote;
            oParameters.LinesToUpdate = lineItemMasters;
            oParameters.ApplyChangesToSetupCharge = pricingWorksheetControl.IncludeSetupCharges;

            m_oProgrammingPoints.BeforeApplyPricingWorksheet(oParameters);
            // Read back because the hook may have replaced the list of lines to update.
            lineItemMasters = oParameters.LinesToUpdate;

            PriceChanges priceChanges;
            // Both results are computed first. No item or setup charge is touched unless the
            // worksheet parsed and the margins are valid for the chosen lines.
            bool parseSuccess = pricingWorksheetControl.BuildPriceChanges(out priceChanges);
            bool marginValid = CheckMarginsValid(lineItemMasters, priceChanges);

            if (parseSuccess && marginValid)
            {
                // Evaluated once per apply, because every non-discountable item below needs the
                // same answer.
                bool useMarkup = PricingShared.UseMarkupPricing(m_oQuote, m_oAppObject);

                foreach (clsLineItemMaster quoteLine in lineItemMasters)
                {                    
                    // The stack walks the whole item tree without recursion. Top-level items pop
                    // in reverse list order, and each item's children are pushed after it has been
                    // processed.
                    Stack<clsLineItem> unprocessedItems = new Stack<clsLineItem>();
                    foreach (clsLineItem item in quoteLine.LineItems)
                    {
                        unprocessedItems.Push(item);
                    }

                    // Called before the walk, whose branches read
                    // quoteLine.VendorIndependentPricing.
                    quoteLine.SetVendorIndependentPricing(m_oAppObject.AppConfig.AllowVendorIndependentPricingChanges);
                    while (unprocessedItems.Count > 0)
                    {
                        clsLineItem processItem = unprocessedItems.Pop();

                        // Items on contract adjustment lines get no customer price changes and no
                        // vendor collection, but their children are still pushed and visited.
                        if (!quoteLine.ContractAdjustment)
                        {
                            // normal workflow pricing changes.
                            if (!quoteLine.IsDealerVendorLine || quoteLine.VendorIndependentPricing)
                            {
                                PriceChanges itemPriceChanges = priceChanges;
                                // Markup is dropped for connected accessories, and for
                                // non-discountable items when the quote does not use markup
                                // pricing. A clone is used so the shared priceChanges keeps its
                                // markup for the other items. Example: with MarkupPercentage 10
                                // and a connected accessory, the clone has both markup fields null
                                // and still applies the other changes.
                                if ((priceChanges.MarkupAmt.HasValue || priceChanges.MarkupPercentage.HasValue)
                                    && ((!processItem.Discountable && !useMarkup)
                                        || processItem.ConfiguratorType == ConfiguratorTypes.ConnectedAccessory))
                                {
                                    itemPriceChanges = priceChanges.Clone();
                                    itemPriceChanges.MarkupAmt = null;
                                    itemPriceChanges.MarkupPercentage = null;
                                }

                                itemPriceChanges.ApplyCustomerPriceChanges(processItem);                                
                          }
                        }
                        // Dealer-vendor lines that are not vendor-independent skip customer price
                        // changes. Their item IDs are gathered for the VendorPricingGlobalChanges
                        // event, and only the retention percentage is set here.
                        if (quoteLine.IsDealerVendorLine
                            && !quoteLine.VendorIndependentPricing
                            && !quoteLine.ContractAdjustment)
                        {
                            lineItemIDs.Add(processItem.LineItemID);
                            if (priceChanges.RetentionPct.HasValue)
                            {
                                processItem.SetRetentionPercentage(priceChanges.RetentionPct.Value);
                            }
                        }
                        // Children are pushed so nested items are processed later in the same
                        // loop.
                        if ((processItem.LineItems != null) && (processItem.LineItems.Count > 0))
                        {
                            processItem.LineItems.ForEach((item) =>
                            {
                                unprocessedItems.Push(item);
                            });
                        }
                    }

                    // Apply pricing changes to setup charges if the apply pricing to setup charge checkbox is checked
                    if (quoteLine.LineItemSourceType == LineItemSourceType.LineItem && oParameters.ApplyChangesToSetupCharge)
                    {
                        // Declared outside the loop so that, after the break, i still holds the
                        // matched charge's index for the write-back below.
                        int i = 0;
                        SetupCharge lineSetupCharge = null;
                        for (i = 0; i < m_oQuote.SetupCharges.Count; i++)
                        {
                            var setupCharge = m_oQuote.SetupCharges[i];
                            if (setupCharge.SetupChargeID == quoteLine.LineItemMasterID)
                            {
                                lineSetupCharge = setupCharge;
                                break;
                            }
                        }

                        // found setup charge, update fields
                        if (lineSetupCharge != null && priceChanges.ApplyChangesToSetupCharge(lineSetupCharge, m_oQuote.MarkupType))
                        {
                            m_oQuote.SetupCharges[i] = lineSetupCharge;
                            m_oAppObject.UpdateMarginFromQuote(null, lineSetupCharge, m_oQuote, true, false, m_bUseCustomerListPriceCodes);
                        }
                    }
                }

                // Apply pricing changes to ALL setup charges if the Apply To All (override changes) checkbox is checked
                if (pricingWorksheetControl.ApplyToAll && oParameters.ApplyChangesToSetupCharge)
                {
                    for(int i = 0; i < m_oQuote.SetupCharges.Count; i++)
                    {
                        var setupCharge = m_oQuote.SetupCharges[i];
                        if (priceChanges.ApplyChangesToSetupCharge(setupCharge, m_oQuote.MarkupType))
                        {
                            // collection override
                            m_oQuote.SetupCharges[i] = setupCharge;
                            m_oAppObject.UpdateMarginFromQuote(null, setupCharge, m_oQuote, true, false, m_bUseCustomerListPriceCodes);
                        }
                    }
                }

                // The event is raised only when dealer-vendor items were collected and a handler
                // is attached. It carries the same parsed changes and the quote's markup type.
                if (lineItemIDs.Count > 0 && VendorPricingGlobalChanges != null)
                {
                    PricingGlobalChangesParam globalChangesParams = new PricingGlobalChangesParam();
                    globalChangesParams.LineItemIDs = lineItemIDs;
                    globalChangesParams.PriceChanges = priceChanges;
                    globalChangesParams.QuoteMarkupType = m_oQuote.MarkupType;
                    globalChangesParams.FromDealerPoint = true;

                    VendorPricingGlobalChanges(globalChangesParams);
                }
            }

            //if margins are not valid and first parse was successful, don't duplicate warning message.
            bool changesSaved = false;
            // This runs only when parsing succeeded and margins are valid, so the preferences
            // are updated only with a successfully built set of price changes.
            if (parseSuccess && marginValid)
            {
                // With Apply To All, the hook can suppress the prompt and save silently. The
                // prompt is skipped when SaveAsQuotePreference is already checked, because the
                // next check saves in that case anyway.
                if (pricingWorksheetControl.ApplyToAll)
                {
                    if (oParameters.HideUpdatePreferenceMessage)
                    {
                        changesSaved = true;
                    }
                    else
                    {
                        if (!pricingWorksheetControl.SaveAsQuotePreference && MessageBox.Show(this, LineItemControlResources.Strings.Wouldyoualsoliketoupdateyourquotepreferenceswiththesepricingchanges, LineItemControlResources.Strings.UpdatePricing, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            changesSaved = true;
                        }
                    }
                }
                if (pricingWorksheetControl.SaveAsQuotePreference)
                {
                    changesSaved = true;
                }

                if (changesSaved)
                {
                    UpdateQuotePricingPreferences(priceChanges);
                }
            }
            if (PricingUpdated != null)
            {
                PricingUpdated();
            }
        }


        /// <summary>
        /// Does nothing, not even toggling the check mark, when no DisplayQuote handler is
        /// attached. Otherwise it flips the item, recomputes the pricing flags on the container
        /// settings, redraws the current view and asks for the quote to be displayed again.
        /// </summary>
        void HidePriceToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (DisplayQuote == null) { return; }
            ToolStripMenuItem item = (ToolStripMenuItem)sender;
            item.Checked = !item.Checked;

            SetPricingFlags(wpfLineItemControl1.LineItemContainer.Settings);
            wpfLineItemControl1.LineItemContainer.ClearAllItems(true);
            wpfLineItemControl1.LineItemContainer.ReDrawColumns(wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView);

            if (DisplayQuote != null)
            {
                DisplayQuote();
            }
        }

        /// <summary>
        /// Toggles between the Full and Lite views while keeping the user's selection. The selected
        /// lines and masters are captured first because ClearAllItems drops them.
        /// </summary>
        private void buttonLineItemView_Click(object sender, EventArgs e)
        {

            if (DisplayQuote == null) { return; }
            List<LineItemDisplayData> lastSelection = wpfLineItemControl1.LineItemContainer.GetSelectedLines();
            List<clsLineItem> lastSelectedLines = new List<clsLineItem>();
            List<clsLineItemMaster> lastSelectedMasterLines = new List<clsLineItemMaster>();
            foreach (LineItemDisplayData li in lastSelection)
            {
                if (li.IsLineItem)
                {
                    lastSelectedLines.Add(li.LineItem);
                }
                else if (li.IsLineItemMaster)
                {
                    lastSelectedMasterLines.Add(li.LineItemMaster);
                }
            }
            // Stays Lite, with no toggle, when the settings or the button's Tag are missing.
            LineItemControlViews currView = LineItemControlViews.Lite;

            // The Tag holds the view in effect before the click. Example: Tag Lite sets the view
            // to Full, so the button text becomes ShowFullLineInformation and the Tag becomes
            // Full. A second click reverses both.
            if (wpfLineItemControl1.LineItemContainer.Settings != null && buttonLineItemView.Tag != null)
            {
                currView = (LineItemControlViews)buttonLineItemView.Tag;
                if (currView == LineItemControlViews.Lite) //show ShowFull            
                {
                    wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView = LineItemControlViews.Full;
                }
                else //show ShowLimited
                {
                    wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView = LineItemControlViews.Lite;
                }

                if (wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView == LineItemControlViews.Lite) //show ShowFull
                {
                    buttonLineItemView.Text = LineItemControlResources.Strings.ShowLimitedLineInformation;
                    buttonLineItemView.Tag = LineItemControlViews.Lite;
                    wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView = LineItemControlViews.Lite;
                }
                else
                {
                    buttonLineItemView.Text = LineItemControlResources.Strings.ShowFullLineInformation;
                    buttonLineItemView.Tag = LineItemControlViews.Full;
                    wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView = LineItemControlViews.Full;
                }
            }

            // The price menu items are reset to their defaults, then set from the container
            // settings when there are any.
            SetDefaultLineItemPriceMenuItems();

            if (wpfLineItemControl1.LineItemContainer.Settings != null)
            {
                SetLineItemPriceMenuItems(wpfLineItemControl1.LineItemContainer.Settings);
            }
            try
            {
                Cursor = Cursors.WaitCursor;
                // Child-line visibility is reapplied to the quote before the rows are cleared and
                // rebuilt.
                m_oQuote.SetChildLineItemVisible(wpfLineItemControl1.LineItemContainer.Settings.ShowLineItemChildren);
                wpfLineItemControl1.LineItemContainer.ClearAllItems(true);
                // currView is the view before the toggle: the header stores the column widths
                // under it and then builds the columns of the new setting.
                wpfLineItemControl1.LineItemContainer.ReDrawColumns(currView);

                if (DisplayQuote != null)
                {
                    DisplayQuote();
                }
                // Turned off while the old selection is restored, so that selection changes do not
                // start pricing runs. Subtotals are calculated once explicitly before it is turned
                // back on.
                m_bRunPricingOnSelectionChange = false;
                wpfLineItemControl1.LineItemContainer.AddLineItemsToSelectedList(lastSelectedLines, lastSelectedMasterLines);
                CalculateAndDisplaySubTotals();
                m_bRunPricingOnSelectionChange = true;
            }
            finally
            {
                // Restores the cursor even if the redraw or redisplay throws.
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// A Tag of false means the custom data is shown. A click hides it, sets the text to
        /// ShowCustomLineItemData and sets the Tag to true. The next click reverses this.
        /// </summary>
        private void buttonHideCustomControls_Click(object sender, EventArgs e)
        {
            if (DisplayQuote == null) { return; }
            if (wpfLineItemControl1.LineItemContainer.Settings != null && buttonLineItemChildren.Tag != null)
            {
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (!(bool)buttonHideCustomControls.Tag)
                    {

                        wpfLineItemControl1.LineItemContainer.Settings.Quote.SetCustomLineItemControlVisibility(false);
                    }
                    else
                    {
                        wpfLineItemControl1.LineItemContainer.Settings.Quote.SetCustomLineItemControlVisibility(true);
                    }
                    wpfLineItemControl1.LineItemContainer.ClearAllItems(true);
                    wpfLineItemControl1.LineItemContainer.ReDrawColumns(wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView);

                    if (!(bool)buttonHideCustomControls.Tag)
                    {
                        buttonHideCustomControls.Text = LineItemControlResources.Strings.ShowCustomLineItemData;
                        buttonHideCustomControls.Tag = true;
                    }
                    else
                    {
                        buttonHideCustomControls.Text = LineItemControlResources.Strings.HideCustomLineItemData;
                        buttonHideCustomControls.Tag = false;
                    }

                    if (DisplayQuote != null)
                    {
                        DisplayQuote();
                    }
                }
                finally
                {
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// A Tag of false means child lines are hidden. A click sets ShowLineItemChildren, pushes
        /// it to the quote, redraws, then sets the text to HideChildLines and the Tag to true. The
        /// next click reverses this.
        /// </summary>
        private void buttonLineItemChildren_Click(object sender, EventArgs e)
        {
            if (DisplayQuote == null) { return; }
            if (wpfLineItemControl1.LineItemContainer.Settings != null && buttonLineItemChildren.Tag != null)
            {
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (!(bool)buttonLineItemChildren.Tag)
                    {
                        wpfLineItemControl1.LineItemContainer.Settings.ShowLineItemChildren = true;
                    }
                    else
                    {
                        wpfLineItemControl1.LineItemContainer.Settings.ShowLineItemChildren = false;
                    }
                    m_oQuote.SetChildLineItemVisible(wpfLineItemControl1.LineItemContainer.Settings.ShowLineItemChildren);
                    wpfLineItemControl1.LineItemContainer.ClearAllItems(true);
                    wpfLineItemControl1.LineItemContainer.ReDrawColumns(wpfLineItemControl1.LineItemContainer.Settings.LineItemControlView);

                    if (wpfLineItemControl1.LineItemContainer.Settings.ShowLineItemChildren)
                    {
                        buttonLineItemChildren.Text = LineItemControlResources.Strings.HideChildLines;
                        buttonLineItemChildren.Tag = true;
                    }
                    else
                    {
                        buttonLineItemChildren.Text = LineItemControlResources.Strings.ShowChildLines;
                        buttonLineItemChildren.Tag = false;
                    }

                    if (DisplayQuote != null)
                    {
                        DisplayQuote();
                    }
                }
                finally
                {
                    Cursor = Cursors.Default;
                }
            }
        }

        private void buttonLineItemPriceOptions_Click(object sender, EventArgs e)
        {
            // Opens the price options menu at the button's top-left corner.
            contextMenuStripLineItemPriceOptions.Show(buttonLineItemPriceOptions, new System.Drawing.Point(0, 0));
        }
        /// <summary>
        /// Places three controls right to left, each ending just left of its neighbour after both
        /// margins. Example: txtTotalGuestPrice.Left 500, margins of 3 and 3, and a label width of
        /// 80 put lblTotalGuestPrice.Left at 414.
        /// </summary>
        private void LineItemMasterContainer_Layout(object sender, LayoutEventArgs e)
        {
            this.SuspendLayout();
            lblTotalGuestPrice.Left = txtTotalGuestPrice.Left - txtTotalGuestPrice.Margin.Left - lblTotalGuestPrice.Margin.Right - lblTotalGuestPrice.Width;

            txtPromotionalDiscountAmount.Left = lblTotalGuestPrice.Left - lblTotalGuestPrice.Margin.Left - txtPromotionalDiscountAmount.Margin.Right - txtPromotionalDiscountAmount.Width;

            lblPromotionalDiscountAmount.Left = txtPromotionalDiscountAmount.Left - txtPromotionalDiscountAmount.Margin.Left - lblPromotionalDiscountAmount.Margin.Right - lblPromotionalDiscountAmount.Width;

            m_pnlSummary.AutoScroll = true;
            m_pnlSummary1Fill.Dock = DockStyle.Left;

            // Fixes the minimum sizes at their current sizes. When the summary panel shrinks below
            // them it scrolls, since AutoScroll is on, instead of squeezing the panels.
            m_pnlSummary1.MinimumSize = new Size(m_pnlSummary1.Width, m_pnlSummary1.Height);
            m_pnlSummary1Fill.MinimumSize = new Size(m_pnlSummary1Fill.Width, m_pnlSummary1Fill.Height);

            this.ResumeLayout();
        }
        #endregion

    }

}
