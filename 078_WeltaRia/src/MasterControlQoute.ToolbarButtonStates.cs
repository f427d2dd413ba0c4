/*
 * Works out the enabled, visible, text and tooltip state of the quote line-item toolbar from the
 * loaded quote, the read-only and application-disabled flags, configuration, the user's security
 * rights and the currently selected line item master and line item. UpdateToolbarButtons first
 * clears every listed button through DisableAllToolbarButtons, then turns buttons back on case by
 * case, branching on quote view versus PO view. It then settles the cancel and uncancel labels,
 * rebuilds the New and Insert configurator menus, and finally passes a snapshot of every toolbar
 * item to a programming point that may override it. The setup charge helpers remove and re-add
 * setup charges as line item masters in the WPF line item container, and they record the masters
 * they add in m_oSetupChargesAsLIMs so that the next refresh can delete exactly those. The two
 * deferred flags at the end are read and written under one shared lock object.
 */
namespace WeltaRia
{
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.CustomUIFramework.Events;
    using ZALDETIA.HelperClasses;
    using CenterpointQuoteControls;
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Windows;
    using System.Windows.Forms;
    using System.Windows.Interop;
    using TenTec.Windows.iGridLib;

    public partial class MasterControlQoute : UserControl
    {
        #region private functions
        /// <summary>
        /// Update the Toolbar Button states/options based on whether or not a quote is loaded/read-only and the number of line item masters
        /// </summary>
        private void UpdateToolbarButtons()
        {
            //Enable/disable based on various variables
            DisableAllToolbarButtons();

            // The reset has already run, so with no quote every button cleared by
            // DisableAllToolbarButtons stays disabled. Visibility, labels and the New and Insert
            // menus keep whatever state the previous call left.
            if (m_oQuote == null)
            { return; }                 //No quote loaded

            // Read once and reused, both in the editable test below and in the grid checks further
            // down.
            bool applicationDisabled = AppObject.ApplicationDisabled;
            // All three conditions must hold: the application is not disabled, the quote is not
            // canceled and the control is not read only. For example, a quote whose Cancled is
            // True makes this false, so New and Preferences stay disabled.
            bool quoteNotReadOnly = (!applicationDisabled && m_oQuote.Cancled != Quotation.CanceledStatus.True && !ReadOnly);

            this.tsbtnNewLine.Enabled = quoteNotReadOnly;
            this.tsbtnPreferences.Enabled = quoteNotReadOnly;
            // Touch Quote is enabled for any loaded quote, including read-only and canceled ones.
            this.tsbtnTouchQuote.Enabled = true;
            // The selection is read once here and used by every rule below; either value may be
            // null when nothing is selected.
            clsLineItemMaster limSelectedContainer = FindSelectedLIM(true);
            clsLineItem liSelected = FindSelectedLI(true, true);

            if (limSelectedContainer != null
                && limSelectedContainer.LineItemSourceType == Quotation.LineItemSourceType.SetupCharge)
            {
                // A setup charge master stops the update here. Only New, Preferences and Touch
                // Quote can be on at this point. Labels, visibility, cancel handling, the menu
                // rebuild and the programming point customization are all skipped for it.
                return;
            }

            // Copy buttons are only enabled if there is an LI or LIM that is selected and that item can be copied.
            this.tsbtnCopyLine.Enabled =
                this.tsbtnCopyLineSplit.Enabled =
                ZALDETIA.HelperClasses.CopyLineHelper.LineCanBeCopiedProactive(
                    quote: m_oQuote,
                    lineItemMaster: limSelectedContainer,
                    lineItem: liSelected,
                    appObject: AppObject,
                    inReadOnlyMode: ReadOnly,
                    calledFromPurchaseView: !lineItemMasterContainer.QuoteView);

            // In order to edit a custom product from the SAW2 customizer,
            // it must have been created by an internal user and have a manufacturer in the database.
            bool canEditThroughSAWForWebProduct =
                (liSelected != null)
                && liSelected.ConfiguratorType == ConfiguratorTypes.SAWForWeb
                && liSelected.CreatedByInternalUser
                && !AppObject.User.Manufacturer;

            // SAW2 Product should be able to view Item Info without Manufacturer
            // but it is not enabled when the customer price is zero per, so that
            // if there is no ESRP, Rep Firm Details do not show.
            bool canEditInItemInfo =
                (liSelected != null)
                && liSelected.ConfiguratorType == ConfiguratorTypes.SAWForWeb
                && liSelected.CreatedByInternalUser
                && liSelected.CustomerListPrice > 0;

            // Check setting for CP to override button label on toolbar.

            if (AppConfig.PriceModButtonName.Length > 0)
            {
                // The configured label replaces the discount button text only when it is
                // non-empty, and the tooltip then comes from the resource string. With an empty
                // setting the existing text stays.
                this.tsbtnDiscount.Text = AppConfig.PriceModButtonName;
                this.tsbtnDiscount.ToolTipText = CenterpointQuoteControlsResources.Strings.DiscountButtonTooltip;
            }

            // This line sets visibility only. The button is enabled only in quote view when the
            // grid has lines.
            this.tsbtnQuoteAttachments.Visible = AppObject.AppConfig.AllowQuoteAttachments;
            // The attachments button's designer resources are reapplied under one of two keys. A
            // null attachment list and an empty one both use the no-attachments key.
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(MasterControlQoute));
            if (m_oQuote.QuoteAttachments != null
                && m_oQuote.QuoteAttachments.Count > 0)
            {
                resources.ApplyResources(this.tsbtnQuoteAttachments, "tsbtnQuoteAttachments");
            }
            else
            {
                resources.ApplyResources(this.tsbtnQuoteAttachments, "tsbtnQuoteNoAttachments");
            }

            // The current tooltip text is treated as a composite format string, with the
            // configured singular retail quote name as its argument.
            this.tsbtnQuoteAttachments.ToolTipText = string.Format(
                this.tsbtnQuoteAttachments.ToolTipText,
                AppObject.AppConfig.SystemNameRetailQuoteSingular);

            // Visibility follows the configuration. The button is enabled only in quote view when
            // a line is selected.
            this.tsbtnViewAssessmentFields.Visible = AppObject.AppConfig.TQQuoteViewInCenterPoint;
            // Schedule Status is hidden by default and shown only below, for a manufacturer in a
            // Calnovio environment in quote view.
            this.tsbtnScheduleStatus.Visible = false;
            // Edit Return appears only when all three hold: the quote can contain returns under
            // the service-order setting, returns are shown in quote view, and the user is a
            // manufacturer.
            this.tsbtnEditReturn.Visible = m_oQuote.CanContainReturns(this.AppConfig.AllowReturnsOnServiceOrders)
                && this.AppConfig.ShowReturnsInQuoteView
                && this.AppObject.User.Manufacturer;

            // Shown only for service order child quotes whose service type is not retail service.
            // Its enabled state is computed only in quote view.
            this.tsbtnServiceQuote.Visible = (m_oQuote.ChildType == Quotation.ChildQuoteTypes.ServiceOrder
                && m_oQuote.ServiceType != Quotation.ServiceTypes.RetailService);

            // This keeps its CannotBeCanceled default unless quote view computes it for a selected line. So in
            // PO view, or with nothing selected, the plain Cancel button ends up disabled.
            CanLineBeCanceled howCanced = CanLineBeCanceled.CannotBeCanceled;

            // Favorites visibility follows the feature switch. Enabling happens only in quote
            // view, for window and door lines.
            this.tsbnFavoriteProduct.Visible = this.AppObject.AppConfig.EnableMyFavorites;
            // Both the text and the tooltip insert the configured singular favorites name into a
            // resource format string.
            this.tsbnFavoriteProduct.Text = string.Format(
                CenterpointQuoteControlsResources.Strings.SaveAsFavorite,
                this.AppObject.AppConfig.MyFavoritesNameSingular);
            this.tsbnFavoriteProduct.ToolTipText =
                string.Format(
                    CenterpointQuoteControlsResources.Strings.SaveTheSelectedLineItemAsFavorite,
                    this.AppObject.AppConfig.MyFavoritesNameSingular);

            // Verify Quote is hidden here and shown again only when the order-hold conditions in
            // quote view all hold.
            this.tsbtnVerifyQuote.Visible = false;
            // Advance Workflow is hidden on every call in this method.
            this.tsbtnAdvanceWorkflow.Visible = false;
            // Promotions are visible only to manufacturers with the EditQuotePromotions right. The
            // next line enables the button even though the reset cleared it.
            this.tsbtnQuotePromotions.Visible = AppObject.User.Manufacturer && userObject.ValidateSecurity("EditQuotePromotions");
            this.tsbtnQuotePromotions.Enabled = true;
            // The label is built from the configured singular template name. For example, a name
            // of "Template" gives "Template Options" and the tooltip "View the quote's Template
            // options".
            this.tsbtnTemplate.Text = AppObject.AppConfig.SystemNameTemplateSingular + " Options";
            this.tsbtnTemplate.ToolTipText = "View the quote's " + AppObject.AppConfig.SystemNameTemplateSingular + " options";
            this.tsbtnTemplate.Visible = this.AppObject.AppConfig.EnableContractQuoting;
            // Visible only with contract quoting turned on, and enabled only when the quote was
            // created from a template.
            this.tsbtnTemplate.Enabled = this.m_oQuote.WasCreatedFromTemplate;

            // Both the feature switch and the CanManageAccessories right are required for the
            // button to be visible.
            tsbtnManagedAccessories.Visible = this.AppObject.AppConfig.EnableManagedAccessories
                                                          && userObject.ValidateSecurity("CanManageAccessories");

            tsbtnManagedAccessories.Text = AppObject.AppConfig.SeparateShipDateToolbarButtonLabel;
            // The form name is trimmed and lower-cased, so case and spacing in the setting do not
            // matter. That form always takes image index 14. Any other form takes index 12 when
            // the quote has managed accessories and index 13 when it has none.
            if (AppObject.AppConfig.ManagedAccessoriesFormAssembly.Trim().ToLower() == "formseparateshipdates")
            {
                tsbtnManagedAccessories.ImageIndex = 14;
            }
            else if (m_oQuote.ManagedAccessories.Count > 0)
            {
                tsbtnManagedAccessories.ImageIndex = 12;
            }
            else
            {
                tsbtnManagedAccessories.ImageIndex = 13;
            }

            // Both copy buttons received the same Enabled value above, so this switch changes only
            // which of them is visible. With renumbering allowed, the split button replaces the
            // plain copy button.
            if (AppConfig.AllowLineRenumbering)
            {
                tsbtnCopyLine.Visible = false;
                tsbtnCopyLineSplit.Visible = true;
                // Copy and Insert is enabled only while both dates still equal DateTime.MinValue.
                // Once either date is set, it turns off.
                tsmiCopyAndInsert.Enabled = (m_oQuote.ContractDate == DateTime.MinValue && m_oQuote.FirstOrderDate == DateTime.MinValue); //Contract or First Order both not null
            }
            else
            {
                tsbtnCopyLine.Visible = true;
                tsbtnCopyLineSplit.Visible = false;
            }

            // Reload WPF is visible only to users holding the Developer right.
            tsbtnReloadWPF.Visible = userObject.ValidateSecurity("Developer");

            // Visibility comes from configuration and enabling from a security right,
            // independently, so the button can be visible but disabled.
            this.tsbtnQuoteDiscounts.Visible = this.AppObject.AppConfig.AllowQuoteDiscounts;
            this.tsbtnQuoteDiscounts.Enabled = userObject.ValidateSecurity("AllowQuoteDiscounts");
            // Enable the my build button if the quote has a my build line
            this.tsbtnMyBuild.Enabled = m_oQuote.HasMyBuildLine;

            // QuoteView selects the quote grid rules. The else branch applies the PO grid rules
            // instead.
            if (lineItemMasterContainer.QuoteView)
            {
                // These nested checks guard against a missing WPF control or container. Attribute
                // display, attachments, global changes, the CAD menu items, schedule status and
                // held items are reconsidered only when the grid has at least one line and the
                // application is not disabled. An empty quote leaves them all off.
                if (!(wpfLineItemControl == null))
                    if (!(wpfLineItemControl.LineItemContainer == null))
                        if (wpfLineItemControl.LineItemContainer.LineItemCollection.Count > 0 && !applicationDisabled)
                        {
                            tsbtnAttributeDisplay.Enabled = true;
                            tsbtnQuoteAttachments.Enabled = AppObject.AppConfig.AllowQuoteAttachments;
                            if (!ReadOnly)
                            {
                                ProgrammingPoints.AllowGlobalChangesSettings globalChangeSettings
                                    = new ProgrammingPoints.AllowGlobalChangesSettings(AppObject, m_oQuote);
                                // Global changes need two things: PO functionality is off or the
                                // quote is not booked, and the programming point allows it. For
                                // example, a booked quote with PO functionality on stays disabled
                                // whatever the programming point says.
                                tsbtnGlobalChanges.Enabled =
                                    (!AppObject.AppConfig.EnablePOFunctionality || !this.m_oQuote.WasBooked)
                                    && m_oProgrammingPoints.AllowGlobalChanges(globalChangeSettings);

                                if (AppObject.User.Manufacturer && AppObject.AppConfig.AllowDXFImport)
                                {
                                    tsmiCADExport.Visible = true;
                                }
                                else
                                {
                                    tsmiCADImport.Visible = false;
                                }

                                // Schedule Status is made both visible and enabled here. In every
                                // other case it keeps the hidden state set earlier in this method.
                                if (AppObject.User.Manufacturer && AppObject.RemoteDataAccessSQL.IsCalnovioEnvironment())
                                {
                                    tsbtnScheduleStatus.Visible = true;
                                    tsbtnScheduleStatus.Enabled = true;
                                }
                                // Held Items is enabled only in quote view, with lines present and
                                // the control not read only.
                                tsbtnHeldItems.Enabled = true;
                            }
                        }

                //Enable/disable items based on items from clsLineItemMaster class
                if (limSelectedContainer != null)
                {
                    // This is the only place howCanced is computed, and it happens only for a
                    // selected master in quote view. The cancel section further down reads the
                    // result.
                    howCanced =
						LineItemMasterHelper.LineCanBeCanceled(
							this.AppObject,
							this.m_oQuote,
							limSelectedContainer,
							this.ReadOnly,
							this.m_oProgrammingPoints);

					// The delete decision is left to the helper. It receives the selected master
					// and line, the read-only and disabled flags, and the masters added during
					// this session.
					this.tsbtnDeleteLine.Enabled =
						LineItemMasterHelper.LineCanBeDeleted(
							quote: this.m_oQuote,
							lim: limSelectedContainer,
							li: liSelected,
							appObject: this.AppObject,
							programmingPoints: this.m_oProgrammingPoints,
							inReadOnlyMode: this.ReadOnly,
                            applicationIsDisabled: applicationDisabled,
                            newLineItemMasters: this.m_oLineItemMastersAddedThisSession);

                    // Build More is enabled for any selected master in quote view. The assessment
                    // check near the end can still turn it off.
                    this.tsbtnBuildMore.Enabled = true;

					// This first branch covers read-only mode and a selected line that is canceled
					// or deleted.
					if (this.ReadOnly
					    || (null != liSelected
					        && (Quotation.CanceledStatus.True == liSelected.Canceled || liSelected.Deleted)))
                    {
                        // Because && binds tighter than ||, a special order line qualifies by
                        // itself. A user-optional install line also needs a manufacturer user with
                        // the CanEditInstallLines right. In this case only Edit is enabled.
                        if (liSelected != null
                            && (liSelected.ConfiguratorType == ConfiguratorTypes.SpecialOrder
                                || liSelected.Installable == Quotation.Installable.UserOptional
                                && this.userObject.Manufacturer
                                && this.userObject.ValidateSecurity("CanEditInstallLines")))
                        {
                            tsbtnEditLine.Enabled = true;
                        }
                        else
                        {
                            // Every other line in this branch gets CAD, scaled drawing and item
                            // info. Edit, discount and discount codes are added only for masters
                            // that are neither returns nor contract adjustments and whose line is
                            // not user-optional.
                            tsbtnCAD.Enabled = true;	//	Allow Manufacturer to view CAD Results

                            if (limSelectedContainer.ReturnLIM == ReturnLIMTypes.None && !limSelectedContainer.ContractAdjustment)
                            {
                                if (liSelected == null || (liSelected.Installable != Quotation.Installable.UserOptional))
                                {
                                    tsbtnEditLine.Enabled = true;
                                    tsbtnDiscount.Enabled = true;
                                    tsbtnDiscountCodes.Enabled = true; //Enable Discount Codes
                                }
                            }
                            tsbtnScaledDrawing.Enabled = true;
                            tsbtnItemInfo.Enabled = true;
                        }
                    }
                    else if (limSelectedContainer.IsDealerVendorLine
                             && m_oQuote.ChildType != Quotation.ChildQuoteTypes.ServiceOrder
                             && limSelectedContainer.ReturnLIM == ReturnLIMTypes.None
                             && !limSelectedContainer.ContractAdjustment)
                    {
                        // This covers dealer vendor masters outside service orders that are
                        // neither returns nor adjustments. Ordinary lines, and the case with no
                        // line selected, get discount, codes, drawing, edit and item info. Special
                        // order or user-optional lines get only Edit, and unlike the other
                        // branches no security right is checked.
                        if (liSelected == null || ((liSelected.Installable != Quotation.Installable.UserOptional) && (liSelected.ConfiguratorType != ConfiguratorTypes.SpecialOrder)))
                        {
                            tsbtnDiscount.Enabled = true;
                            tsbtnDiscountCodes.Enabled = true; //Enable Discount Codes
                            tsbtnScaledDrawing.Enabled = true;
                            tsbtnEditLine.Enabled = true;
                            tsbtnItemInfo.Enabled = true;
                        }
                        else if (liSelected.ConfiguratorType == ConfiguratorTypes.SpecialOrder || liSelected.Installable == Quotation.Installable.UserOptional)
                        {
                            tsbtnEditLine.Enabled = true;
                        }
                    }
                    else if (canEditThroughSAWForWebProduct)
                    {
                        // This covers web configurator lines created by internal users when the
                        // user is not a manufacturer. Only Item Info is considered, and it needs a
                        // customer list price above zero, so a price of 0 leaves it disabled.
                        tsbtnItemInfo.Enabled = canEditInItemInfo;
                        //let Item Info do the product level pricing, pricemod things via the import form to Item Info          
                    }
                    else
                    {
                        // This is the default branch. Edit, discount and insert need a master that
                        // is neither a return nor a contract adjustment.
                        if (limSelectedContainer.ReturnLIM == ReturnLIMTypes.None
                            && !limSelectedContainer.ContractAdjustment)
                        {
                            // Edit and the discount buttons are enabled even with no line
                            // selected, as long as the selected line, if any, is neither
                            // user-optional nor special order.
                            if (liSelected == null
                                || ((liSelected.Installable != Quotation.Installable.UserOptional)
                                    && (liSelected.ConfiguratorType != ConfiguratorTypes.SpecialOrder)))
                            {
                                tsbtnEditLine.Enabled = true;
                                tsbtnDiscount.Enabled = true;
                                tsbtnDiscountCodes.Enabled = true; //Enable Discount Codes
                            }
                            else if (liSelected.ConfiguratorType == ConfiguratorTypes.SpecialOrder
                                     || liSelected.Installable == Quotation.Installable.UserOptional
                                     && userObject.Manufacturer
                                     && userObject.ValidateSecurity("CanEditInstallLines"))
                            {
                                tsbtnEditLine.Enabled = true;
                            }

                            // Insert is enabled for any master that is neither a return nor an
                            // adjustment. Warranty needs a selected line with at least one
                            // warranty, so a null line gives false.
                            tsbtnInsertLine.Enabled = true;
                            tsbtnWarranty.Enabled = liSelected != null && (liSelected.Warranties.Count > 0);
                        }

                        // CAD, drawing and item info need an actual selected line that is neither
                        // user-optional nor special order. With no line selected they stay off,
                        // unlike Edit above.
                        if (liSelected == null || (liSelected.Installable != Quotation.Installable.UserOptional))
                        {
                            if (liSelected != null && (liSelected.ConfiguratorType != ConfiguratorTypes.SpecialOrder))
                            {
                                tsbtnCAD.Enabled = true;
                                tsbtnScaledDrawing.Enabled = true;
                                tsbtnItemInfo.Enabled = true;
                            }
                        }
                    }

                    // A return master with no source master, where the source is Guid.Empty, gets
                    // discount, codes, drawing and edit whichever branch ran above.
                    if (limSelectedContainer.ReturnLIM == ReturnLIMTypes.Return
                        && limSelectedContainer.SourceLineItemMaster == Guid.Empty)
                    {
                        tsbtnDiscount.Enabled = true;
                        tsbtnDiscountCodes.Enabled = true; //Enable Discount Codes
                        tsbtnScaledDrawing.Enabled = true;
                        tsbtnEditLine.Enabled = true;
                    }

                    //Check to disable if is a PO Include - code redundant in CenterpointProgrammingPoints.cs
                    if (this.AppObject.AppConfig.EnablePOFunctionality && this.m_oQuote.WasBooked
                        && !this.userObject.Manufacturer)
                    {
                        // This runs after all the branches above, so it turns discount back off
                        // for booked quotes with PO functionality. It applies to non-manufacturers
                        // holding either PO display right.
                        if (this.userObject.ValidateSecurity("DisplayPOLineItems")
                            || this.userObject.ValidateSecurity("DisplayPOLineItemsAdmin"))
                        {
                            tsbtnDiscount.Enabled = false; //PO Include Can't Discount
                        }
                    }
                }

                if (customLineItemData != null)
                {
                    // The current quote is assigned before EnableDisableButtons runs, so the
                    // custom data works against this quote. Guid.Empty is passed when no line is
                    // selected.
                    customLineItemData.Quote = m_oQuote;
                    customLineItemData.EnableDisableButtons(null == liSelected ?
                                                                Guid.Empty :
                                                                liSelected.LineItemID,
                                                                toolStripLineItems);
                }

                // For counter-sign, PO include, started-as-PO quotes, or quotes with a first order
                // date, Insert follows bResetNumberAfterDelete for non-return masters. A return
                // master keeps the value set above, and no selection forces Insert off.
                if (!ReadOnly)
                {
                    //PO Includes can still insert if created from quote not from scratch
                    if (m_oQuote.Status == Quotation.QuoteStatus.CounterSign
                        || m_oQuote.Status == Quotation.QuoteStatus.POInclude
                        || m_oQuote.StartedAsPO || m_oQuote.FirstOrderDate != DateTime.MinValue)
                    {
                        if (limSelectedContainer != null)
                        {
                            if (limSelectedContainer.ReturnLIM == ReturnLIMTypes.None)
                            {
                                tsbtnInsertLine.Enabled = this.bResetNumberAfterDelete;
                            }
                        }
                        else
                        {
                            tsbtnInsertLine.Enabled = false;
                        }
                    }
                }

                // Favorites apply only to window and door configurator lines, checked on the master's first
                // line or on the selected line.
                if (limSelectedContainer != null && limSelectedContainer.LineItems.Count > 0 && ((clsLineItem)limSelectedContainer.LineItems[0]).ConfiguratorType == ConfiguratorTypes.WindowAndDoor
                    || liSelected != null && liSelected.ConfiguratorType == ConfiguratorTypes.WindowAndDoor)
                {
                    // Favorites are enabled only while the feature switch is on. The cast assumes
                    // the master's first line item is a clsLineItem.
                    tsbnFavoriteProduct.Enabled = this.AppObject.AppConfig.EnableMyFavorites;
                }

                //Disable Items if PO Include
                if (m_oQuote.BookDate > DateTime.MinValue
                    || m_oQuote.ContractDate > DateTime.MinValue
                    || m_oQuote.SpecialOrderProcessComplete && this.AnyLinesSpecOrderComplete())
                {
                    // A booked or contracted quote, or one whose special order processing is
                    // complete, has Insert forced off here. The CanUncancel case in the cancel
                    // section can still turn it back on.
                    tsbtnInsertLine.Enabled = false;
                }

                if (m_bOpenFromOrderHoldForm
                    && userObject.Manufacturer
                    && AppConfig.EnableQuoteVerificationQueue
                    && m_oQuote.Status == Quotation.QuoteStatus.OrderHeld
                    && userObject.ValidateSecurity("CanVerifyQuotes"))
                {
                    // Verify Quote is shown only when every condition holds: opened from the order
                    // hold form, manufacturer user, verification queue enabled, quote status
                    // OrderHeld, and the CanVerifyQuotes right.
                    tsbtnVerifyQuote.Visible = true;
                }

                tsbtnQuotePromotions.Visible = AppObject.User.Manufacturer && userObject.ValidateSecurity("EditQuotePromotions");

                if (liSelected != null)
                {
                    // Assessment fields need both a selected line and the configuration flag.
                    tsbtnViewAssessmentFields.Enabled = AppObject.AppConfig.TQQuoteViewInCenterPoint;
                }

                // Service Quote is enabled when the quote has a source quote or no first order
                // date, and has no dealer vendors. For example, a quote with a first order date
                // and no source quote stays disabled.
                tsbtnServiceQuote.Enabled =
                    ((this.m_oQuote.SourceQuoteID != Guid.Empty || this.m_oQuote.FirstOrderDate == DateTime.MinValue)
                     && (this.m_oQuote.DealerVendors.Count == 0));

                // The event is published only when something has subscribed, so GetSelectedLines
                // runs only in that case.
                if (m_oCustomRegion != null
                    && m_oCustomRegion.RegionEventAggregator != null
                    && m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.UpdateCustomToolstripButtonsEvent>().HasSubscribers)
                {
                    CustomUI.UpdateCustomToolstripButtonsParameters updateCustomToolstripButtonsParameters =
                        new CustomUI.UpdateCustomToolstripButtonsParameters()
                        {
                            Quote = m_oQuote,
                            SelectedLIMs = GetSelectedLines(),
                            AppObject = AppObject,
                        };

                    m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.UpdateCustomToolstripButtonsEvent>().Publish(updateCustomToolstripButtonsParameters);
                }

            } //End if quote view
            else //if is PO
            {
                // In PO view, Preferences is always disabled, overriding the editable test above.
                this.tsbtnPreferences.Enabled = false;
                // The PO rules need both a selected line and a non-empty selected master ID on the
                // PO control.
                if ((null != liSelected) &&
                    (Guid.Empty != this.lineItemMasterContainer.LineItemControlPO.SelectedLineItemMasterID))
                {
                    if (liSelected.ConfiguratorType == ConfiguratorTypes.PriceAdjustment)
                    {
                        this.tsbtnItemInfo.Enabled = false;
                    }
                    // Client markup lines get Item Info unconditionally and skip the edit check.
                    if (liSelected.ConfiguratorType == ConfiguratorTypes.ClientMarkup)
                    {   // Enable Item Info for this one
                        this.tsbtnItemInfo.Enabled = true;
                    }
                    else
                    {
                        // Edit in PO view needs all of the following: the line is not editable
                        // through the web configurator, its quantity is zero, it is not canceled,
                        // and its last revision date is unset, not yet passed, or overridden by
                        // the CanChangeOrderAfterLRD right. For example, a revision date of
                        // yesterday without that right leaves Edit off.
                        if (!canEditThroughSAWForWebProduct
                            && (liSelected.Quantity == 0)
                            && (liSelected.Canceled == Quotation.CanceledStatus.False)
                            && ((liSelected.LastRevisionDate == DateTime.MinValue) || (DateTime.Today <= liSelected.LastRevisionDate) || this.userObject.ValidateSecurity("CanChangeOrderAfterLRD")))
                        {
                            this.tsbtnEditLine.Enabled = true;
                        }

                        if (canEditThroughSAWForWebProduct)
                        {
                            this.tsbtnItemInfo.Enabled = canEditInItemInfo;
                            // let Item Info do the product level pricing, pricemod things via the import form to Item Info
                        }
                        else
                        {
                            this.tsbtnItemInfo.Enabled = true;
                        }

                    }

                } // end if LIM is selected
                // In PO view, the PO control's selected master ID is passed as is, and it may be
                // Guid.Empty.
                if (null != customLineItemData)
                {
                    customLineItemData.Quote = m_oQuote;
                    customLineItemData.EnableDisableButtons(lineItemMasterContainer.LineItemControlPO.SelectedLineItemMasterID, toolStripLineItems);
                }
                // Attribute display is enabled when the PO grid has rows and the application is
                // not disabled.
                if ((null != this.lineItemMasterContainer.LineItemControlPO) &&
                    (0 < this.lineItemMasterContainer.LineItemControlPO.RowCount) && !applicationDisabled)
                {
                    tsbtnAttributeDisplay.Enabled = true;
                }
            }

            // The customer cancel labels use the abbreviation in their text and the singular name
            // in their tooltips.
            string cust = AppConfig.SystemNameCustomerPriceSingular;
            string cabrev = AppConfig.SystemNameCustomerPriceAbbreviation;

            //Handle cancel mods if lim is null
            this.tsbtnCancelLine.Text = CenterpointQuoteControlsResources.Strings.Cancel;
            // Both cancel buttons are reset to their plain Cancel labels and enabled on every
            // call, so an Uncancel label from an earlier selection does not linger. The checks
            // below then narrow them.
            this.tsbtnCancelLine.ToolTipText = CenterpointQuoteControlsResources.Strings.CancelToolTip;
            this.tsbtnCustomerCancel.Text = string.Format(CenterpointQuoteControlsResources.Strings.CustomerCancel, cabrev);
            this.tsbtnCustomerCancel.ToolTipText = string.Format(CenterpointQuoteControlsResources.Strings.CustomerCancelToolTip, cust);
            this.tsbtnCancelLine.Enabled = true;
            this.tsbtnCustomerCancel.Enabled = true;

            //Handle Quote Canceled, everything is disabled
            if (m_oQuote.Cancled == Quotation.CanceledStatus.True)
            {
                // A canceled quote disables both cancel buttons whatever the selection.
                tsbtnCancelLine.Enabled = false;
                tsbtnCustomerCancel.Enabled = false;
            }
            else
            {
                //Handle Each Cancel Situation: Doesnt have vendor, has vendor and lim has been changed, vendor lim
                if (limSelectedContainer == null || limSelectedContainer.DealerVendor == null || limSelectedContainer.DealerVendor.VendorID == 0)
                {
                    // With no vendor, or a vendor ID of 0, Customer Cancel is always off and the
                    // plain button follows howCanced.
                    tsbtnCustomerCancel.Enabled = false;
                    switch (howCanced)
                    {
                        // Error is treated the same as CannotBeCanceled. CanBeCanceled falls
                        // through to default and leaves the button enabled.
                        case CanLineBeCanceled.CannotBeCanceled:
                        case CanLineBeCanceled.Error:
                            tsbtnCancelLine.Enabled = false;
                            break;
                        case CanLineBeCanceled.CanUncancel:
                            // The button keeps its enabled state and only switches to the Uncancel
                            // wording.
                            tsbtnCancelLine.Text = CenterpointQuoteControlsResources.Strings.Uncancel;
                            tsbtnCancelLine.ToolTipText = CenterpointQuoteControlsResources.Strings.UncancelToolTip;
                            //Allow insert if is canceled line - this is still inside limSelectedContainer == null parens
                            if (!ReadOnly && (m_oQuote.Status == Quotation.QuoteStatus.CounterSign
                                || m_oQuote.Status == Quotation.QuoteStatus.POInclude
                                || m_oQuote.StartedAsPO || m_oQuote.FirstOrderDate != DateTime.MinValue))
                            {
                                // Read-only mode skips this test and falls through to the else
                                // branch, so Insert becomes enabled there.
                                this.tsbtnInsertLine.Enabled = this.bResetNumberAfterDelete;
                            }
                            else
                            {
                                this.tsbtnInsertLine.Enabled = true;
                            }
                            break;
                        case CanLineBeCanceled.CannotBeUnCanceled:
                            // The Uncancel wording is shown while the button stays disabled.
                            tsbtnCancelLine.Text = CenterpointQuoteControlsResources.Strings.Uncancel;
                            tsbtnCancelLine.ToolTipText = CenterpointQuoteControlsResources.Strings.UncancelToolTip;
                            tsbtnCancelLine.Enabled = false;
                            break; //Disable button, msg is in translation error
                        default:
                            break;
                    }
                }
                else
                {	// Vendor lines which have been changed
                    // For dealer vendor masters, Customer Cancel stays enabled unless every line
                    // is canceled without all of them being vendor-independent canceled. When all
                    // lines are vendor-independent canceled, it switches to the Customer Uncancel
                    // wording instead.
                    if (limSelectedContainer.IsDealerVendorLine)
                    {
                        tsbtnCancelLine.Enabled = false; //Disable always for DealerVendorLines
                        if (limSelectedContainer.AllLinesCanceled)
                        {
                            if (limSelectedContainer.AllLinesVendorIndependentCanceled)
                            {
                                tsbtnCustomerCancel.Text = String.Format(CenterpointQuoteControlsResources.Strings.CustomerUncancel, cabrev);
                                tsbtnCustomerCancel.ToolTipText = String.Format(CenterpointQuoteControlsResources.Strings.CustomerUncancelToolTip, cust);
                            }
                            else
                                tsbtnCustomerCancel.Enabled = false;
                        }
                    }
                    else
                    {
                        // When the master has a vendor but is not a dealer vendor line,
                        // CanUncancel shows either Customer Uncancel or plain Uncancel.
                        // CanBeCanceled leaves both buttons enabled, and any other result disables
                        // both.
                        if (howCanced == CanLineBeCanceled.CanUncancel)
                        {	// need to change the button if vendor lines
                            if (limSelectedContainer.AllLinesVendorIndependentCanceled)
                            {
                                tsbtnCustomerCancel.Text = String.Format(CenterpointQuoteControlsResources.Strings.CustomerUncancel, cabrev);
                                tsbtnCustomerCancel.ToolTipText = String.Format(CenterpointQuoteControlsResources.Strings.CustomerUncancelToolTip, cust);
                            }
                            else
                            {
                                tsbtnCancelLine.Text = CenterpointQuoteControlsResources.Strings.Uncancel;
                                tsbtnCancelLine.ToolTipText = CenterpointQuoteControlsResources.Strings.UncancelToolTip;
                                tsbtnCustomerCancel.Enabled = false;
                            }
                        }
                        else
                            if (howCanced != CanLineBeCanceled.CanBeCanceled)
                        { //Can customer cancel with Redline Fee
                            tsbtnCancelLine.Enabled = false;
                            tsbtnCustomerCancel.Enabled = false;
                        }
                    }
                }
            } //End not canceled

            //*For each customer defined configurator add a menu item under both buttons
            ConfiguratorStructList allConfigurators =
                this.AppObject.LocalDataAccess.GetAllConfigurators(true, false);

            // The full configurator list is loaded on every call, filtered by
            // CheckForServiceAllowed, and then narrowed for the current user and view by the
            // helper.
            allConfigurators = this.CheckForServiceAllowed(allConfigurators);

            ChooseConfiguratorHelper chooseConfiguratorHelper = new ChooseConfiguratorHelper(
                this.AppObject,
                this.m_oProgrammingPoints,
                allConfigurators,
                this.m_oQuote);

            // Get the configurator choice list for the current user.
            ConfiguratorChoiceList configuratorChoices =
                chooseConfiguratorHelper.GetConfiguratorsForUser(this.lineItemMasterContainer.QuoteView);

            // Clear the current configurators from the "New" and "Insert" buttons.
            this.tsbtnNewLine.DropDownItems.Clear();
            // Both menus are cleared before refilling, so repeated calls do not pile up duplicate
            // entries.
            this.tsbtnInsertLine.DropDownItems.Clear();

            // Add the menu items to the "New" and "Insert" buttons.
            foreach (ConfiguratorChoice choice in configuratorChoices)
            {
                // Each choice gets two separate menu items, because a ToolStripItem belongs to
                // only one owner collection at a time. Tag carries the choice for the click
                // handlers.
                ToolStripMenuItem newMenuItem = new ToolStripMenuItem(choice.DisplayName, null, new EventHandler(this.NewItem_Click));
                newMenuItem.Tag = choice;
                this.tsbtnNewLine.DropDownItems.Add(newMenuItem);
                newMenuItem = new ToolStripMenuItem(choice.DisplayName, null, new EventHandler(this.InsertItem_Click));
                newMenuItem.Tag = choice;
                this.tsbtnInsertLine.DropDownItems.Add(newMenuItem);
            }

            //*End for each customer configurator

            if (limSelectedContainer != null && limSelectedContainer.HasAssessmentWithoutConfiguration())
            {
                // A master with an assessment but no configuration overrides everything before it
                // and forces this set of buttons off. Edit, Delete, Cancel, New and Insert are not
                // in this set.
                tsbtnCAD.Enabled = false;
                tsbtnCopyLine.Enabled = false;
                tsbtnCopyLineSplit.Enabled = false;
                tsbtnCustomerCancel.Enabled = false;
                tsbtnDiscount.Enabled = false;
                tsbtnDiscountCodes.Enabled = false;
                tsbtnHeldItems.Enabled = false;
                tsbtnItemInfo.Enabled = false;
                tsbtnScaledDrawing.Enabled = false;
                tsbtnWarranty.Enabled = false;
                tsbnFavoriteProduct.Enabled = false;
                tsbtnBuildMore.Enabled = false;
                tsbtnMyBuild.Enabled = false;
            }

            // Allow client code the opportunity to customize the enabled/disabled state of the line item control toolbar items.
            if (toolStripLineItems != null)
            {
                // The programming point receives the quote, the selected master and a snapshot of
                // each top-level toolbar item's name, state and texts.
                ProgrammingPoints.CustomizeLineItemControlToolbarItemsParameters customizeLineItemControlToolbarItemsParameters =
                    new ProgrammingPoints.CustomizeLineItemControlToolbarItemsParameters(
                        appObject: this.AppObject,
                        quote: this.m_oQuote,
                        selectedLineItemMaster: limSelectedContainer);

                // Build a list of attribute objects based on the toolstrip items.
                foreach (ToolStripItem toolStripItem in toolStripLineItems.Items)
                {
                    customizeLineItemControlToolbarItemsParameters.ToolStripItemAttributes.Add(
                        new ProgrammingPoints.CustomizeLineItemControlToolbarItemsAttributes()
                        {
                            Name = toolStripItem.Name,
                            Enabled = toolStripItem.Enabled,
                            Visible = toolStripItem.Visible,
                            ToolTipText = toolStripItem.ToolTipText,
                            Text = toolStripItem.Text
                        });
                }

                // Call the programming point.
                ProgrammingPoints.CustomizeLineItemControlToolbarItemsResult customizeLineItemControlToolbarItemsResult =
                    m_oProgrammingPoints.CustomizeLineItemControlToolbarItems(customizeLineItemControlToolbarItemsParameters);

                // Check the results and modify the toolbar items accordingly.
                if (customizeLineItemControlToolbarItemsResult != null)
                {
                    foreach (ProgrammingPoints.CustomizeLineItemControlToolbarItemsAttributes itemAttribute in
                        customizeLineItemControlToolbarItemsResult.ToolStripItemAttributes)
                    {
                        // Find with searchAllChildren set to false matches only items directly in
                        // the strip, not drop-down entries. Every item sharing the name is
                        // updated.
                        ToolStripItem[] foundItems = toolStripLineItems.Items.Find(itemAttribute.Name, false);
                        if (foundItems != null && foundItems.Length > 0)
                        {
                            for (int counter = 0; counter < foundItems.Length; counter++)
                            {
                                // A null Enabled or Visible leaves that property unchanged. An
                                // empty Text or ToolTipText also leaves it unchanged, so a result
                                // cannot clear a label.
                                if (itemAttribute.Enabled != null)
                                {
                                    foundItems[counter].Enabled = itemAttribute.Enabled.Value;
                                }

                                if (itemAttribute.Visible != null)
                                {
                                    foundItems[counter].Visible = itemAttribute.Visible.Value;
                                }

                                if (!string.IsNullOrEmpty(itemAttribute.Text))
                                {
                                    foundItems[counter].Text = itemAttribute.Text;
                                }

                                if (!string.IsNullOrEmpty(itemAttribute.ToolTipText))
                                {
                                    foundItems[counter].ToolTipText = itemAttribute.ToolTipText;
                                }
                            }
                        }
                    }
                }
            }
        }//End UpdateToolbarButtons

        /// <summary>
        /// Only Enabled is cleared, and visibility is left alone. Items not listed here, such as
        /// Edit Return, Verify Quote, Reload WPF and managed accessories, keep their previous
        /// enabled state. The custom toolstrip event is published with a null payload, and only
        /// when it has subscribers.
        /// </summary>
        private void DisableAllToolbarButtons()
        {
            this.tsbtnAttributeDisplay.Enabled = false;
            this.tsbtnCAD.Enabled = false;
            this.tsbtnCancelLine.Enabled = false;
            this.tsbtnCopyLine.Enabled = false;
            this.tsbtnCopyLineSplit.Enabled = false;
            this.tsbtnCustomerCancel.Enabled = false;
            this.tsbtnDeleteLine.Enabled = false;
            this.tsbtnDiscount.Enabled = false;
            this.tsbtnDiscountCodes.Enabled = false;
            this.tsbtnTouchQuote.Enabled = false;
            this.tsbtnEditLine.Enabled = false;
            this.tsbtnGlobalChanges.Enabled = false;
            this.tsbtnHeldItems.Enabled = false;
            this.tsbtnInsertLine.Enabled = false;
            this.tsbtnItemInfo.Enabled = false;
            this.tsbtnNewLine.Enabled = false;
            this.tsbtnPreferences.Enabled = false;
            this.tsbtnQuoteAttachments.Enabled = false;
            this.tsbtnViewAssessmentFields.Enabled = false;
            this.tsbtnQuoteDiscounts.Enabled = false;
            this.tsbtnScaledDrawing.Enabled = false;
            this.tsbtnScheduleStatus.Enabled = false;
            this.tsbtnServiceQuote.Enabled = false;
            this.tsbtnTemplate.Enabled = false;
            this.tsbtnWarranty.Enabled = false;
            this.tsbtnQuotePromotions.Enabled = false;
            this.tsbnFavoriteProduct.Enabled = false;
            this.tsbtnBuildMore.Enabled = false;
            this.tsbtnMyBuild.Enabled = false;

            if (m_oCustomRegion != null
                && m_oCustomRegion.RegionEventAggregator != null
                && m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.DisableCustomToolstripEvent>().HasSubscribers)
            {
                m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.DisableCustomToolstripEvent>().Publish(null);
            }
        }

        // Setup charges for clients that want them to show as EZGrid lines as well as on print-outs
        private bool RefreshSetupChargeLineItems()
        {
            try
            {
                // A user without the ShowSetupChargesAsLineItems right gets true without any
                // change to the grid.
                if (!AppObject.User.ValidateSecurity("ShowSetupChargesAsLineItems"))
                { return true; }

                if (this.m_oSetupChargesAsLIMs != null)
                {
                    // Each previously added setup charge master is deleted from the container
                    // before the charges are rebuilt.
                    foreach (clsLineItemMaster lim in this.m_oSetupChargesAsLIMs)
                    {
                        // Since m_oSetupChargesAsLIMs just contains the newly added lines, the pertienent lines aren't passed to the enumerator
                        // so for each is confined
                        this.wpfLineItemControl.LineItemContainer.DeleteLineItemMaster(lim);
                    }
                    // The list is cleared before re-adding, so afterwards it holds only the
                    // masters added by this refresh.
                    this.m_oSetupChargesAsLIMs.Clear();
                    return this.AddSetupChargesAsLineItems();
                }
            }
            catch
            {
                // Any exception during the delete or re-add makes the refresh return false. A null
                // tracking list also leads to false, with nothing removed or added.
                return false;
            }
            return false;
        }

        private bool AddSetupChargesAsLineItems()
        {
            try
            {
                // As in the refresh, users without the right get true and nothing is added.
                if (!AppObject.User.ValidateSecurity("ShowSetupChargesAsLineItems"))
                { return true; }

                ArrayList scs = m_oQuote.SetupCharges;
                foreach (SetupCharge sc in scs)
                {
                    // One master is built for each setup charge on the quote, then added to the
                    // grid and to the tracking list in that order.
                    clsLineItemMaster lim = new clsLineItemMaster(sc);
                    // A charge whose name matches the configured client markup charge gets its
                    // first line's customer list price set to 0, but only when the zero-price
                    // setting is on.
                    if (sc.Name.Equals(AppObject.AppConfig.QuoteClientMarkupSetupChargeName) && AppObject.AppConfig.QuoteClientMarkupSetupChargeZeroCustomerPrice)
                    {
                        ((clsLineItem)lim.LineItems[0]).CustomerListPrice = 0; // since we never called update function
                    }
                    this.wpfLineItemControl.LineItemContainer.AddLineItemMaster(lim);
                    m_oSetupChargesAsLIMs.Add(lim);
                }
            }//End try finding setup charges
            catch
            {
                // If an exception occurs partway through, false is returned. Masters added before
                // the failure stay tracked, so the next refresh still removes them.
                return false;
            }
            return true;
        }

        /// <summary>
        /// Determines whether any of the lines in the quote have a status of Special Order Process Complete
        /// </summary>
        private bool AnyLinesSpecOrderComplete()
        {
            // The quote-level flag decides the result first. Only when it is false are the masters
            // scanned.
            bool boolRet = false;
            if (m_oQuote.SpecialOrderProcessComplete)
            { boolRet = true; }

            if (boolRet == false)
            {
                foreach (clsLineItemMaster lim in this.m_oQuote)
                {
                    // Only each master's first line item is checked, and masters with no lines are
                    // skipped. The scan stops at the first match.
                    if (lim.LineItems.Count > 0 && ((clsLineItem)lim.LineItems[0]).SpecialOrderProcessComplete)
                    {
                        boolRet = true;
                        break;
                    }
                }
            }
            return boolRet;
        }


        #endregion






        /// <summary>
        /// Indicates whether a method requesting deferred display of
        /// quote contents has been called when the handle is not available
        /// </summary>
        private bool DeferredDisplayQuoteRequired
        {
            get
            {
                // Both deferred flags share m_oDeferredLocker, so a read of either never overlaps
                // a write to either.
                lock (this.m_oDeferredLocker)
                {
                    return this.m_bDeferredDisplayQuoteRequired;
                }
            }
            set
            {
                lock (this.m_oDeferredLocker)
                {
                    this.m_bDeferredDisplayQuoteRequired = value;
                }
            }
        }
        /// <summary>
        /// Indicates whether the SetOpenFromOrderHoldForm method was called
        /// before the control's handle was visible.
        /// </summary>
        private bool DeferredOpenFromOrderHoldForm
        {
            get
            {
                // The same shared lock guards this flag as the display flag above.
                lock (this.m_oDeferredLocker)
                {
                    return this.m_bDeferredOpenFromOrderHoldForm;
                }
            }
            set
            {
                lock (this.m_oDeferredLocker)
                {
                    this.m_bDeferredOpenFromOrderHoldForm = value;
                }
            }
        }
    }
}
