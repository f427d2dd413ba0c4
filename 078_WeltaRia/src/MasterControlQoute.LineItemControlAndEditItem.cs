/*
 * Builds the settings for the line item grid and the line item master container from user security
 * rights, application config and this control's pricing flags, then initialises both controls and
 * subscribes to the PO line control's events. SetupLineItemControl first narrows the shared
 * pricing fields (bDealerCustomPriceVisible, bCustomerCustomPriceVisible,
 * bEditCustomTotalDealerPrice), and only then do the two Create methods read them, so that order
 * matters. The PO event handlers act only on the quote held in m_oQuote; they redisplay it and
 * mark it dirty. The largest handler updates a line to its latest PK through the matching
 * configurator and then reprices and renumbers the quote. PerformEditRequest maps an external edit
 * request onto the same edit, delete, copy, new-line and quantity operations the toolbar uses, and
 * reports failure through a message.
 */
namespace WeltaRia
{
    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CallOldParadigm;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.PerformanceData;
    using ZALDETIA.CommonLibrary.Quotation;
    using DorroTo.LineItemControl;
    using ZALDETIA.GeneralUI;
    using ZALDETIA.HelperClasses;
    using ZALDETIA.HelperClasses.Resources;
    using ZALDETIA.ICustomLineData;
    using WeltaRia.ProgrammingPoints;
    using ZALDETIA.UpdatePK;
    using ZALDETIA.User;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Linq;
    using System.Runtime;
    using System.Text;
    using System.Windows.Forms;
    using System.Xml;

    /// <summary>
    /// Control for quote and line item list display.
    /// </summary>
    public partial class MasterControlQoute : System.Windows.Forms.UserControl
    {
        #region LineItemControl Settings
        /// <summary>
        /// Packs the master container settings; the five view flags come from the security checks
        /// made in SetupLineItemControl, while the custom price flags are read from fields that
        /// SetupLineItemControl has already narrowed.
        /// </summary>
        private LineItemMasterContainerSettings CreateLineItemMasterContainerSettings(bool showQuoteView, bool showPOView, bool ShowPOViewLimited, bool ShowPOViewAdmin, bool ShowPOViewImmediate)
        {
            // Dealer price is shown only when the user preference does not hide it and the user is
            // either a manufacturer or lacks the HideDealerPricing right; for example, a
            // non-manufacturer holding that right gets false, while a manufacturer gets true
            // whatever rights they hold. The three customer custom columns (freight, labor, tax)
            // are each shown unless the matching Hide right is granted, and totals on the line
            // items tab are shown if the config enables them or the user holds the contractor
            // right.
            var lineItemMasterContainerSettings = new LineItemMasterContainerSettings(AppObject, m_oQuote)
            {
                ShowCustomDealerPrice = this.bDealerCustomPriceVisible,
                ShowCustomCustomerPrice = this.bCustomerCustomPriceVisible,
                ShowCashDeposit = userObject.ValidateSecurity("CashDeposit"),
                ShowDealerPrice = !AppObject.User.ApplicationPreferences.HideDealerPricing && (AppObject.User.Manufacturer || !AppObject.User.ValidateSecurity("HideDealerPricing")),
                ShowCalculateCost = userObject.ValidateSecurity("CalculateCost"),
                ShowDealerCustomPricing = this.bShowCustomTotalDealerPrice,
                EditDealerCustomPricing = this.bEditCustomTotalDealerPrice,
                TwoStepUser = this.bTwoStepUser,
                ShowDealerCustomTax = this.AppConfig.ShowDealerCustomTax,
                ShowDealerCustomFreight = this.AppConfig.ShowDealerCustomFreight,
                ShowDealerCustomMisc = this.AppConfig.ShowDealerCustomMisc,
                ShowPricingTotalsOnLineItemsTab = AppConfig.ShowPricingTotalsOnLineItemsTab || userObject.ValidateSecurity(AppConfig.ContractorSecuritySetting),
                EnablePOFunctionality = AppConfig.EnablePOFunctionality,
                QuoteViewAllowed = showQuoteView,
                POViewAllowed = showPOView,
                POViewAllowedLimited = ShowPOViewLimited,
                ShowPOViewAdmin = ShowPOViewAdmin,
                ShowPOViewImmediate = ShowPOViewImmediate,
                POControlAssemblyName = AppConfig.POLineControlAssembly,
                POControlClassName = AppConfig.POLineControlClass,
                POControlAssemblyPath = AppConfig.POLineControlAssemblyPath,
                ProgrammingPoints = m_oProgrammingPoints,
                ShowCustomerCustomFreight = !userObject.ValidateSecurity("HideCustomerCustomFreight"),
                ShowCustomerCustomLabor = !userObject.ValidateSecurity("HideCustomerCustomLabor"),
                ShowCustomerCustomTax = !userObject.ValidateSecurity("HideCustomerCustomTax")
            };
            return lineItemMasterContainerSettings;
        }

        /// <summary>
        /// Builds the grid settings from this control's fields, the application config and user
        /// rights. Configurators is not set here; SetupLineItemControl fills it in afterwards.
        /// </summary>
        private LineItemControlSettings CreateLineItemControlSettings()
        {
            LineItemControlSettings lineItemControlSettings = new LineItemControlSettings(AppObject, m_oQuote);

            lineItemControlSettings.ProgrammingPoints = m_oProgrammingPoints;
            lineItemControlSettings.LeadTimeVisible = bLeadTimeVisible;
            lineItemControlSettings.CommentVisible = bCommentVisible;

            lineItemControlSettings.CommentLocked = this.bCommentLock;
            lineItemControlSettings.DlrCustomPriceVisible = this.bDealerCustomPriceVisible;
            lineItemControlSettings.CtrCustomPriceVisible = this.bCustomerCustomPriceVisible;
            // Whether the dealer price can be edited is decided by the shared helper from the user
            // and config, not by a field of this control.
            lineItemControlSettings.EditDlrPrice = ZALDETIA.HelperClasses.GlobalChangesHelper.AllowEditDealerPrice(userObject, AppConfig);
            lineItemControlSettings.EditCtrPrice = this.bEditCustomerPrice;
            lineItemControlSettings.EditCustomLIQuantity = this.bEditCustomLIQuantity;
            lineItemControlSettings.PKVersionVisible = this.bPKVersionVisible;
            lineItemControlSettings.ColorUserEnteredParts = this.AppObject.AppConfig.ColorUserEnteredParts;
            // The quantity color is looked up by name from config, so a name that is not a known
            // color gives a Color with no ARGB value rather than an error.
            lineItemControlSettings.QuantityColor = System.Drawing.Color.FromName(this.AppObject.AppConfig.QtyColor);
            lineItemControlSettings.ShowExtraIcons = this.AppObject.AppConfig.ShowLineItemExtraIcons;
            lineItemControlSettings.CommentHeaderName = this.AppObject.AppConfig.CommentRoomFieldTitle;
            lineItemControlSettings.MaxCommentLength = this.AppObject.AppConfig.CommentRoomFieldLength;
            lineItemControlSettings.HideManufacturerPricesOnLIControl = this.AppObject.AppConfig.HideManufacturerPricesOnLIControl;
            lineItemControlSettings.ShowFirstLIOnly = this.AppObject.AppConfig.ShowFirstLIOnlyOnLIControl;
            lineItemControlSettings.LineItemAndLineItemMasterImages = this.m_oLineItemAndLineItemMasterImages;
            // When no quote is loaded, Guid.Empty is passed as the client ID, so HideCustomerPrice
            // decides the setting without a real client.
            lineItemControlSettings.HideCustomerPricing = AppObject.HideCustomerPrice(m_oQuote?.ClientID ?? Guid.Empty, false);
            lineItemControlSettings.ShowPromotionalCustomerPricing = AppObject.AppConfig.ShowPromotionalCustomerPricing;
            // The rejected column appears only when the RejectLines config and the RejectLines
            // user right are both on.
            lineItemControlSettings.ShowRejectedColumn = AppObject.AppConfig.RejectLines && AppObject.User.ValidateSecurity("RejectLines");
            lineItemControlSettings.ShowRemakeIcon = AppObject.AppConfig.ShowRemakeIcon;
            lineItemControlSettings.SpecialOrderBeforePricingSetDisplayTBD = AppObject.AppConfig.SpecialOrderBeforePricingSetDisplayTBD;
            lineItemControlSettings.OnlyDisplayCustomerPriceOnLIControl = AppObject.AppConfig.OnlyDisplayCustomerPriceOnLIControl;

            // The contractor right overrides the config. For example, with
            // OnlyDisplayCustomerPriceOnLIControl set in config, a contractor user still ends up
            // with false.
            if (AppObject.User.ValidateSecurity(AppObject.AppConfig.ContractorSecuritySetting))
            {
                lineItemControlSettings.OnlyDisplayCustomerPriceOnLIControl = false;
            }

            lineItemControlSettings.DisableHidePricingButtonOnLIControl = AppObject.AppConfig.DisableHidePricingButtonOnLIControl;
            lineItemControlSettings.UseWireFrameForImage = AppObject.AppConfig.UseWireFrameForCartLineImages;
            // The SKU column needs the production builder enabled, a loaded quote and the
            // ProductionBuilder_PreOrder status; a null quote short-circuits to false before
            // Status is read.
            lineItemControlSettings.ShowSKUIdentifierColumn = AppObject.AppConfig.ProductBuilderConfiguration.UseProductionBuilder && m_oQuote != null && m_oQuote.Status == QuoteStatus.ProductionBuilder_PreOrder;

            return lineItemControlSettings;
        }

        /// <summary>
        /// Sets up the grid and the master container for the current quote. It narrows the pricing
        /// fields, builds both settings objects, lets the programming points adjust them,
        /// initialises the controls and then wires the PO control's events.
        /// </summary>
        private void SetupLineItemControl(ConfiguratorStructList configurators)
        {
            // Security rights are read once here and passed on both to the master container
            // settings and to the PO control's Initialize.
            bool showQuoteView = userObject.ValidateSecurity("DisplayQuoteLineItems");
            bool showPOView = userObject.ValidateSecurity("DisplayPOLineItems");
            bool ShowPOViewAdmin = userObject.ValidateSecurity("DisplayPOLineItemsAdmin") || AppObject.User.Manufacturer;
            bool ShowPOViewLimited = userObject.ValidateSecurity("DisplayPOLineItemsLimted");
            bool ShowAllowBACPriceOverrideOnPOControl = userObject.ValidateSecurity("AllowBACPriceOverrideOnPOControl");
            bool ShowPOViewImmediate = userObject.ValidateSecurity("ExtUserPurchaseViewImmediate");

            // Toolbar button visibility comes straight from config, independent of the user's
            // rights.
            tsbtnCancelLine.Visible = AppConfig.EnableLineItemCancelButton;
            tsbtnCustomerCancel.Visible = AppConfig.AllowVendorIndependentCancellations;
            tsbtnItemInfo.Visible = AppConfig.EnableLineItemInfo;

            // A manufacturer on a non-dealer system always sees list prices; every other user sees
            // them unless they hold the HideListPrices right.
            if (this.bIsManufacturer && !AppObject.AppConfig.DealerSystem)
            {
                if (userObject.ValidateSecurity("CalculateCost"))
                {
                }
                wpfLineItemControl.LineItemContainer.ShowHideListPrice = true;
            }
            else
            {
                this.wpfLineItemControl.LineItemContainer.ShowHideListPrice = !this.userObject.ValidateSecurity("HideListPrices");
            }

            // The &= can only turn the flag off. It stays true only if it was already true, the
            // user is a manufacturer, and the user lacks HideDealerPriceButton; a true flag for a
            // non-manufacturer becomes false.
            this.bDealerCustomPriceVisible &= (this.bIsManufacturer && !userObject.ValidateSecurity("HideDealerPriceButton"));

            // This is narrowed the same way: an already visible customer price button is hidden
            // when the user holds HideCustomerPriceButton.
            this.bCustomerCustomPriceVisible &= (!userObject.ValidateSecurity("HideCustomerPriceButton"));

            // bitbucket 868: When editing customer pricing, two-step users authorized to see pricing only see dealer pricing and price option grid cells that
            // can be edited. Under this condition it only shows the customer price button on the manufacturer quote.
            if (userObject.ValidateSecurity("TwoStep") &&
                m_oQuote?.QuoteType != QuoteTypes.ContractDocument &&
                userObject.ValidateSecurity(AppConfig.ContractorSecuritySetting))
            {
                // With no quote loaded, m_oQuote?.QuoteType is null, which is not equal to
                // ContractDocument, so the TwoStep and contractor rights alone decide this case.
                bCustomerCustomPriceVisible = false;
            }

            // Editing the custom total dealer price needs all three: a manufacturer user, the show
            // flag, and the EditCustomTotalDealerPrice right.
            this.bEditCustomTotalDealerPrice = this.bIsManufacturer && this.bShowCustomTotalDealerPrice && userObject.ValidateSecurity("EditCustomTotalDealerPrice");

            // The settings are built only after the fields above have been narrowed, because
            // CreateLineItemControlSettings copies their current values.
            LineItemControlSettings lineItemControlSettings = CreateLineItemControlSettings();
            lineItemControlSettings.Configurators = configurators;

            LineItemMasterContainerSettings lineItemMasterContainerSettings = CreateLineItemMasterContainerSettings(showQuoteView, showPOView, ShowPOViewLimited, ShowPOViewAdmin, ShowPOViewImmediate);

            // The programming points hook receives both settings objects before either is applied,
            // so anything it changes overrides the values computed above.
            m_oProgrammingPoints.RunCustomLogicForLineItemControlSettings(lineItemControlSettings, lineItemMasterContainerSettings);

            // The master container takes its pricing flags from the grid settings before the grid
            // itself is initialised with those settings.
            this.lineItemMasterContainer.SetPricingFlags(lineItemControlSettings);
            wpfLineItemControl.LineItemContainer.Initialize(lineItemControlSettings, this.bDragNDropInside, false, false);

            tsbtnDetailPageStatus.Visible = bShowDetailPage;

            // The PO control is checked only after this Initialize, since LineItemControlPO can be
            // null afterwards.
            this.lineItemMasterContainer.Initialize(lineItemMasterContainerSettings);

            // Handlers are attached with +=, so each run of this method against the same PO
            // control adds one more subscription per event.
            if (lineItemMasterContainer.LineItemControlPO is not null)
            {
                // The PO line status codes are fetched from data access once, at initialisation,
                // and handed to the PO control together with the limited, admin and BAC override
                // rights.
                lineItemMasterContainer.LineItemControlPO.Initialize(ShowPOViewLimited,
                    oDataAccess.GetPOLineItemStatusCodes(), ShowPOViewAdmin, ShowAllowBACPriceOverrideOnPOControl, AppObject, m_oProgrammingPoints, customLineItemData);
                lineItemMasterContainer.LineItemControlPO.OnUpdateLineItemMaster += new OnUpdateLineItemMasterHandler(LineItemControlPO_OnUpdateLineItemMaster);
                lineItemMasterContainer.LineItemControlPO.RefreshLineItemMasters += new OnRefreshLineItemMasters(LineItemControlPO_RefreshLineItemMasters);
                lineItemMasterContainer.LineItemControlPO.OnSelectLineItemMaster += new OnSelectLineItemMasterHandler(LineItemControlPO_OnSelectLineItemMaster);
                lineItemMasterContainer.LineItemControlPO.OnDeleteLineItemMaster += new OnDeleteLineItemMasterHandler(LineItemControlPO_OnDeleteLineItemMaster);
                lineItemMasterContainer.LineItemControlPO.POQtyChanged += new OnPOQtyChanged(LineItemControlPO_POQtyChanged);
                lineItemMasterContainer.LineItemControlPO.QuoteSetDirty += new DorroTo.LineItemControl.OnQuoteSetDirtyHandler(LineItemControlPO_QuoteSetDirty);
                lineItemMasterContainer.LineItemControlPO.POLineItemDragOut += new POLineItemEventHandler(lineItem1_DragOut);
                lineItemMasterContainer.LineItemControlPO.ReorderFlagChecked += LineItemControlPO_ReorderFlagChecked;
            }
        }

        /// <summary>
        /// Handles a quantity change in the PO view. The service charge check may replace
        /// LineItemMaster through the ref parameter, and only when it reports a replacement is the
        /// line saved, the quote redrawn and the quote marked heavily dirty.
        /// </summary>
        private void LineItemControlPO_POQtyChanged(clsQuotation Quote, clsLineItemMaster LineItemMaster, float QuoteQty, float POQty, ConfiguratorTypes LIConfigType)
        {
            // Events raised for any quote other than the one this control shows are ignored.
            if (Quote != m_oQuote)
            {
                return;
            }

            // The configurator ID is resolved from the line's configurator type so that the
            // service charge check can work with it.
            Guid configuratorId = AppObject.LocalDataAccess.GetConfiguratorID(LIConfigType);
            bool replaceLine = ValidateAndUpdateServiceChargeForPOQtyChange(ref LineItemMaster, QuoteQty, configuratorId);
            if (replaceLine)
            {
                m_oQuote.EditLineItemMaster(LineItemMaster);
                DisplayQuote();
                // This is set after DisplayQuote so that the redraw ends with the PO view showing.
                lineItemMasterContainer.ShowPOView = true;
                QuoteSetDirty(true, m_oQuote);
            }
        }

        /// <summary>
        /// Passes the PO control's heavy/light flag through unchanged, together with the current
        /// quote.
        /// </summary>
        private void LineItemControlPO_QuoteSetDirty(bool bHeavy)
        {
            QuoteSetDirty(bHeavy, m_oQuote);
        }

        /// <summary>
        /// Deletes are accepted only for the quote this control shows; DeleteItem does the actual
        /// removal.
        /// </summary>
        private void LineItemControlPO_OnDeleteLineItemMaster(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LineItemMaster)
        {
            if (Quote != m_oQuote)
            {
                return;
            }

            DeleteItem(LineItemMaster);
        }

        private void LineItemControlPO_OnSelectLineItemMaster(System.Guid lineItemMasterID)
        {
            SelectLineItemMaster(lineItemMasterID);
        }

        /// <summary>
        /// Selects the line item master with the given ID, or clears the selection when the ID is empty,
        /// and updates the toolbar buttons.
        /// </summary>
        /// <param name="lineItemMasterID"></param>
        public void SelectLineItemMaster(Guid lineItemMasterID)
        {
            // An empty ID clears the grid selection instead of looking up a master.
            if (lineItemMasterID != Guid.Empty)
            {
                // Whatever GetLineItemMaster returns, including null for an unknown ID, is passed
                // to the grid unchanged.
                clsLineItemMaster lineItemMaster = m_oQuote.GetLineItemMaster(lineItemMasterID);
                this.wpfLineItemControl.LineItemContainer.SelectLineItemMaster(lineItemMaster);
            }
            else
                this.wpfLineItemControl.LineItemContainer.SelectLineItemMaster((ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster)null);
            // The toolbar is refreshed in both branches, so the button Enabled states always
            // reflect the new selection.
            UpdateToolbarButtons();
        }

        private void LineItemControlPO_RefreshLineItemMasters()
        {
            DisplayQuote();
        }

        /// <summary>
        /// Updates a PO line to its latest PK. It rejects lines that are not shown, are outdated,
        /// are custom without the needed right, or are locked, and then runs the configurator whose
        /// ID matches the line. Each rejection path calls ResetLineItem so the PO grid reverts the
        /// row. On success it reprices, saves, renumbers, refreshes and dirties the quote.
        /// </summary>
        private void LineItemControlPO_OnUpdateLineItemMaster(Guid lineItemMasterID, Guid lineItemID)
        {
            //go find the Master that contains the ID passed in.
            ZALDETIA.CommonLibrary.ConfiguratorStructList oConfigurators = AppObject.LocalDataAccess.GetAllConfigurators(true, false);

            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster = m_oQuote.GetLineItemMaster(lineItemMasterID);
            //make sure the line item master can be found first
            DorroTo.LineItemControl.LineItemDisplayData lineDisplayData = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItemMaster(lineItemMaster.LineItemMasterID);
            // A line with no display row, or one whose row is marked Older, is not updated.
            if ((lineDisplayData == null) || lineDisplayData.DisplayStatus == LineItemDisplayStatus.Older)
            {
                this.lineItemMasterContainer.LineItemControlPO.ResetLineItem(lineItemID);
                return;
            }

            // Only the first line item's configurator type decides whether the line counts as
            // custom.
            if (lineItemMaster.LineItems.Count > 0)
            {
                if (((clsLineItem)lineItemMaster.LineItems[0]).ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.Custom && !userObject.ValidateSecurity("CustomLineItem"))
                {
                    ZALDETIABox.Show(Strings.PermissionDenied, CenterpointQuoteControlsResources.Strings.Error);
                    this.lineItemMasterContainer.LineItemControlPO.ResetLineItem(lineItemID);

                    return;
                }
            }
            List<int> brandList = new List<int>();
            brandList.Add(lineItemMaster.BrandID);

            //don't allow the user to update the line if it is locked
            if (lineItemMaster.MissingPK || (lineItemMaster.IsLocked && !this.ICanEditThisLine(lineItemMaster.ConfiguratorVersion)))
            {
                // A line missing its PK is always rejected; a locked line is allowed only when
                // ICanEditThisLine accepts its configurator version.
                ZALDETIABox.Show(Strings.PermissionDeniedYouDoNotHaveThisPKVersion, CenterpointQuoteControlsResources.Strings.Error);
                this.lineItemMasterContainer.LineItemControlPO.ResetLineItem(lineItemID);
                return;
            }

            // Fix #4414 speed up - built a hashtable of [oConfigurators] for quick lookup in callconfigurator class.
            Hashtable ht = new Hashtable();
            // Builds an ID-to-configurator lookup that is passed to CallConfigurator.
            // Hashtable.Add throws on a repeated key, so this needs each ConfiguratorID in the
            // list to be distinct.
            foreach (ConfiguratorStruct config in oConfigurators)
            {
                ht.Add(config.ConfiguratorID, config);
            }
            ///////////////////////////////////////////////////////
            // Configurator Section
            ///////////////////////////////////////////////////////

            if (oConfigurators.Count > 0)
            {
                // Walks the same configurator list the lookup was built from, looking for the
                // configurator that owns this line.
                System.Collections.IEnumerator myEnumerator = oConfigurators.GetEnumerator();
                myEnumerator.Reset();
                //loop through all of of the configurators associated with this profile and add a new menu item for each
                while (myEnumerator.MoveNext())
                {
                    ConfiguratorStruct configurator = (ConfiguratorStruct)myEnumerator.Current;

                    //make sure the line item master configurator matches the config in the list
                    Guid configId = lineItemMaster.GetConfiguratorIDForUpdates();
                    // Only the configurator whose ID equals the line's update configurator ID is
                    // used; both branches inside return, so at most one configurator is ever
                    // tried.
                    if (configurator.ConfiguratorID == configId)
                    {  // updated values for use below
                        // The configurator gets the full lookup table and the current quote, and
                        // the hosting form's window handle is given to it as its parent.
                        CallConfigurator launchConfig = new CallConfigurator(configurator, AppObject, m_oProgrammingPoints, m_oQuote, ht);
                        launchConfig.ParentWindowHandle = ParentForm.Handle;

                        //don't update quote headers or change taxable, freight surcharge, misc surchages
                        string sUpdatePKOutmessage = "";

                        //do the actual update
                        if (launchConfig.UpdatePKToLatest(ref lineItemMaster, ref sUpdatePKOutmessage, true, true, false, false))
                        {
                            //Customer Price Discount.
                            if (PricingHelper.CanUpdateQuoteDiscount(fCustomerDiscount, m_oQuote, AppObject, bReOrderQuote))
                            {
                                // The customer discount is applied to the updated line only when
                                // PricingHelper allows discount updates for this quote, for
                                // example not when it rules out a reorder quote.
                                Pricing.UpdatePricing(lineItemMaster, fCustomerDiscount, this.AppConfig.DiscountUserEnteredParts);
                            }

                            // Margins are recomputed with tiered promotions over the masters the
                            // quote returns for repricing under the updated line's brand, not only
                            // over the updated line.
                            CommonLibrary.Quotation.LineItemMasterList list = m_oQuote.GetLineItemMastersToReprice(lineItemMaster.BrandID);
                            PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, this.bUseCustomerListPriceCodes, list, lineItemMaster.BrandID, true);

                            // The updated master is stored in the quote before the grid row is
                            // refreshed, so the refresh shows the new data.
                            m_oQuote.EditLineItemMaster(lineItemMaster);

                            wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(lineItemMasterID);

                            //whenever the line changes we should re-sequence if this is a quote not a po
                            if (m_oQuote.Status == QuoteStatus.Original ||
                                m_oQuote.Status == QuoteStatus.Registered ||
                                m_oQuote.Status == QuoteStatus.ProductionBuilder_SKU)

                            {
                                // && binds tighter than ||, so this reads bResetNumberAfterDelete
                                // || (never ordered && not SalesOrder). For example, with
                                // bResetNumberAfterDelete true, the lines are renumbered even on a
                                // quote that has already been ordered.
                                if (this.bResetNumberAfterDelete || (m_oQuote.FirstOrderDate == System.DateTime.MinValue) && m_oQuote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.SalesOrder)
                                {
                                    m_oQuote.ResetLineItemMasterNumber();
                                }
                            }
                            else
                            {
                                // For any other status, lines are renumbered only when the quote
                                // has never been ordered (FirstOrderDate is MinValue) and is not a
                                // SalesOrder.
                                if (m_oQuote.FirstOrderDate == System.DateTime.MinValue && m_oQuote.Status != ZALDETIA.CommonLibrary.Quotation.QuoteStatus.SalesOrder)
                                {
                                    m_oQuote.ResetLineItemMasterNumber();
                                }
                            }

                            //view the new line
                            wpfLineItemControl.LineItemContainer.SelectLineItemMaster(lineItemMaster);

                            //Update PK with line item quantity
                            this.m_oEditItemShared.OnLineItemEdit(m_oQuote, lineItemMaster.LineItemMasterID);

                            //Reload the Quote
                            this.m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);

                            //select the new line
                            LineItemEdited(lineItemMaster.LineItemMasterID);
                            // The dirty flag is set last.
                            DisplayQuote();

                            // The heavy dirty flag is set only after the quote has been
                            // redisplayed.
                            QuoteSetDirty(true, m_oQuote);
                            return;
                        }
                        else
                        {
                            // If the PK update fails, the user can choose to see the errors; the
                            // line is left unchanged either way.
                            if (MessageBox.Show(CenterpointQuoteControlsResources.Strings.ErrorsOccuredWhenAttemptingToUpdatePKOnTheLineTheLineWillNotBeUpdatedWouldYouLikeToViewTheErrors, CenterpointQuoteControlsResources.Strings.ErrorUpdatingPK, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                            {
                                StringBuilder sbMessage = new StringBuilder();
                                System.Xml.XmlDocument xdUpdatePKOutmessage = new XmlDocument();
                                // The out message is parsed as XML, and each child element of its
                                // root is read as one error entry.
                                xdUpdatePKOutmessage.LoadXml(sUpdatePKOutmessage);
                                foreach (XmlNode xnErrorMessage in xdUpdatePKOutmessage.DocumentElement.ChildNodes)
                                {
                                    if (xnErrorMessage != null && xnErrorMessage.Attributes["ErrorLevel"] != null)
                                    {
                                        // ErrorLevel is an integer cast to
                                        // PKConversionErrorLevels; a value that matches none of
                                        // the three cases gets no prefix, but its text is still
                                        // appended.
                                        switch ((PKConversionErrorLevels)Convert.ToInt32(xnErrorMessage.Attributes["ErrorLevel"].Value))
                                        {
                                            case PKConversionErrorLevels.Error:
                                                sbMessage.Append("Error: ");
                                                break;

                                            case PKConversionErrorLevels.FatalError:
                                                sbMessage.Append("Fatal Error: ");
                                                break;

                                            case PKConversionErrorLevels.Warning:
                                                sbMessage.Append("Warning: ");
                                                break;
                                        }
                                        sbMessage.Append(xnErrorMessage.Attributes["Value"].Value + Environment.NewLine + Environment.NewLine);
                                    }
                                }
                                // All collected messages are shown together in one modal dialog.
                                FormViewMessage oErrorMessages = new FormViewMessage(sbMessage.ToString());
                                oErrorMessages.ShowDialog();
                            }

                            // The PO row is reset whether or not the user chose to view the
                            // errors.
                            this.lineItemMasterContainer.LineItemControlPO.ResetLineItem(lineItemID);
                            return;
                        }
                    }
                }
                // This is reached only when no configurator ID matched the line; when the
                // configurator list is empty, the method ends without a message or a reset.
                ZALDETIABox.Show(Strings.NoConfiguratorIsInstalledToConfigureThisItem, CenterpointQuoteControlsResources.Strings.Notification);
                this.lineItemMasterContainer.LineItemControlPO.ResetLineItem(lineItemID);
            }
        }
        #endregion LineItemControl Settings

        /// <summary>
        /// This function does the work for checking the line master and all its line items to see
        /// if any of these line items has an overriden dealer price
        /// </summary>
        /// <param name="oLI"></param>
        /// <returns></returns>
        private bool LineDealerPriceOverriden(CommonLibrary.Quotation.clsLineItem oLI)
        {
            // Checks the line item and then its children depth-first, returning true at the first
            // override found; for example, an override set only on a grandchild still makes the
            // top line report true. A line with no children returns only its own flag.
            if (oLI.OverrideDealerPrice)
            {
                return true;
            }

            for (int i = 0; i < oLI.LineItems.Count; i++)
            {
                if (LineDealerPriceOverriden(oLI.LineItems[i]))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Marks the quote dirty with the light flag (false), unlike the PO handlers above, which
        /// pass true.
        /// </summary>
        private void QuoteSetDirtyCustom()
        {
            //dirty the quote
            QuoteSetDirty(false, m_oQuote);
        }

        #region new quote events
        /// <summary>
        /// Perform an edit request received.
        /// </summary>
        /// <param name="oLIM">The line to perform the edit on.</param>
        /// <param name="InputData">The input data that accompanies the edit.</param>
        /// <param name="sErrorMessage">An error message(output).</param>
        public bool PerformEditRequest(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, QuoteInputData InputData, ref string sErrorMessage, DateTime startTimeOpenConfigurator)
        {
            // Stays false for any branch that does not set it, including request types without a
            // case and a ChangeQuantity request whose display row is not found.
            bool performedSuccessfully = false;

            // The line is selected first so that the toolbar Enabled states checked below reflect
            // this line; a null line skips the selection and uses the current button states.
            if (oLIM != null)
            {
                SelectLineItemMaster(oLIM.LineItemMasterID);
            }

            switch (InputData.LineEditRequest)
            {
                case ZALDETIA.CommonLibrary.LineEditRequestType.EditLine:
                    // An edit runs only when the toolbar would allow it; otherwise the reason is
                    // returned in sErrorMessage.
                    if (tsbtnEditLine.Enabled)
                    {
                        performedSuccessfully = EditItem(oLIM, startTimeOpenConfigurator);
                    }
                    else
                    {
                        sErrorMessage = CenterpointQuoteControlsResources.Strings.EditingOfTheSelectedLineIsNotAllowed;
                    }
                    break;

                case ZALDETIA.CommonLibrary.LineEditRequestType.DeleteLine:
                    if (tsbtnDeleteLine.Enabled)
                    {
                        DeleteItem(oLIM);

                        // Success is judged by looking the master up again after DeleteItem: if it
                        // is still in the quote, the deletion is reported as failed.
                        if (m_oQuote.GetLineItemMaster(oLIM.LineItemMasterID) is not null)
                        {
                            sErrorMessage = CenterpointQuoteControlsResources.Strings.TheDeletionOfTheSelectedLineFailed;
                        }
                        else
                        {
                            performedSuccessfully = true;
                        }
                    }
                    else
                    {
                        sErrorMessage = CenterpointQuoteControlsResources.Strings.DeletionOfTheSelectedLineIsnotAllowed;
                    }

                    break;

                case ZALDETIA.CommonLibrary.LineEditRequestType.CopyLine:
                    // Either copy button being enabled allows the copy.
                    if (tsbtnCopyLine.Enabled || tsbtnCopyLineSplit.Enabled)
                    {
                        Guid guidNewCopy = Guid.Empty;
                        if (!CopyItem(oLIM, false, false, ref guidNewCopy, false, -1, ref sErrorMessage))
                        {
                            // A message set by CopyItem is kept; the generic copy failure text is
                            // used only when CopyItem left the message empty.
                            if (string.IsNullOrEmpty(sErrorMessage))
                            {
                                sErrorMessage = CenterpointQuoteControlsResources.Strings.TheCopyingOfTheSelectedLineFailed;
                            }
                        }
                        else
                        {
                            performedSuccessfully = true;
                        }
                    }
                    else
                    {
                        sErrorMessage = CenterpointQuoteControlsResources.Strings.CopyingOfTheSelectedLineIsNotAllowed;
                    }
                    break;

                case ZALDETIA.CommonLibrary.LineEditRequestType.NewLine:
                    if (tsbtnNewLine.Enabled)
                    {
                        performedSuccessfully = NewItem(false, false, userObject.ApplicationPreferences.DefaultConfiguratorChoice, out ConfigurationSessionPerformanceInfo launcherInfo);
                        // The progress dialog is closed after the new line attempt, whether it
                        // succeeded or not.
                        CloseQuoteOpenProgressDialog();
                    }
                    else
                    {
                        sErrorMessage = CenterpointQuoteControlsResources.Strings.NewLinesArenotCurrentlyAllowedInTheSystem;
                    }
                    break;

                case CommonLibrary.LineEditRequestType.ChangeQuantity:
                    // This column is the one used for the edit and text checks below, with no
                    // other column tried.
                    LineItemDisplayColumns oLIManager_Column = LineItemDisplayColumns.UDF1;
                    CommonLibrary.Quotation.clsLineItem oLineItem = null;

                    // A NaN quantity returns false at once, before any line is looked up.
                    if (Single.IsNaN(InputData.NewQuantity))
                    {
                        sErrorMessage = CenterpointQuoteControlsResources.Strings.TheQuantityEnteredIsNotValid;
                        return false;
                    }

                    // When a line item ID is given and found, the check targets that item's
                    // display row; otherwise it targets the master's row.
                    if (InputData.LineItemID != Guid.Empty)
                    {
                        oLineItem = oLIM.GetLineItem(InputData.LineItemID);
                    }

                    DorroTo.LineItemControl.LineItemDisplayData oDisplayData = null;

                    if (oLineItem != null)
                    {
                        oDisplayData = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItem(oLineItem.LineItemID);
                    }
                    else
                    {
                        oDisplayData = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItemMaster(oLIM.LineItemMasterID);
                    }

                    // If no display row is found, the request ends as failed with no error message
                    // set.
                    if (null != oDisplayData)
                    {
                        if (oDisplayData.AllowEdit(oLIManager_Column))
                        {
                            // The new quantity is validated as its ToString text under the Dealer
                            // price type before it is applied.
                            if (oDisplayData.AllowEditedText(oLIManager_Column, LineItemDisplayPriceTypes.Dealer, InputData.NewQuantity.ToString()))
                            {
                                // oLineItem may be null here, in which case the master's quantity
                                // is the one changed.
                                if (!ChangeQuantityWithMaxCheck(InputData.NewQuantity, oLIM, oLineItem, false))
                                {
                                    sErrorMessage = CenterpointQuoteControlsResources.Strings.TheAttemptToChangeQuantityFailed;
                                }
                                else
                                {
                                    performedSuccessfully = true;
                                }
                            }
                            else
                            {
                                sErrorMessage = string.Format(CenterpointQuoteControlsResources.Strings.StringVarIsNotAValidQuanittyForThisSystem, InputData.NewQuantity.ToString());
                            }
                        }
                        else
                        {
                            sErrorMessage = CenterpointQuoteControlsResources.Strings.QuantityChangesAreNotCurrentlyAllowedInTheSystem;
                        }
                    }
                    break;

                // Level changes are not supported, yet they are reported as successful.
                case CommonLibrary.LineEditRequestType.ChangeLevel:
                    // No support
                    performedSuccessfully = true;
                    break;

                // The masters have already been refreshed before this point, so this only reports
                // success.
                case CommonLibrary.LineEditRequestType.RefreshLineItemMasters:
                    // already done by now
                    performedSuccessfully = true;
                    break;

                case CommonLibrary.LineEditRequestType.EditQuoteHeader:
                    // Only a quote name change counts as success; any other header field, or no
                    // field given, returns false with no message.
                    if (InputData.ModifiedQuoteHeaderFieldType.HasValue)
                    {
                        if (InputData.ModifiedQuoteHeaderFieldType.Value == CommonLibrary.QuoteHeaderFieldTypes.QuoteName)
                        {
                            performedSuccessfully = true;
                        }
                    }

                    break;

                case CommonLibrary.LineEditRequestType.EditCustomerCustomPricing:
                    // Requires some line item to be selected in the grid, but the item that is
                    // edited is the one found by InputData.LineItemID, which may differ from the
                    // selection.
                    if (wpfLineItemControl.LineItemContainer.SelectedLineItem is not null)
                    {
                        if (InputData.LineItemID != Guid.Empty)
                        {
                            DorroTo.LineItemControl.LineItemDisplayData oData = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItem(InputData.LineItemID);
                            if (oData != null)
                            {
                                CommonLibrary.Quotation.clsLineItem oLI = oData.LineItem;
                                if (oLI != null)
                                {
                                    // The result of the custom pricing edit becomes the request's
                                    // result.
                                    performedSuccessfully = EditCustomerCustomPricing(oLI, oLIM);
                                }
                                else
                                {
                                    performedSuccessfully = false;
                                    sErrorMessage = CenterpointQuoteControlsResources.Strings.TheLineItemCouldNotBeFoundOnThisSystem;
                                }
                            }
                            else
                            {
                                performedSuccessfully = false;
                                sErrorMessage = CenterpointQuoteControlsResources.Strings.TheLineItemCouldNotBeFoundOnThisSystem;
                            }
                        }
                        else
                        {
                            performedSuccessfully = false;
                            sErrorMessage = CenterpointQuoteControlsResources.Strings.TheLineItemCouldNotBeFoundOnThisSystem;
                        }
                    }
                    else
                    {
                        performedSuccessfully = false;
                        sErrorMessage = CenterpointQuoteControlsResources.Strings.TheLineItemCouldNotBeFoundOnThisSystem;
                    }

                    break;
            }

            return performedSuccessfully;
        }

        #endregion new quote events

        #region EditItem
        /// <summary>
        /// Sends the edit to the shared edit helper along with the quote, the selected line item,
        /// the discount, the read-only state, whether the PO view is active, the config-driven
        /// global change flag and whether cancelling is enabled; the helper returns its result and
        /// an update record.
        /// </summary>
        private bool EditItem(clsLineItemMaster oLIM, DateTime startTimeOpenConfigurator, bool AllowMultiselect = false)
        {
            //This gives the focus back to the toolbar to fix mouse edit bug.
            toolStripLineItems.Focus();
            EditItemSharedResults r;
            bool result = m_oEditItemShared.EditItem(m_oQuote, oLIM, FindSelectedLI(), startTimeOpenConfigurator, AllowMultiselect, fCustomerDiscount, ReadOnly, !lineItemMasterContainer.QuoteView, m_bConfigDrivenGlobalChanges, tsbtnCancelLine.Enabled, out r);

            // The follow-up updates run from the shared results whether or not the edit succeeded.
            UpdatesAfterNewOrEdit(r);
            return result;
        }
        #endregion
    }
}
