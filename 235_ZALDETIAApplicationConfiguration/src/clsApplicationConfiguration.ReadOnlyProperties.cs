using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Drawing;
using System.IO;
using System.Resources;
using System.Xml.XPath;
using System.Linq;
using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.ApplicationConfiguration
{
	#region Main Class
	public partial class clsApplicationConfiguration : ILoginConfiguration
	{
        #region Read Only Properties
        /// <summary>
        /// Should new comments tab be displayed?
        /// </summary>
        public bool ShowNewCommentsTab
        { get { return m_ShowNewCommentsTab; } }

        /// <summary>
        /// Should the pricing tab appear on preferences?
        /// </summary>
        public bool ShowPricingTabOnPreferencesForm
        { get { return m_ShowPricingTabOnPreferencesForm; } }

        /// <summary>
        /// Should all line item pricongs be sums of all line items in group?
        /// </summary>
        public bool ShowPricingTotalsOnLineItemsTab
        { get { return m_ShowPricingTotalsOnLineItemsTab; } }

        /// <summary>
        /// Enable cross line item validation for PriceKey Models (not generic)?
        /// </summary>
        public bool EnableCrossLineItemValidation
        { get { return m_EnableCrossLineItemValidation; } }
        
        /// <summary>
        /// Run cross line item validation check on quote save?
        /// </summary>
        public bool LineItemValidationCheckOnQuoteSave
        { get { return m_LineItemValidationCheckOnQuoteSave; } }
        
        /// <summary>
        /// Run cross line item validation check on quote certify?
        /// </summary>
        public bool LineItemValidationCheckOnQuoteCertify
        { get { return m_LineItemValidationCheckOnQuoteCertify; } }
        
        /// <summary>
        /// Run cross line item validation check on quote order?
        /// </summary>
        public bool LineItemValidationCheckOnQuoteOrder
        { get { return m_LineItemValidationCheckOnQuoteOrder; } }

        /// <summary>
        /// Should we show pricing at the quote level?
        /// </summary>
        public bool ShowPricingAtQuoteLevel
        { get { return m_ShowPricingAtQuoteLevel; } }

        /// <summary>
        /// Should we use managed accessories (use price mods on accessories)
        /// </summary>
        public bool EnableManagedAccessories
        { get { return m_EnableManagedAccessories; } }

        /// <summary>
        /// Should we prompt for a cancel fee if the quote is past its LRD?
        /// </summary>
        public bool PromptForCancelFeeIfPastLRD
        { get { return m_PromptForCancelFeeIfPastLRD; } }

        /// <summary>
        /// Should we show PricingChanges on the PO if the underlying PriceModels were modified?
        /// </summary>
        public bool ShowPKUpdatePricingChangesOnPO
        { get { return m_ShowPKUpdatePricingChangesOnPO; } }

        /// <summary>
        /// Tell DesignManager if purchase order functionality is enabled
        /// </summary>
        public bool EnablePOFunctionality
        { get { return m_EnablePOFunctionality; } }

        /// <summary>
        /// Tell DesignManager if quote warranty fields are to be shown on the purchase order general tab 
        /// </summary>
        public bool ShowWarrantyFieldsOnPOGeneralTab
        { get { return m_ShowWarrantyFieldOnPOGeneralTab; } }

        /// <summary>
        /// Message that quote workflow tab will display.
        /// </summary>
        public string ConfirmOrderMessageBox
        { get { return m_sConfirmOrderMessageBox; } }

        /// <summary>
        /// Message that quote workflow tab will display when quote isn't in 
        /// quote pending or booked folder; tells users to save first.
        /// </summary>
        public string ConfirmOrderDirtyMessageBox
        { get { return m_sConfirmOrderDirtyMessageBox; } }

        /// <summary>
        /// Boolean value that defines if we want to enable Dynamic Line Item Pricing breakdown
        /// </summary>
        public bool EnableLIPricingBreakdown
        { get { return m_EnableLIPricingBreakdown; } }

        /// <summary>
        /// Should the ability to link this quote to local (desktop) contacts be enabled?
        /// </summary>
        public bool EnableLocalContactSearching
        { get { return m_EnableLocalContactSearching; } }

        /// <summary>
        /// Should users be able to edit contacts?
        /// </summary>
        public bool AllowContactEdit
        { get { return m_AllowContactEdit; } }
        #endregion

        #region Public Properties
        /// <summary>
        /// Properties with a private setter are assigned only from within this partial class. To
        /// everything outside it they are read-only once configuration has been loaded.
        /// </summary>
        public bool ShowProjectFieldInQuoteSoldToTab { get; private set; }
        public bool ForceUseOfQuoteContactName { get; private set; }
        public bool DisplayProjectNameOnTitleBar { get; private set; }
        public string QuotePONumberSearchName { get; private set; }
        /// <summary>
        /// The list is exposed as IReadOnlyList so that callers cannot add or remove required
        /// shipping fields through this property.
        /// </summary>
        public System.Collections.Generic.IReadOnlyList<ZALDETIA.CommonLibrary.ContactShippingRequiredField> ContactShippingRequiredFields
        { get { return m_oContactShippingRequiredFields; } }

        public bool DisableContactBillingEdit
        { get { return m_DisableContactBillingEdit; } }

        public bool UseProjectOwnerShippingInfo
        { get { return m_bUseProjectOwnerShippingInfo; } }

        public bool LockContactsWhenBooked
        { get { return m_bLockContactsWhenBooked; } }

        public bool AllowSaveOnShipDateChangeWhenWarrantied
        { get { return m_bAllowSaveOnShipDateChangeWhenWarrantied; } }
        #endregion

        #region Miscellaneous variables.

        /// <summary>
        /// Allow to show width / height when using export to cad button.
        /// </summary>
        public bool ShowDimensionsOnExportCADButton
        {
            get { return m_bShowDimensionsOnExportCADButton; }
        }

        /// <summary>
        /// Show custom text field for special orders?
        /// </summary>
        public bool SpecialOrderCustomTextFieldVisible
        {
            get { return m_bSpecialOrderCustomTextFieldVisible; }
        }

        /// <summary>
        /// Text field label for special order custom text field.
        /// </summary>
        public string SpecialOrderCustomTextFieldLabel
        {
            get { return m_sSpecialOrderCustomTextFieldLabel; }
        }

        /// <summary>
        /// Line item info tab, shows jamb depth.
        /// </summary>
        public string LineItemInfoJambDepthLabel
        {
            get { return m_sLineItemInfoJambDepthLabel; }
        }

        /// <summary>
        /// Gets whether or not to show all attributes, even if none exist from configurators.
        /// </summary>
        public bool IncludeAllConfiguratorsInAttributeDisplay
        {
            get { return m_bIncludeAllConfiguratorsInAttributeDisplay; }
        }

        /// <summary>
        /// True to use email queue when generating reports.
        /// </summary>
        public bool UseEmailQueueForReports
        {
            get { return m_bUseEmailQueueForReports; }
        }

        #region UseEnhancedDragAndDropCopy, EditDiscountOnEnhancedCopyLineItem (LineItemsTab)
        /// <summary>
        /// True to enable enhanced drag and drop copy options when copying line items
        /// </summary>
        public bool UseEnhancedDragAndDropCopy { get; private set; }

        /// <summary>
        /// Edit the discount on lineitems during drag and drop copy, only applies when UseEnhancedDragAndDropCopy is set to TRUE
        /// </summary>
        public bool EditDiscountOnEnhancedCopyLineItem { get; private set; }
        #endregion

        #region UpdatePricingMessageForTwoStepUser
        /// <summary>
        /// The message to display to displayed a user without ClickOnce and updating the quote will
        /// update the quote to the latest PriceKeys.
        /// </summary>
        public string UpdatePKMessageForTwoStepUser { get; private set; }
        #endregion

        /// <summary>
        /// Email quote file with a message .. user input required
        /// </summary>
        public string ReportEmailMessage
        {
            get { return m_sReportEmailMessage; }
        }

        /// <summary>
        /// Show the Series info in the series change window?
        /// </summary>
        public bool ShowProductTabInSeriesChange
        {
            get { return m_bShowProductTabInSeriesChange; }
        }

        /// <summary>
        /// Include Group Information with price mods on export.
        /// </summary>
        public bool IncludeGroupInformationWithPriceModsOnExport
        {
            get { return m_bIncludeGroupInformationWithPriceModsOnExport; }
        }

        #region ArchivedPKMessage
        /// <summary>
        /// Archived PK message. Tells user they are missing a PK and optionally if it was removed from a line item/package, (if no value is supplied none will be added)
        /// </summary>
        public string ArchivedPKMessage
        {
            get { return m_sArchivedPKMessage; }
        }
        #endregion
        #region from Welcome.cs

        #region LineItemStartNumber
        /// <summary>
        /// Start number for the quote line item group
        /// </summary>
        public int LineItemStartNumber
        {
            // The first line item in a group is numbered from this value rather than from a fixed
            // start.
            get { return m_iLineItemStartNumber; }
        }
        #endregion

        #region CommentRoomFieldLength
        /// <summary>
        /// Maximum length for the Comment/Room field
        /// </summary>
        public int CommentRoomFieldLength
        {
            // This is the maximum length allowed for the Comment/Room field.
            get { return m_iCommentRoomFieldLength; }
        }
        #endregion

        #region SoldToTabCustomControlAssembly
        /// <summary>
        /// Assembly containing the SoldToTabCustomControlClass.
        /// </summary>
        public string SoldToTabCustomControlAssembly
        {
            // SoldToTabCustomControlAssembly and SoldToTabCustomControlClass together name the
            // UserControl that replaces the standard Sold To tab.
            get { return m_sSoldToTabCustomControlAssembly; }
        }
        #endregion

        #region SoldToTabCustomControlClass
        /// <summary>
        /// Fully-qualified type name of UserControl to be used instead of the standard Sold To tab.
        /// </summary>
        public string SoldToTabCustomControlClass
        {
            get { return m_sSoldToTabCustomControlClass; }
        }
        #endregion

        #region CustomerSearchAssembly
        /// <summary>
        /// Assembly containing the CustomerSearchClass.
        /// </summary>
        public string CustomerSearchAssembly
        {
            // CustomerSearchAssembly and CustomerSearchClass together name the control that
            // replaces the standard customer search.
            get { return m_sCustomerSearchAssembly; }
        }
        #endregion

        #region CustomerSearchClass
        /// <summary>
        /// Fully-qualified type name of Control to be used instead of the standard customer search.
        /// </summary>
        public string CustomerSearchClass
        {
            get { return m_sCustomerSearchClass; }
        }
        #endregion

        #region SystemNameShipping
        public string SystemNameShipping
        {
            get { return m_sSystemNameShipping; }
        }
        #endregion

        #region NewQuoteContactDriven / QuoteNoteConfigs / CommentRoomFieldTitle
        public bool NewQuoteContactDriven { get; private set; }
        /// <summary>
        /// This is exposed read-only over m_QuoteNoteConfigs, so callers see the loaded list but
        /// cannot change its membership.
        /// </summary>
        public IReadOnlyList<QuoteNoteConfiguration> QuoteNoteConfigs => m_QuoteNoteConfigs;
        public string CommentRoomFieldTitle { get; private set; }
        public string QuoteStatusTabName { get; private set; }
        public string RequiredDataTabName { get; private set; }
        public bool DisplayCommentOnMaster { get; private set; }
        public string SoldToTabName { get; private set; }
        public string NotesDisplayName { get; private set; }
        /// <summary>
        /// The value is an enum rather than a bool, so skipping the missing PriceKey form can be
        /// configured with more than two outcomes.
        /// </summary>
        public MissingPKPrompts AlwaysSkipMissingPKForm { get; private set; }
        public string LineItemsTabName { get; private set; }
        public string VendorQuotesTabName { get; private set; }
        public string QuoteWorkflowTabName { get; private set; }
        public string CustomItemsTabName { get; private set; }
        public string PurchaseOrdersTabName { get; private set; }
        public string RelatedItemsTabName { get; private set; }
        public string HistoryTabName { get; private set; }
        public string DiscountsTabName { get; private set; }
        public string FaxTabName { get; private set; }
        public string BillingTabName { get; private set; }

        public string ProjectTabName { get; private set; }
        #endregion

        #region SystemNameContactIntegrationID
        //Quote Contact IntegrationID Field Name
        public string SystemNameContactIntegrationID
        {
            get { return m_sSystemNameContactIntegrationID; }
        }
        #endregion

        #region SystemNameReportSelection
        /// <summary>
        /// Directory in Application Branding to look for reports.
        /// </summary>
        public string SystemNameReportSelection
        {
            get { return m_sSystemNameReportSelection; }
        }
        #endregion

        #region misc. fields that tuner needs
        #region UserInfoDefaultTab

        /// <summary>
        /// This selects which tab the user preferences window opens on.
        /// </summary>
        public UserInfoTabEnum UserInfoDefaultTab => m_eUserInfoDefaultTab;
        #endregion
        #region UserInfoGeneralTabShowInformation

        /// <summary>
        /// Control the state of the Information tab on the general tab of user preferences.
        /// </summary>
        public ControlStateEnum UserInfoGeneralTabShowInformation
        {
            get { return m_eUserInfoGeneralTabShowInformation; }
        }
        #endregion
        #region UserInfoShowDefaultClient

        /// <summary>
        /// Hide, disable or show the Default Client textbox and selection options.
        /// </summary>
        public ControlStateEnum UserInfoShowDefaultClient
        {
            get { return m_eUserInfoShowDefaultClient; }
        }
        #endregion

        #region UserInfoShowDefaultWindowStore

        /// <summary>
        /// Hide, disable or show the Default Window Store textbox and selection options.
        /// </summary>
        public ControlStateEnum UserInfoShowDefaultWindowStore
        {
            get { return m_eUserInfoShowDefaultWindowStore; }
        }
        #endregion

        #region UserInfoShowDefaultBusinessSegment

        /// <summary>
        /// Hide, disable or show the Default Business Segment textbox and selection options.
        /// </summary>
        public ControlStateEnum UserInfoShowDefaultBusinessSegment
        {
            get { return m_eUserInfoShowDefaultBusinessSegment; }
        }
        #endregion

        #region ShowQuoteProjectFieldsInTab

        /// <summary>
        /// Exclusive Show of the Quote/Project fields in a specific tab.
        /// </summary>
        public QuoteControlTabEnum ShowQuoteProjectFieldsInTab
        {
            // The value is a tab choice, not a visibility switch. The quote and project fields
            // appear only on the tab it names.
            get { return m_eShowQuoteProjectFieldsInTab; }
        }
        #endregion

        #region ShowCompanyFieldInQuoteSoldToTab

        /// <summary>
        /// State of the Company Field on the Quote Sold To tab
        /// </summary>
        public ControlStateEnum ShowCompanyFieldInQuoteSoldToTab
        {
            get { return m_eShowCompanyFieldInQuoteSoldToTab; }
        }
        #endregion

        #region SoldToTabShowName

        /// <summary>
        /// Control the state of the Name field on the soldto tab.
        /// </summary>
        public ControlStateEnum SoldToTabShowName
        {
            get { return m_eSoldToTabShowName; }
        }
        #endregion
        #region SoldToTabShowPhone

        /// <summary>
        /// Control the state of the Phone field on the soldto tab.
        /// </summary>
        public ControlStateEnum SoldToTabShowPhone
        {
            get { return m_eSoldToTabShowPhone; }
        }
        #endregion

        #region SoldToTabShowFax

        /// <summary>
        /// Control the state of the Fax field on the soldto tab.
        /// </summary>
        public ControlStateEnum SoldToTabShowFax
        {
            get { return m_eSoldToTabShowFax; }
        }
        #endregion

        #region SoldToTabShowContactInfo

        /// <summary>
        /// Control the state of the ContactId field on the soldto tab.
        /// </summary>
        public ControlStateEnum SoldToTabShowContactInfo
        {
            get { return m_eSoldToTabShowContactInfo; }
        }
        #endregion

        #region SoldToTabShowIntegrationID

        /// <summary>
        /// Control the state of the IntegrationID field on the soldto tab.
        /// </summary>
        public ControlStateEnum SoldToTabShowIntegrationID
        {
            get { return m_eSoldToTabShowIntegrationID; }
        }
        #endregion

        #region ShowPOStatusOnQuoteStatusTab

        /// <summary>
        /// Control the state of the POStatus field on the quote status tab.
        /// </summary>
        public ControlStateEnum ShowPOStatusOnQuoteStatusTab
        {
            get { return m_eShowPOStatusOnQuoteStatusTab; }
        }
        #endregion

        #region ShowContractDateOnQuoteStatusTab

        /// <summary>
        /// Control the state of the Contract Date field on the quote status tab.
        /// </summary>
        public ControlStateEnum ShowContractDateOnQuoteStatusTab
        {
            get { return m_eShowContractDateOnQuoteStatusTab; }
        }
        #endregion

        #region ShowBookDateOnQuoteStatusTab

        /// <summary>
        /// Control the state of the Book Date field on the quote status tab.
        /// </summary>
        public ControlStateEnum ShowBookDateOnQuoteStatusTab
        {
            get { return m_eShowBookDateOnQuoteStatusTab; }
        }
        #endregion

        #region IntegrationFlagLabelOnQuoteStatusTab

        /// <summary>
        /// Text for the Integration Flag field on the Quote Status Tab.
        /// </summary>
        public string IntegrationFlagLabelOnQuoteStatusTab
        {
            get { return m_sIntegrationFlagLabelOnQuoteStatusTab; }
        }
        #endregion

        #region ShowFreightTaxFieldOnBillingTab

        /// <summary>
        /// Show the freight tax.
        /// </summary>
        public bool ShowFreightTaxFieldOnBillingTab
        {
            get { return m_ShowFreightTaxFieldOnBillingTab; }
        }
        #endregion
        #region ShowLaborTaxFieldOnBillingTab

        /// <summary>
        /// Show the labor tax.
        /// </summary>
        public bool ShowLaborTaxFieldOnBillingTab
        {
            get { return m_ShowLaborTaxFieldOnBillingTab; }
        }
        #endregion

        #region PaymentsTakenInSystem

        /// <summary>
        /// Enable payment methods control and related taxcode/paymentterm dropdowns on the billing tab.
        /// </summary>
        public bool PaymentsTakenInSystem
        {
            get { return m_PaymentsTakenInSystem; }
        }
        #endregion

        #region AvailablePaymentTypes

        /// <summary>
        /// All available values for allowed payment types.
        /// </summary>
        public int AvailablePaymentTypes
        {
            // This is an int rather than a bool. It holds the set of payment types the billing tab
            // may offer.
            get { return m_iAvailablePaymentTypes; }
        }
        #endregion

        #region AllowQuoteDiscounts
        public bool AllowQuoteDiscounts { get; private set; }
        #endregion

        #region EnablePriceTotalsTrace
        public bool EnablePriceTotalsTrace { get; private set; }
        #endregion

        #region UseProductGroupDates

        /// <summary>
        /// Gets whether or not to use lead times when calculating quote level dates.
        /// </summary>
        public bool UseProductGroupDates
        {
            get { return m_UseProductGroupDates; }
        }
        #endregion

        #region EnforceLineItemDates

        /// <summary>
        /// Gets whether or not to enforce line item dates with soft confirm.
        /// </summary>
        public bool EnforceLineItemDates
        {
            get { return m_EnforceLineItemDates; }
        }
        #endregion

        #region ShowIntegrationIDOnSearchForm
        public bool ShowIntegrationIDOnSearchForm
        {
            get { return m_ShowIntegrationIDOnSearchForm; }
        }
        #endregion

        #region SoldToTabShowOldPhoneForServerContacts
        public bool SoldToTabShowOldPhoneForServerContacts
        {
            get { return m_bSoldToTabShowOldPhoneForServerContacts; }
        }
        #endregion
        #region SoldToTabShowOldNameForServerContacts
        public bool SoldToTabShowOldNameForServerContacts
        {
            get { return m_bSoldToTabShowOldNameForServerContacts; }
        }
        #endregion

        #region ShowIntegrationID2OnSearchForm
        public bool ShowIntegrationID2OnSearchForm
        {
            get { return m_bShowIntegrationID2OnSearchForm; }
        }
        #endregion

        #region QuoteIntegrationIDSearchName
        public string QuoteIntegrationIDSearchName
        {
            get { return m_bQuoteIntegrationIDSearchName; }
        }
        #endregion

        #region QuoteIntegrationID2SearchName
        public string QuoteIntegrationID2SearchName
        {
            get { return m_bQuoteIntegrationID2SearchName; }
        }
        #endregion

        #region ShowCustomQuoteStatusTab
        /// <summary>
        /// Adds a custom quote status tab and amends to the end of the list of tabs in the user control
        /// </summary>
        public bool ShowCustomQuoteStatusTab
        {
            get { return m_bShowCustomQuoteStatusTab; }
        }
        #endregion

        #region CustomQuoteStatusName
        /// <summary>
        /// Provides a name to the custom quote status tab
        /// </summary>
        public string CustomQuoteStatusName
        {
            get { return m_bCustomQuoteStatusName; }
        }
        #endregion

        #region ShowQuoteStatusTab
        public bool ShowQuoteStatusTab
        {
            get { return m_bShowQuoteStatusTab; }
        }
        #endregion

        #region SoldToTabPONumberLabelName
        public string SoldToTabPONumberLabelName
        {
            get { return m_sSoldToTabPONumberLabelName; }
        }
        #endregion

        #region PricingGlobalChangesFormDefaultsToDealerTab
        public bool PricingGlobalChangesFormDefaultsToDealerTab
        {
            get { return m_PricingGlobalChangesFormDefaultsToDealerTab; }
        }
        #endregion

        #region KeepQtyOnDragDropLICopy
        public bool KeepQtyOnDragDropLICopy
        {
            get { return m_KeepQtyOnDragDropLICopy; }
        }
        #endregion

        #region AlertUsersOfLineItemsInProduction
        public bool AlertUsersOfLineItemsInProduction
        {
            get { return m_AlertUsersOfLineItemsInProduction; }
        }
        #endregion

        #region ReturnAuthorizationReport
        /// <summary>
        /// The name (not title) of a crystal report to be used to print out a return authorization.  
        /// </summary>
        public string ReturnAuthorizationReport
        {
            get { return m_sReturnAuthorizationReport; }
        }
        #endregion

        #region ExternalAdminExecutable
        /// <summary>
        /// Path to an exe that can be run from the menu in DM.  This exe should accept args
        /// of: 1) WindowId 2) DistributionCenterId 3) DistributionCenterName (optional - see next) If this parameter
        /// is omitted, (4) will be updated to the integration id of the distribution method
        /// </summary>
        public string ExternalAdminExecutable
        {
            get { return m_sExternalAdminExecutable; }
        }
        #endregion

        #region ExternalAdminMenuCaption
        /// <summary>
        /// Caption for menu item that will call optional external app (exe defined below) for administrative tasks (0 = no menu item)
        /// </summary>
        public string ExternalAdminMenuCaption
        {
            get { return m_sExternalAdminMenuCaption; }
        }
        #endregion

        #region AutomaticallyShowConfiguratorSelectOnEmptyQuote
        /// <summary>
        /// True to automaticaly show the ConfiguratorSelectForm on a new/empty quote.
        /// </summary>
        public bool AutomaticallyShowConfiguratorSelectOnEmptyQuote { get { return m_AutomaticallyShowConfiguratorSelectOnEmptyQuote; } }
        #endregion

        #region PercentRoundingPrecision
        /// <summary>
        /// Number of decimals to round to when calculating percentages.
        /// </summary>
        public int PercentRoundingPrecision { get { return m_iPercentRoundingPrecision; } }
        #endregion

        #region GrossMarginRoundingPrecision
        /// <summary>
        /// Number of decimals to round to when calculating gross margin.
        /// </summary>
        public int GrossMarginRoundingPrecision { get { return m_iGrossMarginRoundingPrecision; } }
        #endregion

        #region RoundPricesBeforeStoring
        /// <summary>
        /// True if we should round line items to QuoteRoundLocation
        /// </summary>
        public bool RoundPricesBeforeStoring { get { return m_RoundPricesBeforeStoring; } }
        #endregion
        #region ShowTaxAmountFieldOnBillingTab

        /// <summary>
        /// Show the tax amount control on the billing tab.
        /// </summary>
        public ControlStateEnum ShowTaxAmountFieldOnBillingTab
        {
            get { return m_eShowTaxAmountFieldOnBillingTab; }
        }
        #endregion
        #region ShowDiscountsFieldOnBillingTab

        /// <summary>
        /// Show the discount control on the billing tab.
        /// </summary>
        public ControlStateEnum ShowDiscountsFieldOnBillingTab
        {
            get { return m_eShowDiscountsFieldOnBillingTab; }
        }
        #endregion
        #region ShowTaxExemptNumberOnPaymentsControl

        /// <summary>
        /// Show the tax exempt number control on the payments control.
        /// </summary>
        public ControlStateEnum ShowTaxExemptNumberOnPaymentsControl
        {
            get { return m_eShowTaxExemptNumberOnPaymentsControl; }
        }
        #endregion
        #region ShowTaxExemptNumberOnBillingTab

        /// <summary>
        /// Show the TaxExempt field on the billing tab.
        /// </summary>
        public ControlStateEnum ShowTaxExemptNumberOnBillingTab
        {
            get { return m_eShowTaxExemptNumberOnBillingTab; }
        }
        #endregion
        #region ShowAuthorizationNumberOnPaymentsControl

        /// <summary>
        /// Show the authorization number control on the payments control.
        /// </summary>
        public ControlStateEnum ShowAuthorizationNumberOnPaymentsControl
        {
            get { return m_eShowAuthorizationNumberOnPaymentsControl; }
        }
        #endregion
        #region ShowAuthorizationNumberOnBillingTab

        /// <summary>
        /// Show the Authorization number field on the billing tab.
        /// </summary>
        public ControlStateEnum ShowAuthorizationNumberOnBillingTab
        {
            get { return m_eShowAuthorizationNumberOnBillingTab; }
        }
        #endregion

        #region ShowAccountNumberOnPaymentsControl

        /// <summary>
        /// Show the account number control on the payments control.
        /// </summary>
        public ControlStateEnum ShowAccountNumberOnPaymentsControl
        {
            get { return m_eShowAccountNumberOnPaymentsControl; }
        }
        #endregion

        #region ShowAccountNumberOnBillingTab

        /// <summary>
        /// Show the Account number field on the billing tab.
        /// </summary>
        public ControlStateEnum ShowAccountNumberOnBillingTab
        {
            get { return m_eShowAccountNumberOnBillingTab; }
        }
        #endregion

        #region DepositsTakenInSystem

        /// <summary>
        /// Replacement for deposit taken, part of payments refactor.
        /// </summary>
        public bool DepositsTakenInSystem
        {
            get { return m_DepositsTakenInSystem; }
        }
        #endregion

        #region ShowNumberOfRevisionsFieldOnQuoteStatusTab

        /// <summary>
        /// Show the number of revisions control on the quote status tab.
        /// </summary>
        public ControlStateEnum ShowNumberOfRevisionsFieldOnQuoteStatusTab
        {
            get { return m_eShowNumberOfRevisionsFieldOnQuoteStatusTab; }
        }
        #endregion
        #region ShowLaborPercentOnBillingTab

        /// <summary>
        /// Show the LaborPercent control on the billing tab.
        /// </summary>
        public ControlStateEnum ShowLaborPercentOnBillingTab
        {
            get { return m_eShowLaborPercentOnBillingTab; }
        }
        #endregion
        #region ShowLaborAmountOnBillingTab

        /// <summary>
        /// Show the LaborAmount control on the billing tab.
        /// </summary>
        public ControlStateEnum ShowLaborAmountOnBillingTab
        {
            get { return m_eShowLaborAmountOnBillingTab; }
        }
        #endregion
        #region ShowFreightPercentOnBillingTab

        /// <summary>
        /// Show the FreightPercent control on the billing tab.
        /// </summary>
        public ControlStateEnum ShowFreightPercentOnBillingTab
        {
            get { return m_eShowFreightPercentOnBillingTab; }
        }
        #endregion
        #region ShowFreightAmountOnBillingTab

        /// <summary>
        /// Show the FreightAmount control on the billing tab.
        /// </summary>
        public ControlStateEnum ShowFreightAmountOnBillingTab
        {
            get { return m_eShowFreightAmountOnBillingTab; }
        }
        #endregion

        #region ApplicationIconActual
        //      The application icon is the icon in the upper-left hand corner of an application's window. Also known
        //      as the title bar. This method makes sure that the icon file exists before trying to load it.

        /// <summary>
        /// Retrieve the application Icon.
        /// </summary>
        public Icon ApplicationIconActual
        {
            get
            {
                // The icon is loaded lazily on the first read and kept in m_oApplicationIcon, so
                // later reads return the same instance without touching the disk again. If loading
                // fails, the field stays null and the next read tries again.
                if (m_oApplicationIcon == null)
                {
                    // Every failure while resolving or loading the icon file is swallowed. A
                    // missing or unreadable icon leaves the getter returning null rather than
                    // throwing, so callers must accept a null icon.
                    try
                    {
                        // The full icon path comes from the branding images folder
                        // (m_sApplicationIconPath) combined with the icon file name. Both are
                        // fields of this class, so the path is fixed once configuration has been
                        // read.
                        string sIconFile = GetApplicationBrandingImagesFile(this.m_sApplicationIconPath, this.sApplicationIcon);
                        // The file is checked for existence first so that an absent branding icon
                        // simply yields null instead of reaching the loader.
                        if (System.IO.File.Exists(sIconFile))
                        {
                            // The icon is read through FENMEROEncryptedHelper.LoadIcon rather than
                            // through the Icon constructor, so the file on disk is expected in the
                            // form that helper reads.
                            m_oApplicationIcon = WeltaRia.WebCommon.Encryption.FENMEROEncryptedHelper.LoadIcon(sIconFile);
                        }
                    }
                    catch { }
                }

                // This may return null when no icon file exists, when loading failed, or when null
                // was assigned through the setter.
                return m_oApplicationIcon;
            }
            // Assigning here replaces the cached icon. Assigning null makes the next read try the
            // file again.
            set { m_oApplicationIcon = value; }
        }
        #endregion

        #region ShowCertificationFieldOnQuoteStatusTab

        /// <summary>
        /// Should the Quote Certification field on the Quote Status tab be shown?
        /// </summary>
        public ControlStateEnum ShowCertificationFieldOnQuoteStatusTab
        {
            get { return m_eShowCertificationFieldOnQuoteStatusTab; }
        }
        #endregion

        #region ShowAcknowledgementFieldOnQuoteStatusTab

        /// <summary>
        /// Should the Quote Acknowledgement field on the Quote Status tab be shown?
        /// </summary>
        public ControlStateEnum ShowAcknowledgementFieldOnQuoteStatusTab
        {
            get { return m_eShowAcknowledgementFieldOnQuoteStatusTab; }
        }
        #endregion

        #region ShowLRDOnQuoteStatusTab

        /// <summary>
        /// Should the Quote LRD field on the Quote Status tab be shown?
        /// </summary>
        public ControlStateEnum ShowLRDOnQuoteStatusTab
        {
            get { return m_eShowLRDOnQuoteStatusTab; }
        }
        #endregion

        #region ShowNumberOfChangeOrdersOnQuoteStatusTab

        /// <summary>
        /// Should the Quote Number of Change Orders field on the PaperWork Quote Status tab be Visible/Invisible/Disabled?
        /// </summary>
        public ControlStateEnum ShowNumberOfChangeOrdersOnQuoteStatusTab
        {
            get { return m_eShowNumberOfChangeOrdersOnQuoteStatusTab; }
        }
        #endregion

        #region ShowIntegrationFlagOnQuoteStatusTab

        //Visibility control for Integration Flag on Quote Status Tab
        public ControlStateEnum ShowIntegrationFlagOnQuoteStatusTab
        {
            get { return m_eShowIntegrationFlagOnQuoteStatusTab; }
        }
        #endregion

        #region ContactSearchShowBillingName

        /// <summary>
        /// Control the state of the Billing Name field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingName
        {
            get { return m_eContactSearchShowBillingName; }
        }
        #endregion

        #region ContactSearchShowBillingAddress

        /// <summary>
        /// Control the state of the Billing Address field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingAddress
        {
            get { return m_eContactSearchShowBillingAddress; }
        }
        #endregion

        #region ContactSearchShowBillingCity

        /// <summary>
        /// Control the state of the Billing City field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingCity
        {
            get { return m_eContactSearchShowBillingCity; }
        }
        #endregion

        #region ContactSearchShowBillingZip

        /// <summary>
        /// Control the state of the Billing Zip field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingZip
        {
            get { return m_eContactSearchShowBillingZip; }
        }
        #endregion

        #region ContactSearchShowBillingState

        /// <summary>
        /// Control the state of the Billing State field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingState
        {
            get { return m_eContactSearchShowBillingState; }
        }
        #endregion

        #region ContactSearchShowBillingCounty

        /// <summary>
        /// Control the state of the Billing County field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingCounty
        {
            get { return m_eContactSearchShowBillingCounty; }
        }
        #endregion

        #region ContactSearchShowBillingCountry

        /// <summary>
        /// Control the state of the Billing Country field on the Contact search form.
        /// </summary>
        public ControlStateEnum ContactSearchShowBillingCountry
        {
            get { return m_eContactSearchShowBillingCountry; }
        }
        #endregion

        #region ReportExportOptions
        /// <summary>
        /// Controls which options are available for exporting reports when they are opened in the report viewer window.
        /// </summary>
        public int ReportExportOptions { get { return m_iReportExportOptions; } }
        #endregion


        #region OrderIntegrationExportCaption
        // Seems a bit much to explain this one, but to begin with this is the order integration caption
        // which is the caption found on the action bar - the button that allows people to export their quote to factory integration.
        public string OrderIntegrationExportCaption { get; private set; }
        #endregion

        #region ContractingButtonName
        public string ContractingButtonName
        {
            get { return m_sContractingButtonName; }
        }
        #endregion

        #region BookingButtonName
        public string BookingButtonName
        {
            get { return m_sBookingButtonName; }
        }
        #endregion

        #region ExternalReportButtonName
        public string ExternalReportButtonName
        {
            get { return m_sExternalReportButtonName; }
        }
        #endregion

        #region ExternalReportURL
        public string ExternalReportURL
        {
            get { return m_sExternalReportURL; }
        }
        #endregion

        #region OrderButtonCaption
        public string OrderButtonCaption
        {
            get { return m_sOrderButtonCaption; }
        }
        #endregion

        #region PrintButtonCaption
        public string PrintButtonCaption
        {
            get { return m_sPrintButtonCaption; }
        }
        #endregion

        #region SystemNameClientSingular
        public string SystemNameClientSingular
        {
            get { return m_sSystemNameClientSingular; }
        }
        #endregion

        #region SystemNameClientPlural
        public string SystemNameClientPlural
        {
            get { return m_sSystemNameClientPlural; }
        }
        #endregion

        #region SystemNameContactSingular
        public string SystemNameContactSingular
        {
            get { return m_sSystemNameContactSingular; }
        }
        #endregion

        #region SystemNameContactPlural
        public string SystemNameContactPlural
        {
            get { return m_sSystemNameContactPlural; }
        }
        #endregion

        #region SystemNameProjectOwnerSingular
        public string SystemNameProjectOwnerSingular
        {
            get { return m_sSystemNameProjectOwnerSingular; }
        }
        #endregion

        #region SystemNameProjectOwnerPlural
        public string SystemNameProjectOwnerPlural
        {
            get { return m_sSystemNameProjectOwnerPlural; }
        }
        #endregion

        #region SystemNameManufacturerPriceSingular
        /// <summary>
        /// Singular version of Manufacturer Price.
        /// </summary>
        public string SystemNameManufacturerPriceSingular
        {
            get { return m_sSystemNameManufacturerPriceSingular; }
        }
        #endregion

        #region SystemNameDealerPriceSingular
        /// <summary>
        /// Singular version of Dealer Price.
        /// </summary>
        public string SystemNameDealerPriceSingular
        {
            get { return m_sSystemNameDealerPriceSingular; }
        }
        #endregion

        #region SystemNameCustomerPriceSingular
        /// <summary>
        /// Singular version of Customer Price.
        /// </summary>
        public string SystemNameCustomerPriceSingular
        {
            get { return m_sSystemNameCustomerPriceSingular; }
        }
        #endregion

        #region SystemNameManufacturerPriceAbbreviation
        public string SystemNameManufacturerPriceAbbreviation
        {
            get { return m_sSystemNameManufacturerPriceAbbreviation; }
        }
        #endregion

        #region SystemNameDealerPriceAbbreviation
        public string SystemNameDealerPriceAbbreviation
        {
            get { return m_sSystemNameDealerPriceAbbreviation; }
        }
        #endregion

        #region SystemNameCustomerPriceAbbreviation
        public string SystemNameCustomerPriceAbbreviation
        {
            get { return m_sSystemNameCustomerPriceAbbreviation; }
        }
        #endregion

        #region WPFCustomLineItemControlAssembly
        /// <summary>
        /// WPFCustomLineItemControlAssembly is paired with WPFCustomLineItemControlClass to locate
        /// a custom line item control.
        /// </summary>
        public string WPFCustomLineItemControlAssembly { get; private set; }
        #endregion

        #region WPFCustomLineItemControlClass
        public string WPFCustomLineItemControlClass { get; private set; }
        #endregion

        #endregion

        #region Client and API Specification

        #region UserIntegrationIDReadOnly
        public bool UserIntegrationIDReadOnly { get; private set; }
        #endregion

        #region ShowLineItemLongDescriptionAsToolTip / GroupIntegrationIDReadOnly / ValidateGroupIntegrationIDForDuplicates
        public bool ShowLineItemLongDescriptionAsToolTip { get; private set; }

        public bool GroupIntegrationIDReadOnly { get; private set; }


        public bool ValidateGroupIntegrationIDForDuplicates { get; private set; }
        #endregion
        #endregion

        #region USER PROGRAMMING POINT STUFF

        #region ProgrammingPointAssembly
        /// <summary>
        /// The fully qualified path to the DLL containing the class that defines the programming point.
        /// </summary>
        public string ProgrammingPointAssembly
        {
            // ProgrammingPointAssembly and ProgrammingPointClass are used as a pair. The class
            // name must be fully qualified and must exist inside the assembly named here.
            get { return m_sProgrammingPointAssembly; }
        }
        #endregion

        #region ProgrammingPointClass
        /// <summary>
        /// The fully qualified class name from inside the .DLL in ProgrammingPointAssembly (e.g. My.Namespace.Class)
        /// </summary>
        public string ProgrammingPointClass
        {
            get { return m_sProgrammingPointClass; }
        }
        #endregion

        #region ProgrammingPointAssemblyPath
        public string ProgrammingPointAssemblyPath
        {
            get { return m_sProgrammingPointAssemblyPath; }
        }
        #endregion


        #region CreateQuoteFromOpportunityButtonCaption
        /// <summary>
        /// The button caption to use for this programming point. If not specified, will name 
        /// Create Quote From Opportunity.
        /// </summary>
        public string CreateQuoteFromOpportunityButtonCaption
        {
            get { return m_sCreateQuoteFromOpportunityButtonCaption; }
        }
        #endregion

        #region CreateQuoteFromOpportunityAssembly

        /// <summary>
        /// Location of the assembly containing CreateQuoteFromOpportunityClass.
        /// </summary>
        public string CreateQuoteFromOpportunityAssembly
        {
            // This goes with CreateQuoteFromOpportunityClass. Both are needed to locate the type
            // that builds a quote from an opportunity.
            get { return m_sCreateQuoteFromOpportunityAssembly; }
        }
        #endregion

        #region CreateQuoteFromOpportunityClass

        /// <summary>
        /// Fully-qualified OpportunityInLib class to use to create a quote from an opportunity.
        /// </summary>
        public string CreateQuoteFromOpportunityClass
        {
            get { return m_sCreateQuoteFromOpportunityClass; }
        }
        #endregion

        #region CreateQuoteFromOpportunityAssemblyPath
        public string CreateQuoteFromOpportunityAssemblyPath
        {
            get { return m_sCreateQuoteFromOpportunityAssemblyPath; }
        }
        #endregion

        #endregion

        #region Hook for future additions.

        #region PackingChargeIncludeQuantity

        /// <summary>
        /// When true, Packing Charge data field will be multiplied by quantity 
        /// </summary>
        public bool PackingChargeIncludeQuantity
        {
            // When true, the packing charge is multiplied by quantity. For example, a charge of 5
            // on a line with quantity 4 becomes 20.
            get { return m_bPackingChargeIncludeQuantity; }
        }
        #endregion

        #region PackingChargeIncludedInHandling
        /// <summary>
        /// When true, Packing Charge total will be added to your line item handling charge 
        /// </summary>
        public bool PackingChargeIncludedInHandling
        {
            // When true, the packing charge total is added to the line item handling charge
            // instead of being kept separate.
            get { return m_bPackingChargeIncludedInHandling; }
        }
        #endregion

        #region GenerateLineItemHistoryForChildLines, GenerateLineItemHistoryForNumbersLessThanZero
        /// <summary>
        /// Enable/Disable line item history for child lines in the line items tab
        /// </summary>
        public bool GenerateLineItemHistoryForChildLines
        {
            get { return m_bGenerateLineItemHistoryForChildLines; }
        }

        /// <summary>
        /// Enable/Disable line item history for line items with numbers below zero
        /// </summary> 
        public bool GenerateLineItemHistoryForNumbersLessThanZero
        {
            get { return m_bGenerateLineItemHistoryForNumbersLessThanZero; }
        }
        #endregion

        #endregion

        #region SoldToExtraFields

        /// <summary>
        /// Collection of all additional extra fields on the sold to tab.
        /// </summary>
        public IReadOnlyList<ExtraField> SoldToExtraFields
        {
            // This is exposed read-only, so extra sold-to fields cannot be added or removed
            // through this property.
            get { return m_lSoldToTabExtraFields; }
        }
        #endregion

        #region ShowProjectOwnerFieldInQuoteSoldToTab
        /* VALUES: Visible, NotVisible, Disabled (only available when the quote is unbooked)*/

        /// <summary>
        /// Show the project owner field in the quote sold to tab? Only applicable on decoupled quotes.
        /// </summary>
        public ControlStateEnum ShowProjectOwnerFieldInQuoteSoldToTab
        {
            // The property comment notes that it applies only to decoupled quotes, and that the
            // Disabled state is only available while the quote is unbooked.
            get { return m_eShowProjectOwnerFieldInQuoteSoldToTab; }
        }
        #endregion

        #region SelectReportTitle
        public string SelectReportTitle { get { return m_sSelectReportTitle; } }
        #endregion

        #region ReportOptionsTitle
        public string ReportOptionsTitle { get { return m_sReportOptionsTitle; } }
        #endregion

        #region AllowPdfExportForReports
        public bool AllowPdfExportForReports { get { return m_bAllowPdfExportForReports; } }
        #endregion

        #region AllowRtfExportForReports
        public bool AllowRtfExportForReports { get { return m_bAllowRtfExportForReports; } }
        #endregion

        #region AllowTiffExportForReports
        public bool AllowTiffExportForReports { get { return m_bAllowTiffExportForReports; } }
        #endregion

        #region AllowTextExportForReports
        public bool AllowTextExportForReports { get { return m_bAllowTextExportForReports; } }
        #endregion

        #region ShowWarningMessageForRushOrders
        public bool ShowWarningMessageForRushOrders { get { return m_ShowWarningMessageForRushOrders; } }
        #endregion

        #region WarningMessageForRushOrders
        public string WarningMessageForRushOrders { get { return m_sWarningMessageForRushOrders; } }
        #endregion

        #region UpdatePricingForRushOrders
        public bool UpdatePricingForRushOrders { get { return m_UpdatePricingForRushOrders; } }
        #endregion

        #region EnableLineItemNotes
        public bool EnableLineItemNotes { get { return m_bEnableLineItemNotes; } }
        #endregion

        #region SpecialOrderAssembly
        /// <summary>
        /// SpecialOrderAssembly hosts the editable, read-only and list classes named by the next
        /// three properties.
        /// </summary>
        public string SpecialOrderAssembly { get { return m_sSpecialOrderAssembly; } }
        #endregion

        #region SpecialOrderClass
        public string SpecialOrderClass { get { return m_sSpecialOrderClass; } }
        #endregion

        #region SpecialOrderReadOnlyClass
        public string SpecialOrderReadOnlyClass { get { return m_sSpecialOrderReadOnlyClass; } }
        #endregion

        #region SpecialOrderListClass
        public string SpecialOrderListClass { get { return m_sSpecialOrderListClass; } }
        #endregion

        #region WarrantyTimeFrame
        /// <summary>
        /// This holds the warranty time frame as an integer.
        /// </summary>
        public int WarrantyTimeFrame { get { return m_iWarrantyTimeFrame; } }
        #endregion

        #region CustomStoredProcedureToExecuteOnSQLSave
        /// <summary>
        /// This names a stored procedure that is run when the quote is saved to SQL.
        /// </summary>
        public string CustomStoredProcedureToExecuteOnSQLSave { get { return m_sCustomStoredProcedureToExecuteOnSQLSave; } }
        #endregion

        #region EnableLineItemCancelButton
        public bool EnableLineItemCancelButton { get; private set; }
        #endregion

        #region EnableLineItemZeroQtyCancel
        public bool EnableLineItemZeroQtyCancel { get; private set; }
        #endregion

        #region AllowCancel
        public bool AllowCancel { get; private set; }
        #endregion
        #region PKCacheWindowLimit
        /// <summary>
        /// This and the following PKCache limits are separate integer caps, one each for the
        /// window, grille application, grille pattern and PriceKey library caches.
        /// </summary>
        public int PKCacheWindowLimit { get; private set; }
        #endregion

        #region PKCacheGrilleAppLimit
        public int PKCacheGrilleAppLimit { get; private set; }
        #endregion

        #region PKCacheGrillePatternLimit
        public int PKCacheGrillePatternLimit { get; private set; }
        #endregion

        #region PKCachePKLibraryLimit
        public int PKCachePKLibraryLimit { get; private set; }
        #endregion



        #region EnableLineItemInfo
        public bool EnableLineItemInfo { get { return m_bEnableLineItemInfo; } }
        #endregion

        #region PKConversionWarningsAreErrors
        public bool PKConversionWarningsAreErrors { get { return m_bPKConversionWarningsAreErrors; } }
        #endregion

        #region ActiveSalesRepCode
        public int ActiveSalesRepCode { get { return m_iActiveSalesRepCode; } }
        #endregion

        #region ExtraWarrantyReorderInstructions

        /// <summary>
        /// Safety instructions displayed when creating a product warranty quote.
        /// </summary>
        public string ExtraWarrantyReorderInstructions
        {
            get { return m_sExtraWarrantyReorderInstructions; }
        }
        #endregion
        #region ChildQuotesInContractOrPendingFolders

        /// <summary>
        /// Should child quotes be placed in contract or pending folders instead of deleted OR should we prompt the user and ask
        /// for an optional reason for deleting the quote?
        /// </summary>
        public bool ChildQuotesInContractOrPendingFolders
        {
            // This chooses between moving child quotes to the contract or pending folders and
            // prompting the user for an optional deletion reason.
            get { return m_bChildQuotesInContractOrPendingFolders; }
        }

        #endregion
        #region NameForExternalDelete

        public string NameForExternalDelete { get { return m_sNameForExternalDelete; } }
        #endregion

        #region DoNotAllowInternalDelete

        public bool DoNotAllowInternalDelete { get { return m_bDoNotAllowInternalDelete; } }
        #endregion

        #region DoNotInferOrderedFromDeleted

        public bool DoNotInferOrderedFromDeleted { get { return m_bDoNotInferOrderedFromDeleted; } }
        #endregion

        #region UseOldWebBrowserTab

        public bool UseOldWebBrowserTab { get { return m_bUseOldWebBrowserTab; } }
        #endregion


        #region OnlyUseProjectsFromQuotes

        public bool OnlyUseProjectsFromQuotes { get { return m_bOnlyUseProjectsFromQuotes; } }
        #endregion

        #region EditCustomersOfflineWarning

        public string EditCustomersOfflineWarning { get { return m_sEditCustomersOfflineWarning; } }
        #endregion

        #region CustomStoredProcedureToExecuteOnOrder
        /// <summary>
        /// This names a stored procedure that is run when the quote is ordered.
        /// </summary>
        public string CustomStoredProcedureToExecuteOnOrder { get { return m_sCustomStoredProcedureToExecuteOnOrder; } }
        #endregion

        #region TerminalServerMissingPKInstruction
        public string TerminalServerMissingPKInstruction { get { return m_sTerminalServerMissingPKInstruction; } }
        #endregion

        #region StartPageForCustomProgrammingPoint
        public string StartPageForCustomProgrammingPoint { get { return m_sStartPageForCustomProgrammingPoint; } }
        #endregion

        #region HideAccessoryAttributes
        public bool HideAccessoryAttributes { get { return m_bHideAccessoryAttributes; } }
        #endregion





        #region DownloadQuotesInTabs
        public bool DownloadQuotesInTabs { get { return m_bDownloadQuotesInTabs; } }
        #endregion



        #region AutoDeleteQuoteOnExit
        public bool AutoDeleteQuoteOnExit { get { return m_bAutoDeleteQuoteOnExit; } }
        #endregion




        #region HideParentAttributes
        public bool HideParentAttributes { get { return m_bHideParentAttributes; } }
        #endregion

        #region ReadMessagesInBatches
        public bool ReadMessagesInBatches { get { return m_bReadMessagesInBatches; } }
        #endregion

        #region AutoLoadFromQuoteSearch
        public bool AutoLoadFromQuoteSearch { get { return m_bAutoLoadFromQuoteSearch; } }
        #endregion



        #region DisableDepositPaymentTermsAndTaxCodeAfterBooking
        public bool DisableDepositPaymentTermsAndTaxCodeAfterBooking { get { return m_bDisableDepositPaymentTermsAndTaxCodeAfterBooking; } }
        #endregion

        #region AllowOrderWithDeniedLines
        public bool AllowOrderWithDeniedLines { get { return m_bAllowOrderWithDeniedLines; } }
        #endregion

        #region PasswordExpirationDisallowsLocalLogon
        public bool PasswordExpirationDisallowsLocalLogon { get { return m_bPasswordExpirationDisallowsLocalLogon; } }
        #endregion

        #region AlwaysShowCustomerTabOnDiscounts

        public bool AlwaysShowCustomerTabOnDiscounts { get { return m_bAlwaysShowCustomerTabOnDiscounts; } }
        #endregion

        #region DisplayWarningsOnPKUpdate
        public bool DisplayWarningsOnPKUpdate { get { return m_bDisplayWarningsOnPKUpdate; } }
        #endregion

        #region DisableQuoteDescriptionAndProjectNameAfterBooking

        public bool DisableQuoteDescriptionAndProjectNameAfterBooking { get { return m_bDisableQuoteDescriptionAndProjectNameAfterBooking; } }
        #endregion

        #region UserCustomFieldLength1
        /// <summary>
        /// These five values set the maximum lengths of user custom fields 1 to 5.
        /// </summary>
        public int UserCustomFieldLength1 { get { return m_iUserCustomFieldLength1; } }
        #endregion

        #region UserCustomFieldLength2
        public int UserCustomFieldLength2 { get { return m_iUserCustomFieldLength2; } }
        #endregion

        #region UserCustomFieldLength3
        public int UserCustomFieldLength3 { get { return m_iUserCustomFieldLength3; } }
        #endregion

        #region UserCustomFieldLength4
        public int UserCustomFieldLength4 { get { return m_iUserCustomFieldLength4; } }
        #endregion

        #region UserCustomFieldLength5
        public int UserCustomFieldLength5 { get { return m_iUserCustomFieldLength5; } }
        #endregion



        #region UseDynamicSpecialOrderStatus
        public bool UseDynamicSpecialOrderStatus { get { return m_bUseDynamicSpecialOrderStatus; } }
        #endregion

        #region EngineeringButtonCaption
        public string EngineeringButtonCaption { get { return m_sEngineeringButtonCaption; } }
        #endregion

        #region SpecialOrderQuotes
        public bool SpecialOrderQuotes { get { return m_bSpecialOrderQuotes; } }
        #endregion

        #region KeepJobInfoAndCommentForNewContact

        /// <summary>
        /// After booking, do not clear out job info and comments (buttons that write to Contract fields).
        /// </summary>
        public bool KeepJobInfoAndCommentForNewContact
        {
            get { return m_bKeepJobInfoAndCommentForNewContact; }
        }
        #endregion

        #region PKSetsSpecialOrderPrice
        /// <summary>
        /// Should PriceKeys that have RTNLINE in the special order tags field return a special order price?
        /// This value indicates the PriceMgr setting.
        /// </summary>
        public bool PKSetsSpecialOrderPrice
        {
            // This reflects the PriceMgr setting for PriceKeys whose special order tags hold
            // RTNLINE. It is only read here and does not change pricing itself.
            get { return m_bPKSetsSpecialOrderPrice; }
        }
        #endregion

        #region WhenToEnableQuoteInstallable
        /// <summary>
        /// Should Quote Installable on Delivery Tab be: Always enabled, Disabled Depending on Various Criteria, or in Price Change Folders?
        /// </summary>
        public WhenToEnableQuoteInstallable WhenToEnableQuoteInstallable
        {
            // This is an enum that chooses between always enabled, criteria-based and
            // price-change-folder behaviour for Quote Installable on the Delivery tab.
            get { return m_eWhenToEnableQuoteInstallable; }
        }
        #endregion

        #region InstallationLineAllowEditDealerPrice
        /// <summary>
        /// Should Dealer Prices be editable on Installable Quote Items?
        /// </summary>
        public bool InstallationLineAllowEditDealerPrice
        {
            get { return m_bInstallationLineAllowEditDealerPrice; }
        }
        #endregion

        #region SpecialOrderBeforePricingSetDisplayTBD
        /// <summary>
        /// Should Customer / Dealer Line Item  Prices Display TBD when a line item is a Special Order (ie. Manufacturer price is 0)?
        /// </summary>
        public SpecialOrderBeforePricingSetDisplayTBD SpecialOrderBeforePricingSetDisplayTBD
        {
            // This is an enum rather than a bool, so the TBD display for special orders can apply
            // to more than one price column choice.
            get { return m_eSpecialOrderBeforePricingSetDisplayTBD; }
        }
        #endregion

        #region SpecialOrderDisplayTBDForQuoteTotalsOnPaperWork
        public bool SpecialOrderDisplayTBDForQuoteTotalsOnPaperWork { get; private set; }
        #endregion


        #region OnlyDisplayCustomerPriceOnLIControl
        public bool OnlyDisplayCustomerPriceOnLIControl
        { get { return m_bOnlyDisplayCustomerPriceOnLIControl; } }
        #endregion

        #region DisableHidePricingButtonOnLIControl
        public bool DisableHidePricingButtonOnLIControl
        { get { return m_bDisableHidePricingButtonOnLIControl; } }
        #endregion

        #region DefaultQuoteName
        public string DefaultQuoteName { get { return m_sDefaultQuoteName; } }
        #endregion

        #region DefaultProjectName
        public string DefaultProjectName { get { return m_sDefaultProjectName; } }
        #endregion

        #region SystemNameQuoteName
        public string SystemNameQuoteName
        { get { return m_sSystemNameQuoteName; } }
        #endregion

        #region SystemNameProjectName
        public string SystemNameProjectName
        { get { return m_sSystemNameProjectName; } }
        #endregion

        #region NewQuoteUseNoLoadingForInternal

        // Description: Overrides the speedcodes in the clickonce manifests and disables the wait message so internal users can;
        // 1) Close quotes faster
        // 2) Avoid a slow PriceKeyEngine.dll load with mostly unused languages.
        public bool NewQuoteUseNoLoadingForInternal { get; private set; }

        #endregion
        #region HideValueAddedLineIcon

        public bool HideValueAddedLineIcon
        {
            get { return bHideValueAddedLineIcon; }
        }
        #endregion

        #region HideAssemblyTypeIcon

        public bool HideAssemblyTypeIcon
        { get { return bHideAssemblyTypeIcon; } }
        #endregion

        #region GlobalSeriesChangeShowAdditionalInfo
        public bool GlobalSeriesChangeShowAdditionalInfo { get; private set; }
        #endregion

        #region SeriesChangeUsePreferences
        public bool SeriesChangeUsePreferences { get { return m_bSeriesChangeUsePreferences; } }
        #endregion

        #region UnansweredGlobalStopType
        /// <summary>
        /// This sets the stop type applied when a global question is left unanswered.
        /// </summary>
        public StopTypeEnum UnansweredGlobalStopType { get { return m_stUnansweredGlobalStopType; } }
        #endregion

        #endregion
		#endregion
	}
	#endregion
}
