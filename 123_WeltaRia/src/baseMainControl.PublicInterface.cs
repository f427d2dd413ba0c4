/*
 * Connects the quote header's hosting code to this control: it takes in the quote, application
 * object, data access and ship-to ID, forwards line-item and client changes to the optional custom
 * header interface, and checks required fields before save, submit, certify and cash deposit. Most
 * entry points update this control's own state first and then pass the same call to
 * quoteHeaderCustomInterface when one is attached, so the custom header sees the change after the
 * base control has finished. Validation adds QuoteHeaderError entries to alErrors, which
 * ValidateSave and ValidateSubmit clear before running, and Errors merges that list with the
 * custom interface's errors. QuoteClosed resets the per-quote fields and reloads defaults, so the
 * control can show a blank header until the next Quote is set.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using System.Linq;

using System.Collections.Generic;

using ZALDETIA.BaseQuoteHeaderCustomControl;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.QuoteDataControl;
using ZALDETIA.IASIQuoteHeader;

namespace WeltaRia
{
    public partial class baseMainControl : UserControl
    {
        #region Private Declarations
        /// <summary>
        /// Settable from outside; nothing in this part of the class reads it. Initialize stores its
        /// argument in m_oProgrammingPoints instead.
        /// </summary>
        public AProgrammingPoints AlternateProgrammingPoints { get; set; }
        #endregion

        #region Public Methods
        public void ProjectOwnerSet(ClientsStruct projectOwner)
        {
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.ProjectOwnerSet(projectOwner);
            }
        }

        /// <summary>
        /// keepQuoteDiscounts is set to false first because an out parameter must be assigned on
        /// every path. With no custom interface attached, callers always get false back.
        /// </summary>
        public void CustomerSet(ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts)
        {
            keepQuoteDiscounts = false;
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.CustomerSet(customer, settingDefaultCustomer, out keepQuoteDiscounts);
            }
        }

        public void QuoteClosed()
        {
            // Clears every per-quote value. The taxes use -1 as a sentinel, so Tax1 and Tax2
            // return -1 between a close and the next tax load.
            oQuote = null;
            tax1 = -1;
            tax2 = -1;
            m_sPrevPO = "";
            gClientShipID = Guid.Empty;
            if (appObject != null)
            {
                if (appObject.DataAccess != null)
                {
                    // Reloads defaults as an uncertified quote, using an empty quote ID, the ship
                    // ID cleared just above, the user's manufacturer, today's date and 0, so the
                    // header falls back to values that don't depend on any client.
                    LoadDefaults(ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Uncertified, appObject.DataAccess.GetBaseQuoteHeaderAvailableData(Guid.Empty, gClientShipID, clsUserObject.Manufacturer, false, DateTime.Today, 0));
                }
            }
        }

        /// <summary>
        /// Must run before the custom control relies on programming points. The points reach that
        /// control only when it derives from ABaseQuoteHeaderCustomControl; any other control type
        /// does not get them.
        /// </summary>
        public void Initialize(AProgrammingPoints ProgrammingPoints)
        {
            m_oProgrammingPoints = ProgrammingPoints;
            if (appObject != null)
            {
                if (appObject.AppConfig != null)
                {
                    // Ship-date restrictions are applied here only when the configuration enables
                    // them. Otherwise the date pickers keep whatever limits they already had.
                    if (appObject.AppConfig.UseShipDateRestrictions)
                    {
                        SetShipDateRestrictions();
                    }
                }
            }
            // set the values of the custom control
            ABaseQuoteHeaderCustomControl downcastControl = this.quoteHeaderCustomControl1 as ABaseQuoteHeaderCustomControl;
            if (downcastControl != null)
            {
                downcastControl.ProgrammingPoints = m_oProgrammingPoints;
            }
        }
        #endregion

        #region Interface Calls
        public void LineItemQtyChanged(Guid LineItemMasterID)
        {
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.LineItemQtyChanged(LineItemMasterID);
            }
        }

        public void LineItemAdded(Guid LineItemMasterID)
        {
            // Adding a line can change whether branch and zone may be edited and what lead time
            // applies. Both are refreshed before the custom interface is told, and the quote's
            // branch is selected again so the combo matches the quote.
            RefreshShippingBranchAndZoneEnabled();
            RefreshLeadTimeDisplay(oQuote);
            if (oQuote != null)
            {
                SelectShippingBranch(oQuote.ShippingBranchID);
            }
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.LineItemAdded(LineItemMasterID);
            }
        }

        /// <summary>
        /// Same as LineItemAdded except that the quote's shipping branch is not selected again.
        /// </summary>
        public void LineItemAddedValueAdd(Guid LineItemMasterID)
        {
            RefreshShippingBranchAndZoneEnabled();
            RefreshLeadTimeDisplay(oQuote);
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.LineItemAddedValueAdd(LineItemMasterID);
            }
        }

        public void LineItemEdited(Guid LineItemMasterID)
        {
            // An edit refreshes lead time and reselects the branch but leaves the enabled state of
            // branch and zone alone, unlike add and delete.
            RefreshLeadTimeDisplay(oQuote);
            if (oQuote != null)
            {
                SelectShippingBranch(oQuote.ShippingBranchID);
            }
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.LineItemEdited(LineItemMasterID);
            }
        }

        public void LineItemDeleted(Guid LineItemMasterID)
        {
            RefreshShippingBranchAndZoneEnabled();
            RefreshLeadTimeDisplay(oQuote);
            if (oQuote != null)
            {
                SelectShippingBranch(oQuote.ShippingBranchID);
            }
            if (this.quoteHeaderCustomInterface != null)
            {
                this.quoteHeaderCustomInterface.LineItemDeleted(LineItemMasterID);
            }
        }
        #endregion

        private void RefreshShippingBranchAndZoneEnabled()
        {
            // Branch and zone go through the same SetFieldEnabled call and share one
            // special-handling delegate. Only the field key and the target combo differ.
            SetFieldEnabled(REQUIRED_DATA_FIELD_SHIPPINGBRANCH, null, null, true, clsUserObject.Manufacturer, new RequiredDataFieldEnabledSpecialHandling(ShippingZoneAndBranchSpecialHandling), null, comboBranch, null);
            SetFieldEnabled(REQUIRED_DATA_FIELD_SHIPPINGZONE, null, null, true, clsUserObject.Manufacturer, new RequiredDataFieldEnabledSpecialHandling(ShippingZoneAndBranchSpecialHandling), null, comboShippingZone, null);
        }

        #region Public Properties
        public clsQuotation Quote
        {
            set
            {
                // The base control keeps its own reference and also hands the same quote to the
                // custom interface. There is no getter, so callers keep their own reference.
                oQuote = value;
                if (this.quoteHeaderCustomInterface != null)
                {
                    this.quoteHeaderCustomInterface.Quote = value;
                }
            }
        }

        public clsApplicationObject AppObject
        {
            set
            {
                // appObject is assigned before the dealer control, discounts and pricing types are
                // loaded, and the later lines here read appObject.AppConfig and appObject.User.
                appObject = value;
                InitQuoteHeaderDealerControl();
                LoadDiscounts();
                m_bQuoteDataHere = appObject.AppConfig.ShowQuoteProjectFieldsInTab == QuoteControlTabEnum.MainQuoteHeader;
                if (m_bQuoteDataHere)
                {
                    // m_IsLoadedAlready ensures the quote-data control is created, and its events
                    // subscribed, only once. Setting AppObject a second time adds no duplicate
                    // handlers.
                    if (!m_IsLoadedAlready)
                    {
                        InitQuoteDataControl();
                        QuoteDataCustomInterface.QuoteSetDirty += new ZALDETIA.QuoteDataControl.OnQuoteSetDirtyHandler(SetQuoteDirty);
                        QuoteDataCustomInterface.ChangeClient += new ZALDETIA.QuoteDataControl.OnChangeClientHandler(ChangeQuoteDataClient);
                        QuoteDataCustomInterface.ProjectChanged += new ProjectData.OnChangeProjectHandler(ChangeProject);
                        QuoteDataCustomInterface.ProjectSearch += new OnProjectSearchHandler(DoProjectSearch);
                        QuoteDataCustomInterface.AppObject = appObject;
                        panelSoldTo.Visible = true;
                        m_IsLoadedAlready = true;
                    }
                }
                else
                {
                    panelSoldTo.Visible = false;
                }
                // The commission button shows only if the salesperson field is configured,
                // commission splits are enabled, and the user passes the "CommissionSplit"
                // security check.
                m_bCommissionVisable = ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SALESPERSON) && appConfig.UseCommissionSplitFunctionality && appObject.User.ValidateSecurity("CommissionSplit");
                butCommission.Visible = m_bCommissionVisable;
                if (!m_bCommissionVisable)
                {
                    // With the button hidden, the salesperson combo stretches to the button's
                    // right edge. For example, combo at X=100 and button at X=300 with width 24
                    // gives a width of 224. With the button shown, the combo stops 4 pixels short
                    // of it: 300-4-100 = 196.
                    comboSalesPerson.Width = butCommission.Location.X + butCommission.Width - comboSalesPerson.Location.X;
                }
                else
                {
                    comboSalesPerson.Width = butCommission.Location.X - 4 - comboSalesPerson.Location.X;
                }
                if (m_bUseHeldItemsXAdjustment)
                {
                    using (Graphics graphics = CreateGraphics())
                    {
                        // the adjustment is the pixel width at 96
                        // dpi. need to scale this by the ratio of our monitor dpi to 96.

                        cHeldItemsXAdjustment = Convert.ToInt32(24f * graphics.DpiX / 96f);
                        comboSalesPerson.Width -= cHeldItemsXAdjustment;
                    }
                }
                m_bShowWarningMessageForRushOrders = appConfig.ShowWarningMessageForRushOrders;
                LoadPricingTypes();
                if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SHIPDATE))
                {
                    // The ship-date display name and its required flag are cached only when that
                    // field is configured. Otherwise the previous values remain.
                    m_sShipDateName = ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].Name.ToString().Trim();
                    m_bShipDateRequired = ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].Required;
                }
            }
        }

        public IRemoteDataAccess RemoteDataAccess
        {
            set
            {
                remoteDataAccess = value;
            }
        }

        public string CommentText
        {
            get
            {
                return textComment.Text;
            }
            set
            {
                textComment.Text = value;
            }
        }

        public void SetClientShipID(Guid gShipID, bool SetDefaults)
        {
            // Does nothing if the ID has not changed, so setting the same ship-to twice neither
            // reloads shipping methods nor notifies the custom interface.
            if (gClientShipID != gShipID)
            {
                if (!SetDefaults)
                {
                    // When defaults are not being applied, bLoading stays true for the whole
                    // reload and is reset at the end of this block.
                    bLoading = true;
                }
                gClientShipID = gShipID;
                if (appObject != null)
                {
                    if (appObject.DataAccess != null)
                    {
                        // Shipping methods are reloaded for the new ship-to in both modes. Zone,
                        // branch, drop number and client tax code are reloaded only when
                        // SetDefaults is true.
                        LoadShippingMethods(SetDefaults, null, default(Guid?));
                        if (SetDefaults)
                        {
                            LoadDefaultZone();
                            LoadDefaultBranch();
                            LoadDefaultDropNumber();
                            LoadClientTaxCode(false);
                            SetShipDateRestrictions(true);
                        }
                        else
                        {
                            SetShipDateRestrictions(false);
                        }
                    }
                }
                if (this.quoteHeaderCustomInterface != null)
                {
                    this.quoteHeaderCustomInterface.ClientShipID = gShipID;
                }
                if (!SetDefaults)
                {
                    bLoading = false;
                }
            }
        }

        public Guid ClientShipID
        {
            get
            {
                return gClientShipID;
            }
            set
            {
                // Assigning through the property always applies the ship-to's defaults. Call
                // SetClientShipID(id, false) to change the ID without them.
                SetClientShipID(value, true);
            }
        }

        /// <summary>
        /// gets the list of errors from the base control and the custom control. and returns the results
        /// </summary>
        public QuoteHeaderErrorList Errors
        {
            get
            {
                if (this.quoteHeaderCustomInterface != null)
                {
                    // A new list is built, so adding to the result does not change either source.
                    // Without a custom interface, alErrors itself is returned.
                    QuoteHeaderErrorList allErrors = new QuoteHeaderErrorList();
                    allErrors.AddRange(alErrors);
                    allErrors.AddRange(this.quoteHeaderCustomInterface.Errors);
                    return allErrors;
                }
                else
                {
                    return alErrors;
                }
            }
        }

        public string PONumber
        {
            get
            {
                // Visibility defaults to false when the purchase-order field is not configured, so
                // an unconfigured field falls through to the quote's PO number, or "" when no
                // quote is loaded.
                bool bVisible = false;
                BaseQuoteHeaderFieldWriteable configItem;
                if(this.ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_PURCHASEORDER, out configItem))
                {
                    bVisible = configItem.Visible;
                }

                if (bVisible)
                {
                    // If Purchase Order number is not visible, we must get
                    // PO from quote, not the unused textbox.
                    return txtPurchaseOrder.Text;
                }
                else
                {
                    if (oQuote != null)
                    {
                        return oQuote.PONumber;
                    }
                    return "";
                }
            }
        }

        /// <summary>
        /// returns the date the customer wants to have shipped
        /// </summary>
        public DateTime DateRequested
        {
            get
            {
                return dtNeededBy.Value;
            }
        }

        /// <summary>
        /// Gets or sets the Completion Date.
        /// </summary>
        public DateTime CompletionDate
        {
            get
            {
                return dtCompletionDate.Value;
            }
            set
            {
                dtCompletionDate.Value = value;
            }
        }

        public DateTime ShipDate
        {
            get
            {
                return dtShipDate.Value;
            }
            set
            {
                // The setter goes through SetDateAndFireEvent rather than assigning Value, so the
                // control's date-change handling runs for values set from code.
                dtShipDate.SetDateAndFireEvent(value);
            }
        }

        /// <summary>
        /// Gets the tax rate for the first tax rate.
        /// </summary>
        public double Tax1
        {
            get
            {
                return tax1;
            }
        }

        /// <summary>
        /// Gets the tax rate for the second tax rate.
        /// </summary>
        public double Tax2
        {
            get
            {
                return tax2;
            }
        }

        #endregion

        /// <summary>
        /// Appends to alErrors without clearing it. ValidateSave clears the list first, while
        /// ValidateCertify and ValidateCashDeposit add to whatever is already there. The
        /// ValidationType picks which required flag applies, and any other type checks every field.
        /// </summary>
        public bool Validate(ValidationType vType)
        {
            bool retVal = true;
            if (appConfig != null)
            {
                for (int iCnt = 1; iCnt <= m_icMaximumNumberOfConfigurableControls; iCnt ++)
                {
                    // Builds two-digit slot names: slot 3 becomes "Configurable03" and slot 12
                    // becomes "Configurable12". Slots with no configuration entry are skipped.
                    string sConfigFieldName = "Configurable" + (iCnt <= 9 ? "0" : "") + iCnt.ToString();
                    if(ConfigValues.TryGetValue(sConfigFieldName, out BaseQuoteHeaderFieldWriteable config))
                    {
                        bool chkIt = true;
                        switch(vType)
                        {
                            case ValidationType.CashDeposits:
                                chkIt = config.RequiredOnCashDeposit;
                                break;

                            case ValidationType.Certify:
                                chkIt = config.RequiredOnCertify;
                                break;

                            case ValidationType.Save:
                                chkIt = config.RequiredOnSave;
                                break;
                        }
                        if(chkIt)
                        {
                            bool bVisibleForSpecificQuoteTypes = true;
                            // An empty VisibleForQuoteTypes, or one containing "All", makes the
                            // field required for every quote type. Otherwise the quote's ChildType
                            // name must appear as a substring of that setting.
                            if(config.VisibleForQuoteTypes != "" && !config.VisibleForQuoteTypes.Contains("All"))
                            {
                                bVisibleForSpecificQuoteTypes = config.VisibleForQuoteTypes.Contains(oQuote.ChildType.ToString());
                            }

                            // The non-short-circuit & evaluates both sides. The control is found
                            // through m_dctConfigurableFieldControls by the field's InternalName.
                            if(String.IsNullOrEmpty(m_dctConfigurableFieldControls[config.InternalName].Text) & bVisibleForSpecificQuoteTypes)
                            {
                                QuoteHeaderError e = new QuoteHeaderError();
                                e.ErrorMessage = String.Format("{0} is required.", config.Name);
                                e.ErrorType = ErrorTypes.CUSTOM_ERROR;
                                alErrors.Add(e);
                                retVal = false;
                            }
                        }
                    }
                }
            }
            // The second pass covers every configured field, including configurable slots, and
            // finds the field's controls by name anywhere in the child tree.
            foreach(BaseQuoteHeaderField oDF in ConfigValues.Values)
            {
                bool chkIt = true;
                switch(vType)
                {
                    case ValidationType.CashDeposits:
                        chkIt = oDF.RequiredOnCashDeposit;
                        break;

                    case ValidationType.Certify:
                        chkIt = oDF.RequiredOnCertify;
                        break;

                    case ValidationType.Save:
                        chkIt = oDF.RequiredOnSave;
                        break;
                }
                if(chkIt)
                {
                    string sControlName;

                    // For any internal control that's renamed here
                    // use the InternalControlNames collection to store their new name
                    if(this.internalControlNames.ContainsKey(oDF.InternalName))
                    {
                        sControlName = this.internalControlNames[oDF.InternalName];
                    }
                    else
                    {
                        sControlName = oDF.InternalName;
                    }

                    Control[] arrFields = this.Controls.Find(sControlName, true);

                    foreach (Control oField in arrFields)
                    {
                        // Hidden or disabled controls are never reported as missing, even when the
                        // field is marked required.
                        if (oDF.Visible &&
                            oField.Enabled)
                        {
                            string sControlType = oField.GetType().Name;

                            // The match is on the exact runtime type name, so only controls whose
                            // type is TextBox or ComboBox are checked. A control of a derived type
                            // has a different name and is skipped.
                            switch (sControlType)
                            {
                                case "TextBox":
                                    if (String.IsNullOrEmpty(((TextBox)oField).Text))
                                    {
                                        QuoteHeaderError e = new QuoteHeaderError();
                                        e.ErrorMessage = String.Format("{0} is required.", oDF.Name);
                                        e.ErrorType = ErrorTypes.CUSTOM_ERROR;
                                        alErrors.Add(e);
                                        retVal = false;
                                    }
                                    break;
                                case "ComboBox":
                                    if (String.IsNullOrEmpty(((ComboBox)oField).Text))
                                    {
                                        QuoteHeaderError e = new QuoteHeaderError();
                                        e.ErrorMessage = String.Format("{0} is required.", oDF.Name);
                                        e.ErrorType = ErrorTypes.CUSTOM_ERROR;
                                        alErrors.Add(e);
                                        retVal = false;
                                    }
                                    break;
                            }
                        }
                    }
                }
            }
            return retVal;
        }

        public bool ValidateCertify()
        {
            return Validate(ValidationType.Certify);
        }

        public bool ValidateCashDeposit()
        {
            return Validate(ValidationType.CashDeposits);
        }

        public bool ValidateSave(ArrayList LineItemMaster)
        {
            bool retVal = true;

            // Clearing first makes alErrors describe only this save attempt. Each check below runs
            // even after an earlier one fails, so every problem is collected.
            alErrors.Clear();

            if (VerifyRequestDate(true, false) == false)
            {
                retVal = false;
            }
            if (quoteHeaderCustomInterface != null)
            {
                if (quoteHeaderCustomInterface.ValidateSave(LineItemMaster) == false)
                {
                    retVal = false;
                }
            }


            // The PO number is checked at save only when the configuration stores it on save. The
            // arguments differ from the submit-time call.
            if ((appConfig.StorePONumberONSave))
            {
                retVal &= VerifyPONumber(false, true) == PONumberValidationResults.Valid;
            }

            retVal &= Validate(ValidationType.Save);

            return retVal;
        }

        public bool ValidateSubmit(ArrayList LineItemMaster)
        {
            bool retVal = true;

            // Submit runs its own set of checks, each one executed so all errors are collected. It
            // uses VerifyConfigurableControls instead of Validate.
            alErrors.Clear();

            if (VerifyPONumber() != PONumberValidationResults.Valid)
            {
                retVal = false;
            }
            if (VerifyRequestDate(false, true) == false)
            {
                retVal = false;
            }
            if (VerifyShipDate() == false)
            {
                retVal = false;
            }
            if (VerifySalesTerms() == false)
            {
                retVal = false;
            }
            if (VerifyClientTaxCode() == false)
            {
                retVal = false;
            }
            if (VerifyShippingMethod() == false)
            {
                retVal = false;
            }
            retVal &= VerifyShippingZone();
            if (VerifyConstructionType() == false)
            {
                retVal = false;
            }
            if (quoteHeaderCustomInterface != null)
            {
                if (quoteHeaderCustomInterface.ValidateSubmit(LineItemMaster) == false)
                {
                    retVal = false;
                }
            }
            if (VerifyConfigurableControls() == false)
            {
                retVal = false;
            }

            return retVal;
        }

        /// <summary>
        /// goes into a state that allows a copy to work with the pricing methods
        /// </summary>
        public void UpdateQuoteForCopy()
        {
            // Only sets the flag; nothing in this part of the class resets it.
            m_bCopyTaxCode = true;
        }
        public void OrderTypeChanged()
        {
            // Set old order type to null so that field properly updates
            comboOrderType.SelectedItem = null;

            foreach (OrderType orderType in comboOrderType.Items)
            {
                // Selects the quote's order type from the items already in the combo. The loop
                // stops at the first ID match.
                if (orderType.ID == oQuote.OrderType)
                {
                    comboOrderType.SelectedItem = orderType;
                    break;
                }
            }

            if (comboOrderType.SelectedItem == null)
            {
                // When the type is not among the listed items, it is fetched from all order types,
                // added and selected. In that case the combo stays editable only for users with
                // "CanOverrideHardcodedOrderTypes". If no match exists there either, the selection
                // stays null but Enabled is still set from that security check.
                foreach (OrderType orderType in appObject.DataAccess.GetOrderTypes())
                {
                    if (orderType.ID == oQuote.OrderType)
                    {
                        comboOrderType.Items.Add(orderType);
                        comboOrderType.SelectedItem = orderType;
                        break;
                    }
                }
                comboOrderType.Enabled = appObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes");
            }
        }
    }
}
