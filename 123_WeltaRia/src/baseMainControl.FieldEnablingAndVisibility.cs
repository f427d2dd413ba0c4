/*
 * Works out, for each required-data field on the quote header, whether its controls can be edited,
 * whether they are shown, and how their labels and data controls look. Each field is looked up by
 * name in ConfigValues and passed, together with its controls, to the static helpers on
 * QuoteHeaderStatic, which apply the result. The special-handling methods here are passed to those
 * helpers as delegates, so they can answer quote-specific questions such as whether line items
 * exist or the quote is on credit hold. Configurable fields are reached by building their names,
 * "Configurable01" upward to m_icMaximumNumberOfConfigurableControls. Visibility is settled for
 * every field before ReOrderControls runs.
 */
using System;
using System.Windows.Forms;
using IASIQuoteHeader = ZALDETIA.IASIQuoteHeader;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;

namespace WeltaRia
{
    public partial class baseMainControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Looks up the field's config entry and passes it to the shared helper, with up to two
        /// security point names (either may be null), the flag that goes with them, an optional
        /// callback and its parameter object, up to two data controls, and the current user object.
        /// If the name is missing, TryGetValue leaves bqhfw null and that null is what the helper
        /// receives.
        /// </summary>
        private void SetFieldEnabled(string FieldName, string HardcodedReadOnlySecurityPoint1, string HardcodedReadOnlySecurityPoint2, bool HardcodedSecurityPointsMakeReadOnly
			, bool isManufacturer, ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling RequiredDataFieldEnabledSpecialHandling, object SpecialHandlingParameters
			, System.Windows.Forms.Control DataControl1, System.Windows.Forms.Control DataControl2)
        {
            ConfigValues.TryGetValue(FieldName, out BaseQuoteHeaderFieldWriteable bqhfw);
            IASIQuoteHeader.QuoteHeaderStatic.SetFieldEnabled(bqhfw, HardcodedReadOnlySecurityPoint1, HardcodedReadOnlySecurityPoint2, HardcodedSecurityPointsMakeReadOnly
				, isManufacturer, RequiredDataFieldEnabledSpecialHandling, SpecialHandlingParameters
				, DataControl1, DataControl2, clsUserObject);
		}

		/// <summary>
		/// Editable only when a quote is loaded and has no book date, meaning BookDate is at or
		/// below DateTime.MinValue. It must also either have no first order date or have PO
		/// functionality turned off. Example: BookDate unset, FirstOrderDate set and
		/// EnablePOFunctionality true gives false. With EnablePOFunctionality false, the same quote
		/// gives true. Field and parameters are ignored.
		/// </summary>
		private bool SalesPersonEnabledSpecialHandling(BaseQuoteHeaderField Field, object EnabledSpecialHandlingParameters)
		{
            return oQuote != null && oQuote.BookDate <= DateTime.MinValue && (oQuote.FirstOrderDate <= DateTime.MinValue || !appConfig.EnablePOFunctionality);
		}

		/// <summary>
		/// Field and parameters are ignored. With no quote loaded this returns false.
		/// </summary>
		private bool CreditHoldEnabledSpecialHandling(BaseQuoteHeaderField Field, object EnabledSpecialHandlingParameters)
		{
			// Credit hold override is only editable while the quote is in PendingCreditHold status.
			return oQuote != null && oQuote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.PendingCreditHold;
		}
		/// <summary>
		/// Editable when the loaded quote has at least one parent quote or is itself flagged as an
		/// alternate. With no quote it returns false.
		/// </summary>
		private bool AlternateQuoteEnabledSpecialHandling(BaseQuoteHeaderField Field, object EnabledSpecialHandlingParameters)
		{
			return oQuote != null && (oQuote.ParentQuotes.Count > 0 || oQuote.IsAlternateQuote);
		}
		/// <summary>
		/// Used for both the shipping branch and the shipping zone. The checks run in order and the
		/// first match decides. With no quote or no line items, the field is editable. The global
		/// lock setting makes it read-only. A non-empty brand-lock list triggers a scan of the
		/// branded line items. In every other case the field is editable.
		/// </summary>
		private bool ShippingZoneAndBranchSpecialHandling(BaseQuoteHeaderField Field, object EnabledSpecialHandlingParameters)
		{
            if (oQuote == null || oQuote.LineItemMasterCount() == 0)
            {
                return true;
            }
            else if (appConfig.LockShippingBranchWhenExistLineItems)
            {
                return false;
            }
            else if (appConfig.LockShippingBranchByBrandWhenExistLineItems.Count > 0)
            {
                // Only line items flagged Branded are checked. Unbranded items never lock the
                // field.
                foreach (clsLineItemMaster lineItemMaster in oQuote.LineItemMasters)
                {
                    if (lineItemMaster.Branded)
                    {
                        foreach (string brand in appConfig.LockShippingBranchByBrandWhenExistLineItems)
                        {
                            // A brand locks the field only if the user lacks the
                            // OverrideShippingBranchBrandLock point and DataAccess is available.
                            // The line item's brand name comes from its configurator type, the
                            // version's PKVersion and its BrandID. That name is compared with the
                            // configured brand after the configured brand is trimmed. For example,
                            // a configured " Brand X " matches a resolved "Brand X". The security
                            // check and lookups repeat for every brand and item pair.
                            if (!clsUserObject.ValidateSecurity("OverrideShippingBranchBrandLock")
                                    && appObject.DataAccess != null
                                    && brand.Trim() == appObject.DataAccess.GetBrandName(Convert.ToInt32(appObject.DataAccess.GetConfiguratorType(lineItemMaster.ConfiguratorID)),
                                            appObject.DataAccess.GetVersionInfo(lineItemMaster.ConfiguratorVersion).PKVersion, lineItemMaster.BrandID))
                            {
                                // The first branded item that matches any configured brand is
                                // enough to lock the field.
                                return false;
                            }
                        }
                    }
                }
                // The brand list had entries, but no branded line item matched one of them, so the
                // field stays editable.
                return true;
            }
            else
            {
                return true;
            }
		}

        /// <summary>
        /// The parameter is the boxed bLockPONumber passed in from EnableControls, and the result
        /// is its negation. A locked PO number therefore makes the field read-only. Unboxing a null
        /// or a non-bool value here throws.
        /// </summary>
        private bool PurchaseOrderEnabledSpecialHandling(BaseQuoteHeaderField Field, object EnabledSpecialHandlingParameters)
        {
            return !(bool)EnabledSpecialHandlingParameters;
        }

        /// <summary>
        /// Applies the enabling rules to every quote header field in turn. bLockPONumber only
        /// reaches the purchase order field, through its callback. The override-style points
        /// "CanOverrideClientTaxCodes", "CanOverrideCreditHold" and "EditQuoteEffectiveDate" go
        /// with a false flag. The other calls pass true.
        /// </summary>
        private void EnableControls(bool bLockPONumber)
		{
			// Read once and reused for every field below.
			bool isManufacturer = clsUserObject.Manufacturer;

			// The None buttons on these date pickers are turned on before the field rules run. The
			// site measure date also gets a Today button.
			dtNeededBy.EnableNoneButton(true);
			dtCompletionDate.EnableNoneButton(true);
			dtShipDate.EnableNoneButton(true);
			dtLoadDate.EnableNoneButton(true);
            dtSiteMeasureDate.EnableNoneButton(true);
			dtSiteMeasureDate.EnableTodayButton(true);

			// The button, not the txtTaxCode text box that SetInitFields pairs with this field, is
			// the control whose editing is governed here.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_CLIENTTAXCODE
				, "CanOverrideClientTaxCodes", null, false
				, isManufacturer, null, null
				, btnTaxCode, null);
			
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_COMPLETIONDATE
				, null, null, true
				, isManufacturer, null, null
				, dtCompletionDate, null);
				
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_ORDERTYPE		
				, null, null, true
				, isManufacturer, null, null
				, comboOrderType, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_BUSINESSSEGMENT		
				, null, null, true
				, isManufacturer, null, null
				, comboBusinessSegment, null);


			// Editing also depends on CreditHoldEnabledSpecialHandling, so the checkbox is only
			// editable while the quote is pending credit hold.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_CREDITHOLD
				, "CanOverrideCreditHold", null, false
				, isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(CreditHoldEnabledSpecialHandling), null
				, chxCreditHoldOverride, null);

			// No security point is given. The callback requires a parent quote or an
			// alternate-quote flag.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_ALTERNATEQUOTE
				, null, null, false
				, isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(AlternateQuoteEnabledSpecialHandling), null
				, comboAlternateQuote, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_DATEREQUESTED
				, null, null, true
				, isManufacturer, null, null
				, dtNeededBy, null);

			// The deposit is governed through btnEnterDeposit. SetInitFields displays it in
			// txtDepositReceived.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_DEPOSITRECEIVED
				, null, null, true
				, isManufacturer, null, null
				, btnEnterDeposit, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_DISCOUNT
				, null, null, true
				, isManufacturer, null, null
				, comboDiscount, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_DROPNUMBER
				, null, null, true
				, isManufacturer, null, null
				, textDropNumber, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_EXPANDABLEBITFIELD
				, null, null, true
				, isManufacturer, null, null
				, chkExpandable, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_EXPANDABLEDATEFIELD
				, null, null, true
				, isManufacturer, null, null
				, dtExpandable, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_EXPANDABLEFIELD
				, null, null, true
				, isManufacturer, null, null
				, comboBoxQuoteHeaderExpandableField, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_FOB
				, null, null, true
				, isManufacturer, null, null
				, comboFOB, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_LEADTIME
				, null, null, true
				, isManufacturer, null, null
				, txtLeadTime, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_LOADDATE
				, null, null, true
				, isManufacturer, null, null
				, dtLoadDate, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_ORDERCOMMENT
				, null, null, true
				, isManufacturer, null, null
				, textComment, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_PRICINGTYPE
				, null, null, true
				, isManufacturer, null, null
				, comboPricingType, null);
				
			// bLockPONumber travels as the special-handling parameter object and comes back as the
			// argument to PurchaseOrderEnabledSpecialHandling.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_PURCHASEORDER
				, null, null, true
				, isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(PurchaseOrderEnabledSpecialHandling), bLockPONumber
				, txtPurchaseOrder, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_RUSH
				, null, null, true
				, isManufacturer, null, null
				, comboRush, null);

            // The first security point depends on the user. If they pass the configured contractor
            // setting, that setting is itself the point. Otherwise "CPCUser" is used. Both
            // branches pass "CorporateAccountUser" second, and both govern the commission button
            // along with the sales person combo.
            if ( appObject.User.ValidateSecurity(appObject.AppConfig.ContractorSecuritySetting) )
            {
                SetFieldEnabled(
                REQUIRED_DATA_FIELD_SALESPERSON
                , appObject.AppConfig.ContractorSecuritySetting
                , "CorporateAccountUser", true
                , isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(SalesPersonEnabledSpecialHandling), null
                , comboSalesPerson, butCommission);
            }
            else
            {
                SetFieldEnabled(
                REQUIRED_DATA_FIELD_SALESPERSON
                , "CPCUser"
                , "CorporateAccountUser", true
                , isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(SalesPersonEnabledSpecialHandling), null
                , comboSalesPerson, butCommission);
            }

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SALESTERMS
				, null, null, true
				, isManufacturer, null, null
				, comboSalesTerms, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SHIPDATE
				, null, null, true
				, isManufacturer, null, null
				, dtShipDate, null);

			// Shares ShippingZoneAndBranchSpecialHandling with the shipping zone below, so line
			// items and brand locks affect both fields alike.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SHIPPINGBRANCH
				, null, null, true
				, isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(ShippingZoneAndBranchSpecialHandling), null
				, comboBranch, null);

			// This is the only field here whose security point name starts with "Cannot", passed
			// with a true flag.
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SHIPPINGMETHOD
                , "CannotChangeShippingMethod", null, true
				, isManufacturer, null, null
				, comShippingMethod, null);
            
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SHIPPINGZONE
				, null, null, true
				, isManufacturer, new ZALDETIA.IASIQuoteHeader.RequiredDataFieldEnabledSpecialHandling(ShippingZoneAndBranchSpecialHandling), null
				, comboShippingZone, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SITEMEASUREMENT
				, null, null, true
				, isManufacturer, null, null
				, comboSiteMeasureStatus, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_SITEMEASUREMENTDATE
				, null, null, true
				, isManufacturer, null, null
				, dtSiteMeasureDate, null);
            
			SetFieldEnabled(
				REQUIRED_DATA_FIELD_RETENTIONBILLDATE
				, null, null, true
				, isManufacturer, null, null
				, dtpRetentionBillDate, null);

			SetFieldEnabled(
				REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD
				, null, null, true
				, isManufacturer, null, null
                , cmbHeldItemDeliveryMethod, null);

            SetFieldEnabled(
                REQUIRED_DATA_FIELD_PROMOTION
                , null, null, true
                , isManufacturer, null, null
                , cmbPromotion, null);

            // The control passed is the host of the effective date editor.
            SetFieldEnabled(
                REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE
                , "EditQuoteEffectiveDate", null, false
                , isManufacturer, null, null
                , edpQuoteEffectiveDateHost, null);

            // Builds two-digit names: i=7 gives "Configurable07" and i=12 gives "Configurable12".
            // Values of 100 and above would get three digits.
            for (int i = 1; i <= m_icMaximumNumberOfConfigurableControls; i++)
            {
                var fieldName = "Configurable" + (i <= 9 ? "0" : "") + i;
                // Only names present in ConfigValues are processed, so the control map is indexed
                // only for configured fields.
                if (ConfigValues.ContainsKey(fieldName))
                {
                    SetFieldEnabled(
                        fieldName
                        , null, null, true
                        , isManufacturer, null, null
                        , m_dctConfigurableFieldControls[fieldName], null);
                }
            }
		}
        
        /// <summary>
        /// Computes the visibility of every field for the current user and dealer client type,
        /// stores it on the field configs, and then reorders the controls.
        /// </summary>
        private void SetVisibilityAndOrderingForRequiredDataFields()
        {
            // Stays 0 unless dealer client types are in use, a quote is loaded, and the client's
            // "DealerClientType" field parses as an int. For example, "3" becomes
            // (DealerClientType)3, while an empty or non-numeric value leaves 0.
            DealerClientType iDealerClientType = 0;
            if (appConfig.UseDealerClientType
                && oQuote != null
                && int.TryParse(appObject.DataAccess.GetClientFieldAsString(oQuote.ClientID, "DealerClientType"), out int iClientType))
            {
                iDealerClientType = (DealerClientType)iClientType;
            }

            // Each field is given its own visibility option, either RespectVisibleToAllUsers or
            // VisibleOnly, and the option is passed through unchanged.
            SetControlVisibility(REQUIRED_DATA_FIELD_CLIENTTAXCODE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
            SetControlVisibility(REQUIRED_DATA_FIELD_COMPLETIONDATE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
            SetControlVisibility(REQUIRED_DATA_FIELD_ORDERTYPE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
            SetControlVisibility(REQUIRED_DATA_FIELD_BUSINESSSEGMENT, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_CREDITHOLD, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_DATEREQUESTED, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_DEPOSITRECEIVED, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_DISCOUNT, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_DROPNUMBER, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
            SetControlVisibility(REQUIRED_DATA_FIELD_EXPANDABLEBITFIELD, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
            SetControlVisibility(REQUIRED_DATA_FIELD_EXPANDABLEDATEFIELD, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
            SetControlVisibility(REQUIRED_DATA_FIELD_EXPANDABLEFIELD, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_FOB, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_INSTALLATION, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_LEADTIME, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_LOADDATE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_ORDERCOMMENT, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_PRICINGTYPE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_PURCHASEORDER, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_RUSH, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_SALESPERSON, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_SALESTERMS, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_SHIPDATE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_SHIPPINGBRANCH, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_SHIPPINGMETHOD, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_SHIPPINGZONE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
			SetControlVisibility(REQUIRED_DATA_FIELD_SITEMEASUREMENT, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_SITEMEASUREMENTDATE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_ALTERNATEQUOTE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_RETENTIONBILLDATE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
			SetControlVisibility(REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
            SetControlVisibility(REQUIRED_DATA_FIELD_PROMOTION, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly);
            // Unlike EnableControls, there is no ContainsKey check here, because
            // SetControlVisibility already skips names that are not configured.
            for (int i = 1; i <= m_icMaximumNumberOfConfigurableControls; i++)
            {
                var fieldName = "Configurable" + (i <= 9 ? "0" : "") + i;
                SetControlVisibility(fieldName, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);
            }
            SetControlVisibility(REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE, iDealerClientType, IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions.RespectVisibleToAllUsers);

            // Runs only after every field's ShowControlToUser flag has been set, so the ordering
            // sees the final visibility.
            ReOrderControls();
        }

        /// <summary>
        /// The result is stored in the entry's ShowControlToUser property, not applied to any
        /// control directly.
        /// </summary>
        private void SetControlVisibility(string FieldName, DealerClientType DealerClientType
            , ZALDETIA.IASIQuoteHeader.StandardQuoteHeaderFieldVisibilityOptions VisibleHandling)
        {
            // Fields missing from ConfigValues are skipped and keep whatever visibility they had.
            // When no quote is loaded, the default child type is passed.
            if (ConfigValues.TryGetValue(FieldName, out BaseQuoteHeaderFieldWriteable baseQuoteHeaderFieldWriteable))
            {
                baseQuoteHeaderFieldWriteable.ShowControlToUser = IASIQuoteHeader.QuoteHeaderStatic.GetControlVisibility(baseQuoteHeaderFieldWriteable, DealerClientType, VisibleHandling
                    , clsUserObject, oQuote != null ? oQuote.ChildType : default);
            }
        }

        /// <summary>
        /// Pairs each field with its label and data control so the shared helper can set up their
        /// display. A callback is added where a field needs more than the standard treatment.
        /// </summary>
        private void SetInitFields()
		{
			SetFieldDisplay(REQUIRED_DATA_FIELD_CLIENTTAXCODE, lblTaxCode, txtTaxCode, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_COMPLETIONDATE, lblCompletionDate, dtCompletionDate, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_ORDERTYPE, lblOrderType, comboOrderType, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_BUSINESSSEGMENT, lblBusinessSegment, comboBusinessSegment, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_CREDITHOLD, lblCreditHoldOverride, chxCreditHoldOverride, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_DATEREQUESTED, lblDateRequested, dtNeededBy, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_DEPOSITRECEIVED, lblDepositReceived, txtDepositReceived, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_ALTERNATEQUOTE, lblAlternateQuote, comboAlternateQuote, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_DISCOUNT, lblDiscount, comboDiscount, null);
			// The discount config entry is used a second time, this time for the custom discount
			// label and text box. The callback prefixes "Custom" to the label.
			SetFieldDisplay(REQUIRED_DATA_FIELD_DISCOUNT, lblDiscountCustom, textCustomDiscount
				, new ZALDETIA.IASIQuoteHeader.FieldDisplaySpecialHandling(CustomDiscountDisplaySpecialHandling));
			SetFieldDisplay(REQUIRED_DATA_FIELD_DROPNUMBER, lblDropNumber, textDropNumber, null);
            // The checkbox and its label are set through ExpandableBitFieldSpecialHandling, which
            // puts the field name on the checkbox itself.
            SetFieldDisplay(REQUIRED_DATA_FIELD_EXPANDABLEBITFIELD, lblExpandableCheckbox, chkExpandable
				, new ZALDETIA.IASIQuoteHeader.FieldDisplaySpecialHandling(ExpandableBitFieldSpecialHandling));
            SetFieldDisplay(REQUIRED_DATA_FIELD_EXPANDABLEDATEFIELD, lblExpandableDate, dtExpandable, null);
            SetFieldDisplay(REQUIRED_DATA_FIELD_EXPANDABLEFIELD, labelQuoteHeaderExpandableField, comboBoxQuoteHeaderExpandableField, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_FOB, lblFOB, comboFOB, null);
            SetFieldDisplay(REQUIRED_DATA_FIELD_INSTALLATION, lblInstallation, comboInstallation, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_LEADTIME, lblLeadTime, txtLeadTime, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_LOADDATE, lblLoadDate, dtLoadDate, null);
            SetFieldDisplay(REQUIRED_DATA_FIELD_ORDERCOMMENT, lblComment, textComment
				, new ZALDETIA.IASIQuoteHeader.FieldDisplaySpecialHandling(OrderCommentFieldDisplaySpecialHandling));
            SetFieldDisplay(REQUIRED_DATA_FIELD_PRICINGTYPE, lblPricingType, comboPricingType, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_PURCHASEORDER, lblPurchaseOrder, txtPurchaseOrder, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_RUSH, lblRush, comboRush, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SALESPERSON, lblSalesPerson, comboSalesPerson, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SALESTERMS, lblSalesTerms, comboSalesTerms, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SHIPDATE, lblShipDate, dtShipDate, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SHIPPINGBRANCH, lblBranch, comboBranch, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SHIPPINGMETHOD, lblShippingMethod, comShippingMethod, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SHIPPINGZONE, lblShippingZone, comboShippingZone, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SITEMEASUREMENT, lblSiteMeasureStatus, comboSiteMeasureStatus, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_SITEMEASUREMENTDATE, lblSiteMeasureDate, dtSiteMeasureDate, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_RETENTIONBILLDATE, lblRetentionBillDate, dtpRetentionBillDate, null);
			SetFieldDisplay(REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD, lblHeldItemDeliveryMethod, cmbHeldItemDeliveryMethod, null);
            SetFieldDisplay(REQUIRED_DATA_FIELD_PROMOTION, lblPromotion, cmbPromotion, null);
            SetFieldDisplay(REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE, lblQuoteEffectiveDate, edpQuoteEffectiveDateHost, null);
		}

        /// <summary>
        /// The caller must pass a CheckBox and a Label, or the casts throw.
        /// </summary>
        private void ExpandableBitFieldSpecialHandling(BaseQuoteHeaderField Field, System.Windows.Forms.Control LabelControl, System.Windows.Forms.Control DataControl)
        {
            CheckBox chkExpandable = (CheckBox)DataControl;
            Label lblExpandableCheckbox = (Label)LabelControl;

            // A non-empty field name replaces the checkbox's own text. An empty name leaves that
            // text as it was.
            if (Field.Name.Length > 0) { chkExpandable.Text = Field.Name; }
            // A null LabelText clears the label instead of leaving its previous text.
            lblExpandableCheckbox.Text = Field.LabelText == null ? "" : Field.LabelText;
        }

        private void CustomDiscountDisplaySpecialHandling(BaseQuoteHeaderField Field, System.Windows.Forms.Control LabelControl, System.Windows.Forms.Control DataControl)
        {
            // For example, a field name of "Discount" gives the label "Custom Discount". An empty
            // name leaves the label unchanged.
            if (Field.Name.Length > 0) { ((Label)LabelControl).Text = "Custom " + Field.Name; }
        }

        private void OrderCommentFieldDisplaySpecialHandling(BaseQuoteHeaderField Field, System.Windows.Forms.Control LabelControl, System.Windows.Forms.Control DataControl)
        {
            // Only when multi-line comments are configured. Otherwise the text box keeps its
            // single-line settings.
            if (appConfig.ShowMultiLineOrderCommentsField)
            {
                TextBox txtBox = (TextBox)DataControl;
                txtBox.Multiline = true;
                // The height is read from textComment, the same control SetInitFields passes as
                // DataControl, so each call triples its current height. For example, 20 becomes
                // 60.
                txtBox.Height = textComment.Height * 3;
                txtBox.ScrollBars = ScrollBars.Both;
            }
        }

        /// <summary>
        /// Same lookup pattern as SetFieldEnabled, passing the entry on to the shared display
        /// helper together with the controls and the optional callback.
        /// </summary>
        private void SetFieldDisplay(string FieldName, Control LabelControl, Control DataControl, ZALDETIA.IASIQuoteHeader.FieldDisplaySpecialHandling FieldDisplaySpecialHandling)
        {
            ConfigValues.TryGetValue(FieldName, out BaseQuoteHeaderFieldWriteable bqhfw); // It will be null if not found.
            IASIQuoteHeader.QuoteHeaderStatic.SetFieldDisplay(bqhfw, LabelControl, DataControl, FieldDisplaySpecialHandling);
        }
    }
}
