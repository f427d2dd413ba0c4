/*
 * Holds the private state behind clsApplicationConfiguration, the class that implements
 * ILoginConfiguration: one compile-time constant and several hundred instance fields for switches,
 * captions, display names, assembly and class names, colors, limits, regular expressions and
 * collections. A field with an initializer gets that value when an instance is created, in the
 * order written and before any constructor body runs. Every other field starts at its CLR default:
 * strings, lists, arrays and object references are null, flags are false, numbers are 0, enums
 * hold their zero value, the Guid is Guid.Empty and the DateTime is DateTime.MinValue. Apart from
 * the constant, no field is static or readonly, so each instance keeps its own copy and any field
 * can be reassigned after construction.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    using System;
    using System.Xml;
    using System.Resources;
    using System.Drawing;
    using ZALDETIA.CommonLibrary;
    using System.Collections.Generic;

    #region CLASS: clsApplicationConfiguration

    /// <summary>
    /// Standard ZALDETIA login configuration class
    /// </summary>
    public partial class clsApplicationConfiguration : ILoginConfiguration
    {
        /// <summary>
        /// Being const, the value 90 is copied into each place that reads it at compile time, and
        /// being private it can be read only inside this class. It is separate from
        /// m_iApplicationVersionMonitorTime and m_iCatalogVersionMonitorTime, which also start at
        /// 90 but are instance fields that can change.
        /// </summary>
        private const int COMMAND_TIME_OUT = 90;

        /// <summary>
        /// These fields have no access modifier, which in C# makes them private, the same as the
        /// fields marked private below. None has an initializer, so each List starts null, and a
        /// caller that enumerates it, reads Count or calls Add before something assigns a list gets
        /// a NullReferenceException.
        /// </summary>
        List<string> m_oLockShippingBranchByBrandWhenExistLineItems;
        /// <summary>
        /// List&lt;String&gt; here and List&lt;string&gt; on the line above are the same type,
        /// because string is the C# alias for System.String.
        /// </summary>
        List<String> m_oDisplayJobSiteDeliveryByBrandWhenExistLineItems;
        List<ContactShippingRequiredField> m_oContactShippingRequiredFields;
        List<string> m_oExternalAppLaunch1Parameters;
        SetupChargeRuleList m_oSetupChargeRules;
        private string sLocalUserDatabase;
        /// <summary>
        /// sSplashImage and m_sSplashImage are two separate fields despite their near-identical
        /// names, and both start null. Assigning one leaves the other unchanged, so code that reads
        /// one of them must be paired with code that writes that same field.
        /// </summary>
        private string sSplashImage;
        private string m_sSplashImagePath;
        private string m_sSplashImage;
        /// <summary>
        /// sApplicationIcon and m_sApplicationIconPath are plain strings, separate from the Icon
        /// object held in m_oApplicationIcon further down. Changing either string does not replace
        /// or reload that Icon instance.
        /// </summary>
        private string sApplicationIcon;
        private string m_sApplicationIconPath;
        private string m_sAdditionalUnitPromotionalText;
        private bool m_bEnablePriceLocking;
        private bool m_bAutoUploadQuotesThread;
        /// <summary>
        /// Three groups of ten fields share one layout and are numbered 1, 2 and 3 in their names:
        /// a path, a button caption, an icon path and seven ExternalAppLaunchParameter values. The
        /// strings start null, not empty. Each enum field starts at the value 0, which is a named
        /// member only if the enum declares one with that value.
        /// </summary>
        private string m_sExternalAppLaunchPath1;
        private string m_sExternalAppLaunchButtonCaption1;
        private string m_sExternalAppLaunchIconPath1;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter1;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter2;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter3;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter4;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter5;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter6;
        private ExternalAppLaunchParameter m_eExternalAppLaunch1Parameter7;
        private string m_sExternalAppLaunchPath2;
        private string m_sExternalAppLaunchButtonCaption2;
        private string m_sExternalAppLaunchIconPath2;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter1;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter2;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter3;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter4;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter5;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter6;
        private ExternalAppLaunchParameter m_eExternalAppLaunch2Parameter7;
        private string m_sExternalAppLaunchPath3;
        private string m_sExternalAppLaunchButtonCaption3;
        private string m_sExternalAppLaunchIconPath3;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter1;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter2;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter3;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter4;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter5;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter6;
        private ExternalAppLaunchParameter m_eExternalAppLaunch3Parameter7;
        /// <summary>
        /// The two special-order launch groups follow the same layout as the three groups above but
        /// have no icon path field. Code written for the general groups therefore cannot read an
        /// icon path from these groups without a new field.
        /// </summary>
        private string m_sSpecialOrderExternalAppLaunchPath1;
        private string m_sSpecialOrderExternalAppLaunchButtonCaption1;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter1;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter2;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter3;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter4;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter5;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter6;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch1Parameter7;
        private string m_sSpecialOrderExternalAppLaunchPath2;
        private string m_sSpecialOrderExternalAppLaunchButtonCaption2;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter1;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter2;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter3;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter4;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter5;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter6;
        private ExternalAppLaunchParameter m_eSpecialOrderExternalAppLaunch2Parameter7;
        /// <summary>
        /// No initializer, so this holds NoteStructureVersion value 0 until assigned.
        /// </summary>
        private NoteStructureVersion m_eNoteStructureVersion;
        private bool m_bEnablePriceBooks;
        private bool m_bAllowPriceBookSelection;
        private int m_iDefaultPriceBookID;
        /// <summary>
        /// This offset is an int with no initializer, so it starts at 0 and can be negative as well
        /// as positive.
        /// </summary>
        private bool m_RequirePriceBookBeforeNewLine;
        private int m_iCustomerHeaderDefaultDateOffset;
        private bool m_allowNullPONumbersEvenWhenRequired;
        private bool m_forceFaxNumberFormat;
        /// <summary>
        /// Together with m_forceFaxNumberFormat above and m_sForceFaxNumberFormatErrorMessage near
        /// the end, this pattern starts unset: the flag is false and both strings are null. Regex
        /// constructors throw ArgumentNullException for a null pattern, so the flag and the pattern
        /// have to be set together.
        /// </summary>
        private string m_sForceFaxNumberPattern;
        private bool m_bAllowUsageAsVendorSystem;
        private bool m_AllowCopyBillingInfoFromShippingInfo;
        private bool m_bLockShippingBranchWhenExistLineItems;
        private bool m_bShowEmailFieldOnBillingTab;
        private bool m_HideSoldToTab;
        /// <summary>
        /// These two are the first fields here with an explicit enum starting value. Unlike the
        /// enum fields that have no initializer, they do not depend on which member the enum
        /// numbers as 0.
        /// </summary>
        private QuoteControlTabEnum m_eShowQuoteProjectFieldsInTab = QuoteControlTabEnum.OnSoldToBillingTab;
        private ControlStateEnum m_eShowCompanyFieldInQuoteSoldToTab = ControlStateEnum.Visible;
        private bool m_UseAlternateFieldOrderOnAdvancedSearchForm;
        private bool m_ShowClientIntegrationID2FieldInAdvancedSearch;
        /// <summary>
        /// These two search-name strings start null, while m_bQuoteIntegrationIDSearchName and
        /// m_bQuoteIntegrationID2SearchName further down start as "". A test such as == "" matches
        /// only the second pair. String.IsNullOrEmpty treats both pairs alike.
        /// </summary>
        private string m_sClientIntegrationIDSearchName;
        private string m_sClientIntegrationID2SearchName;
        /// <summary>
        /// All five sold-to tab states start at ControlStateEnum.Visible, so with no other
        /// assignment those controls are in the visible state.
        /// </summary>
        private ControlStateEnum m_eSoldToTabShowName = ControlStateEnum.Visible;
        private ControlStateEnum m_eSoldToTabShowPhone = ControlStateEnum.Visible;
        private ControlStateEnum m_eSoldToTabShowFax = ControlStateEnum.Visible;
        private ControlStateEnum m_eSoldToTabShowContactInfo = ControlStateEnum.Visible;
        private ControlStateEnum m_eSoldToTabShowIntegrationID = ControlStateEnum.Visible;
        /// <summary>
        /// Writing = false, here and on many fields below, gives the same value the CLR would give
        /// without it. The explicit form records the starting state where the field is declared.
        /// </summary>
        private bool m_bAutoPopulateLIPOFromQuoteWhenBlank = false;
        /// <summary>
        /// These three quote status tab states have no initializer and hold ControlStateEnum value
        /// 0. The first-order and latest-order date states near the end of the class are set to
        /// Visible explicitly instead.
        /// </summary>
        private ControlStateEnum m_eShowPOStatusOnQuoteStatusTab;
        private ControlStateEnum m_eShowContractDateOnQuoteStatusTab;
        private ControlStateEnum m_eShowBookDateOnQuoteStatusTab;
        private ClientTaxCodeLocations m_eClientTaxCodeLocation;
        private bool m_ShowFreightTaxFieldOnBillingTab;
        private bool m_ShowLaborTaxFieldOnBillingTab;
        private bool m_bShowMultiLineOrderCommentsField;
        private bool m_PaymentsTakenInSystem;
        private int m_iAvailablePaymentTypes;
        /// <summary>
        /// This is one of the few flags that starts true. Without an assignment, the credit limit
        /// fields in client management start in the disabled state.
        /// </summary>
        private bool m_DisableCreditLimitFieldsInClientManagement = true;
        /// <summary>
        /// Certify and order each have the same trio of fields: a check flag, a message and an
        /// allow-to-proceed flag. All flags start false and both messages start null. A change to
        /// one trio has no effect on the other.
        /// </summary>
        private bool m_CheckCreditLimitAtCertify = false;
        private string m_sCertifyCreditLimitCheckMessage;
        private bool m_AllowToProceedWhenOverCreditLimitAtCertify = false;
        private bool m_CheckCreditLimitAtOrder = false;
        private string m_sOrderCreditLimitCheckMessage;
        private bool m_AllowToProceedWhenOverCreditLimitAtOrder = false;
        /// <summary>
        /// These three credit-check adjustments start false independently of the check flags above,
        /// so each can be set while the credit checks themselves are off.
        /// </summary>
        private bool m_bCheckOutstandingQuotesInCreditLimitChecks = false;
        private bool m_bDeductCashDepositsInCreditCheck = false;
        private bool m_bDeductCreditMemosInCreditCheck = false;
        private bool m_UseProductGroupDates = false;
        private bool m_EnforceLineItemDates = false;
        private bool m_StopDirectDlrPriceEdits = false;
        private bool m_HideFENMEROLogo;
        private bool m_bShowAltNotificationMessageOrderHeld;
        private bool m_ShowLotSearhForm;
        private bool m_ShowBlockSearchForm;
        private bool m_ShowModelSearchForm;
        private bool m_ShowShippingNameOnQuoteTitleBar;
        private bool m_bShowClientIntegrationIDOnQuoteTitleBar;
        private bool m_bUseCustomerSystemUserID;
        private bool m_bHidePricingColumn;
        private bool m_bShowBandsIcon;
        /// <summary>
        /// The warning day count starts at 0 and both password expiration messages start null.
        /// </summary>
        private int m_iDaysToWarnBeforePasswordExpiration;
        private string m_sPasswordExpirationApproachingMessage;
        private string m_sPasswordExpiredMessage;
        private bool m_ShowIntegrationIDOnSearchForm = false;
        private bool m_bShowLineItemExtraIcons;
        private bool m_bShowFirstLIOnlyOnLIControl = false;
        private bool m_bPKCacheEnabled;
        private bool m_bShowContractAndPendingProjectTreeFolders = false;
        private bool m_LineItemInfoShowCodes;
        private bool m_LineItemInfoShowInfo;
        private bool m_bSoldToTabShowOldPhoneForServerContacts = false;
        private bool m_bSoldToTabShowOldNameForServerContacts = false;
        private bool m_bShowIntegrationID2OnSearchForm = false;
        /// <summary>
        /// Despite the b in their names, these two are strings, and they start as "" rather than
        /// null.
        /// </summary>
        private string m_bQuoteIntegrationIDSearchName = "";
        private string m_bQuoteIntegrationID2SearchName = "";
        private bool m_bShowLineItemProjectInfo;
        private bool m_bShowLineItemInstallationInfo;
        private bool m_bIncludeClientNoteEnum;
        private bool m_bShowCustomQuoteStatusTab = false;
        private string m_bCustomQuoteStatusName = "Prometheus PK Changes";//Default Name
        private bool m_bShowQuoteStatusTab = true;
        private string m_sReturnAuthorizationReport;
        private bool m_AlertUsersOfLineItemsInProduction;
        private bool m_KeepQtyOnDragDropLICopy;
        private bool m_PricingGlobalChangesFormDefaultsToDealerTab;
        private string m_sSoldToTabPONumberLabelName;
        private bool m_AutomaticallyShowConfiguratorSelectOnEmptyQuote;
        private string m_sExternalAdminExecutable;
        private string m_sExternalAdminMenuCaption;
        private bool m_RoundPricesBeforeStoring;
        /// <summary>
        /// Both precision values are ints starting at 0. m_RoundPricesBeforeStoring, just above,
        /// starts false.
        /// </summary>
        private int m_iPercentRoundingPrecision;
        private int m_iGrossMarginRoundingPrecision;
        /// <summary>
        /// This and the ControlStateEnum fields down to m_eShowFreightAmountOnBillingTab have no
        /// initializer, so each holds enum value 0. That may differ from fields elsewhere that are
        /// set to Visible, Readonly or Nothing explicitly.
        /// </summary>
        private ControlStateEnum m_eShowDiscountsFieldOnBillingTab;
        private ControlStateEnum m_eShowTaxExemptNumberOnPaymentsControl;
        private ControlStateEnum m_eShowTaxExemptNumberOnBillingTab;
        private ControlStateEnum m_eShowAuthorizationNumberOnPaymentsControl;
        private ControlStateEnum m_eShowAuthorizationNumberOnBillingTab;
        private ControlStateEnum m_eShowAccountNumberOnPaymentsControl;
        private ControlStateEnum m_eShowAccountNumberOnBillingTab;
        private bool m_DepositsTakenInSystem;
        private ControlStateEnum m_eShowNumberOfRevisionsFieldOnQuoteStatusTab;
        private ControlStateEnum m_eShowLaborPercentOnBillingTab;
        private ControlStateEnum m_eShowLaborAmountOnBillingTab;
        private ControlStateEnum m_eShowFreightPercentOnBillingTab;
        private ControlStateEnum m_eShowFreightAmountOnBillingTab;
        /// <summary>
        /// System.Drawing.Icon implements IDisposable. This field starts null and holds a reference
        /// to whatever Icon instance is assigned to it.
        /// </summary>
        private Icon m_oApplicationIcon;
        private string m_sIntegrationFlagLabelOnQuoteStatusTab;
        private ControlStateEnum m_eShowCertificationFieldOnQuoteStatusTab;
        private ControlStateEnum m_eShowAcknowledgementFieldOnQuoteStatusTab;
        private ControlStateEnum m_eShowLRDOnQuoteStatusTab;
        private ControlStateEnum m_eShowNumberOfChangeOrdersOnQuoteStatusTab;
        private ControlStateEnum m_eShowIntegrationFlagOnQuoteStatusTab;

        /// <summary>
        /// The four strings from here to m_sIntegrationParadigmMasterSqlServerConnectionString
        /// start null.
        /// </summary>
        private string m_sCenterpointConnectionString;
        private string m_sCenterpointDatabase;
        private string m_sIntegrationSqlServerConnectionString;
        private string m_sIntegrationParadigmMasterSqlServerConnectionString;
        private bool bIntegratedScheduler;
        private string sIntegratedSchedulerConnectionString;
        private string sSaveButtonText;
        private bool m_bDisplayCopyLinesCheckBox;
        /// <summary>
        /// The checkbox text has a default value even though m_bDisplayCopyLinesCheckBox starts
        /// false. The text and the display flag are stored independently.
        /// </summary>
        private string m_sCopyLinesCheckBoxText = "Automatically keep customer pricing when updating pk";
        private bool m_bDisplayUpdatePKOnCopy;
        private bool m_bShowConstructionTypeInNewQuoteForm;
        private string sQtyColor;
        private string sSpecialOrderMessage;
        private int iMaximumLineQty;
        private bool bManufacturerSeeAllReports;
        private bool bCheckLineLocked;
        private bool bUpdateCertifedPricing;
        private bool bCalculateDPRatings;
        private bool bShowFaxQueueSecondary;
        /// <summary>
        /// The button flag starts false while its caption already has a default text. The same
        /// pattern holds for the workflow labels and flags a few lines below.
        /// </summary>
        private bool m_bShowAttributesDisplayButton = false;
        private string m_sAttributesDisplayButtonName = "Attributes Display";
        private bool m_bAllowQuoteAttachments = false;
        private bool m_bDealerSystem;
        private string m_sWFQTabLabel = "Workflow";
        private string m_sStartWFButtonLabel = "Start Workflow";
        private bool m_bRequireWorkflowSecurity = false;
        private bool m_bEnableWFQ = false;
        /// <summary>
        /// No initializer, so this starts at 0.
        /// </summary>
        private int m_iGPCPricingFilter;
        private bool bCanAddNewClient;
        private bool bDiscountUserEnteredParts;
        private bool bConfiguratorQuickCodes;
        private bool bCustomEDIVisible;
        private bool bRecalculateDiscounts;
        private bool m_EditDiscountsAsTable;
        private bool m_GroupPriceModsDiscounts;
        private bool m_GroupedDiscountFormShowsGrouper = true;
        private bool bDealerXMLExport;
        private bool bUpdateLinesOnContactChange;
        private bool bDiscountCodesVisible;
        private bool bUseBestDiscountCodePercentage;
        private bool bUseUnitConfigHashing;
        /// <summary>
        /// iNetworkMonitorTime starts at 0, while the application and catalog version monitor times
        /// beside it start at 90. The catalog check flag m_bCatalogVersionUpdate starts false.
        /// </summary>
        private int iNetworkMonitorTime;
        private int m_iApplicationVersionMonitorTime = 90;
        private bool m_bCatalogVersionUpdate = false;
        private int m_iCatalogVersionMonitorTime = 90;
        private bool bSkipCertifyForInternalQuotes;
        private bool bColorUserEnteredParts;
        private bool bForceShipAddressForNewClient;
        private bool bUniqueMinorLineNumber;
        /// <summary>
        /// These assembly and class name strings start null. The create-quote-from-opportunity and
        /// special-order assembly and class strings further down start as String.Empty instead, so
        /// checks against null and checks against "" give different results across the two sets.
        /// </summary>
        private string sCustomEDIAssembly;
        private string sCustomEDIClass;
        private string sXMLCustomEDIAssembly;
        private string sXMLCustomEDIClass;
        /// <summary>
        /// This flag starts true.
        /// </summary>
        private bool m_bLimitTaxCodesByCountyForManagement = true;
        private string sEmailFromAddress;
        private bool bDisableIntegrationIDOffline;
        private bool bAllowCorporateAccountmarkupEdit;
        private bool bSetNonDefaultSalesRep;
        private bool bDisableSavingAfterBooked;
        private bool bDisableExternalCompareTwoPKTesting;
        private bool bPKTestingGroupUserBarrier;
        private bool bPKTestUsePctRange;
        private bool bViewPendingCustomData;
        private string m_sVinylProductSeries;
        private bool m_bAllowLineRenumbering = false;
        private bool m_bDisableLineRenumberingForSpecialOrder = false;
        private bool m_bAllowIncrementalInsert = false;
        private bool m_bPKUpdateCustomerPricePromptFromTree = false;
        private bool m_bPKTestQtyDiscounts;
        private bool m_bAllowQtyDiscounts;
        private bool m_bAllowHideCustomerPricing;
        private bool m_bRequireClientToViewLines = false;
        private int m_iMaximumMasterLineNumber;
        private int m_iSoldToShipAddress1And2MaxLength;
        /// <summary>
        /// The six display-name strings start null. There is no text fallback in these
        /// declarations.
        /// </summary>
        private string s_DisplayNameBuildingType;
        private string s_DisplayNameProjectType;
        private string s_DisplayNameStructureHeight;
        private string s_DisplayNameDeliveryType;
        private string s_DisplayNameFundingType;
        private string s_DisplayNameNewFloorArea;
        private bool m_bDisableSpecialOrderCheckboxOnOrder = false;
        /// <summary>
        /// Both sizes are whole megabytes stored as long and starting at 0. A byte count derived as
        /// 2048 × 1,048,576 = 2,147,483,648 fits in a long, but would exceed int.MaxValue
        /// (2,147,483,647).
        /// </summary>
        private long m_iCustomProcessMaxSingleAttachmentSize = 0; //whole numbers in MB
        private long m_iCustomProcessMaxTotalAttachmentsSize = 0; //whole numbers in MB
        private bool m_bLockContactsWhenBooked;
        private bool m_bAllowSaveOnShipDateChangeWhenWarrantied;
        private bool m_bShowDimensionsOnExportCADButton = false;
        private bool m_bSpecialOrderCustomTextFieldVisible = false;
        /// <summary>
        /// Both default labels already end in a colon.
        /// </summary>
        private string m_sSpecialOrderCustomTextFieldLabel = "Custom String Label:";
        private string m_sLineItemInfoJambDepthLabel = "Jamb Depth:";
        private bool m_bIncludeAllConfiguratorsInAttributeDisplay = true;
        private bool m_bUseEmailQueueForReports = false;
        /// <summary>
        /// This starts as "" rather than null, while its switch m_bUseEmailQueueForReports starts
        /// false.
        /// </summary>
        private string m_sReportEmailMessage = "";
        private bool m_bShowProductTabInSeriesChange = false;
        private bool m_bIncludeGroupInformationWithPriceModsOnExport = false;
        private bool bAllowDXFImport;
        private bool bCustomerNumberNumeric;
        /// <summary>
        /// iLineNumberSeed starts at 0 and is a separate field from m_iLineItemStartNumber, which
        /// starts at 1 further down. Setting one does not change the other.
        /// </summary>
        private int iLineNumberSeed;
        /// <summary>
        /// Both enum fields have no initializer and hold their type's value 0.
        /// </summary>
        private ManufacturerMeasurementTypes backendType;
        private AvailableMeasurementTypes m_eAvailableMeasurementTypes;
        private bool bAllowSkipCertify;
        private bool bAllowAllUserSkipCertify;
        private bool bCustomStartPage;
        private string sStartPageQuerySttringParameter;
        private bool m_bUseCapitalLettersForStateInput;
        private bool bSkipPKUpdateOnReOrder;
        private bool m_bSkipPKUpdateOnHeldOrders;
        private bool m_bUpdateLinesOnOrder;
        /// <summary>
        /// A float with no initializer starts at 0. Float keeps about seven significant digits, so
        /// a value like 0.1f is stored as an approximation.
        /// </summary>
        private float fMaxDealerCustomPricingNegativeValue;
        private string sUserManagement;
        private bool bDisableOrderForLinesWithColor;
        private bool bCallConfiguratorOnQtyChange;
        private bool m_ShowVendorsForClientTaxCodes;
        private bool m_bAllwaysKeepOverridePrices;
        private string m_sPOLineControlAssembly;
        private string m_sPOLineControlClass;
        private string m_sPOLineControlAssemblyPath;
        private bool m_CanAssignSameGroupSecurityLevel;
        /// <summary>
        /// Custom fields 1 to 5 each span three fields: a name, a read-only flag starting false,
        /// and a length starting at 0. The lengths are declared in a separate run below the names,
        /// so adding a sixth custom field means editing two places.
        /// </summary>
        private string m_sUserCustomFieldName1;
        private bool m_UserCustomFieldReadOnly1 = false;
        private string m_sUserCustomFieldName2;
        private bool m_UserCustomFieldReadOnly2 = false;
        private string m_sUserCustomFieldName3;
        private bool m_UserCustomFieldReadOnly3 = false;
        private string m_sUserCustomFieldName4;
        private bool m_UserCustomFieldReadOnly4 = false;
        private string m_sUserCustomFieldName5;
        private bool m_UserCustomFieldReadOnly5 = false;
        private int m_iUserCustomFieldLength1;
        private int m_iUserCustomFieldLength2;
        private int m_iUserCustomFieldLength3;
        private int m_iUserCustomFieldLength4;
        private int m_iUserCustomFieldLength5;
        private string sExtraPricingAssembly;
        private string sExtraPricingClass;
        private string sInvoiceXMLAssembly;
        private string sInvoiceXMLClass;
        private bool bUseActiveReports;
        private bool bShowAllActiveReports;
        /// <summary>
        /// Both resolution values start at 0.
        /// </summary>
        private int iResolutionWidth;
        private int iResolutionHeight;
        private bool bUseSharedAppFolderForTerminalServices;
        private string m_sTerminalServerDatabaseDirectory;
        /// <summary>
        /// The shared-database enum holds its value 0, and the minimum PK version starts at 0.
        /// </summary>
        private SharedDatabasesForTerminalServices m_eSharedDatabasesForTerminalServices;
        private int m_iTerminalServicesSharedPKDatabaseMinimumPKVersion;
        private string m_sPortsFilesDirectory;
        /// <summary>
        /// The warning-to-shutdown minutes start at 0 and the forced shutdown flag starts false.
        /// </summary>
        private int m_iMinutesFromWarningToShutdownForTS;
        private bool m_bForceTerminalServicesShutdown;
        private bool m_ShowWarningMessageForRushOrders;
        private bool m_UpdatePricingForRushOrders;
        private string m_sWarningMessageForRushOrders;
        private string m_sSelectReportTitle;
        private string m_sReportOptionsTitle;
        /// <summary>
        /// The four report export flags start false. They are separate from m_iReportExportOptions,
        /// which starts at 1271, so the two representations do not update each other.
        /// </summary>
        private bool m_bAllowPdfExportForReports;
        private bool m_bAllowRtfExportForReports;
        private bool m_bAllowTextExportForReports;
        private bool m_bAllowTiffExportForReports;
        private string sCustomLineItemControlAssembly;
        private string sCustomLineItemControlClass;
        private string sNewQuoteAssembly;
        private string sNewQuoteClass;

        private string sQuoteHeaderAssembly;
        private string sQuoteHeaderClass;

        /// <summary>
        /// The base quote header custom assembly and class have a parallel test pair beside them.
        /// All four strings start null.
        /// </summary>
        private string sBaseQuoteHeaderCustomAssembly;
        private string sBaseQuoteHeaderCustomClass;
        private string m_sBaseQuoteHeaderCustomTestAssembly;
        private string m_sBaseQuoteHeaderCustomTestClass;
        private string sCertifyName;
        private bool certifyvisible;
        private bool bLeadTimeVisible;
        private bool bPKVersionVisible;
        private bool bSaveServerVisible;
        private bool bCommentVisible;
        private bool bCommentLock;
        private bool bDealerCustomPriceVisible;
        private bool bEditCustomerPrice;
        private bool bEditDealerPrice;
        private bool bDragNDropInside;
        private bool bResetNumberAfterDelete;
        private bool bResetQtyOnCopy;
        private bool bResetCommentOnCopy;
        private bool bShowCustomTotalDealerPrice;
        private bool bShowInverseOption;
        private string m_sCommentDefaultValue;
        private bool bShowDealerCustomTax;
        private bool bShowDealerCustomFreight;
        private bool bShowDealerCustomMisc;
        private bool bAllowPrintingOfPendingOrders;
        private bool bHideValueAddedLineIcon;
        private bool bHideAssemblyTypeIcon;
        /// <summary>
        /// With no initializer, this DateTime is DateTime.MinValue with Kind Unspecified until
        /// assigned.
        /// </summary>
        private DateTime m_dtPricingRolloverDate;
        private bool bShowDetailPage;
        private bool bGCDealerPrice;
        private bool bCalcOverridenDiscOnEdit;
        private bool bEditCustomPriceMods;
        private bool bUserImportExport;
        private bool bMessageOfTheDay;
        private string sAdvancedSearchAssembly;
        private string sAdvancedSearchClass;
        private string m_sAdvancedLineItemSearchClass;
        /// <summary>
        /// companyID starts as Guid.Empty, so a comparison with Guid.Empty tells whether a value
        /// has been assigned.
        /// </summary>
        private Guid companyID;
        private bool bCheckPricingAtOrderTime;
        private bool bFullClientControl;
        private bool bSpecialOrder;
        private bool bEnableGCCustomerTaxes;
        /// <summary>
        /// The default tab index is an int starting at 0.
        /// </summary>
        private int iDefaultTabToDisplay;
        private bool bDisableResaveOrderedQuote;
        private bool m_bHideManufacturerPricesOnLIControl;
        private bool bSortQuotesByName;
        private bool bUploadCustomerPricing;
        private bool bAlwaysPromptForPriceOverride;
        private bool m_ShowNewToolbarFindQuoteButton = false;
        private bool m_RemoveClientSelectionFromNewQuoteForm = false;
        private bool m_AllowCreateQuoteFromOpportunity = false;
        private bool m_ShowContractingBookingButton = false;
        private int m_iFilterProjectTree;
        /// <summary>
        /// These two flags start true, unlike most flags here.
        /// </summary>
        private bool m_ShowPendingFolderInProjectTree = true;
        private bool m_ShowContactSelectionOnMainScreen = true;
        private bool m_DeleteQuotesOffline = false;
        private bool m_HideRelatedItemsTab = false;
        private bool m_AllowForecasting = false;
        private bool m_DisableDefaultShippingOnOptions;
        private bool m_AllowImportExportOnQuotes = true;
        private bool m_ShowUserManagementAddButton = true;
        private bool m_ShowUserManagementDeleteButton = false;
        private bool m_UseWindowStoreFunctionality = false;
        private bool m_UseBusinessSegmentFunctionality = false;
        private bool m_UseCommissionSplitFunctionality = false;
        /// <summary>
        /// The sales rep count for commission splits starts at 5, while
        /// m_UseCommissionSplitFunctionality starts false.
        /// </summary>
        private int m_iCommissionSplitSalesReps = 5;
        private bool m_EnablePostalCodeValidation;
        private bool m_bAlwaysValidatePostalCodes;
        private bool m_ShowJobInfoTab = true;
        private bool m_ShowSoldToCommentsTab = false;
        private bool m_ShowNewCommentsTab = false;
        private bool m_ShowPricingTabOnPreferencesForm;
        private bool m_ShowPricingTotalsOnLineItemsTab;
        private bool m_EnableCrossLineItemValidation;
        /// <summary>
        /// The validation checks on save and certify start true and the check on order starts
        /// false, while m_EnableCrossLineItemValidation has no initializer and starts false.
        /// </summary>
        private bool m_LineItemValidationCheckOnQuoteSave = true;
        private bool m_LineItemValidationCheckOnQuoteCertify = true;
        private bool m_LineItemValidationCheckOnQuoteOrder = false;
        private bool m_ShowPricingAtQuoteLevel = false;
        private bool m_EnableManagedAccessories = false;
        private bool m_PromptForCancelFeeIfPastLRD = false;
        private bool m_ShowPKUpdatePricingChangesOnPO = false;
        private bool m_EnablePOFunctionality;
        private bool m_ShowWarrantyFieldOnPOGeneralTab = false;
        /// <summary>
        /// This is a verbatim string, so each doubled quote becomes one quote character in the
        /// text. It holds two composite-format placeholders, {0} and {1}. When passed to
        /// String.Format it needs at least two arguments; with one, a FormatException is thrown.
        /// </summary>
        private string m_sConfirmOrderMessageBox = @"Are you sure you want to Order the Quote ""{0}"" for ""{1}""";
        /// <summary>
        /// This message has only the {0} placeholder, so String.Format needs one argument for it.
        /// Extra arguments are ignored.
        /// </summary>
        private string m_sConfirmOrderDirtyMessageBox = @"Would you like proceed with ordering the quote ""{0}"". Please note that some part(s) are missing, ordering will count these missing parts as $0. Are you sure you want to update this quote?";
        private bool m_EnableLIPricingBreakdown;
        private bool m_EnableLocalContactSearching;
        private bool m_AllowContactEdit = true;
        private bool m_PullContactShippingAddressByDefault = true;
        private bool m_UserInfoShowCompanyTab = true;
        /// <summary>
        /// The line item start number starts at 1 and the comment room field length at 20.
        /// </summary>
        private int m_iLineItemStartNumber = 1;
        private int m_iCommentRoomFieldLength = 20;
        /// <summary>
        /// These button captions start with fixed texts. The external report name and URL between
        /// them start null.
        /// </summary>
        private string m_sContractingButtonName = "Contract";
        private string m_sBookingButtonName = "Book";
        private string m_sExternalReportButtonName;
        private string m_sExternalReportURL;
        private string m_sOrderButtonCaption = "Order";
        private string m_sPrintButtonCaption = "Print";
        private string m_sSoldToTabCustomControlAssembly;
        private string m_sSoldToTabCustomControlClass;
        private string m_sCustomerSearchAssembly;
        private string m_sCustomerSearchClass;
        private string m_sSystemNameShipping;
        /// <summary>
        /// The note configuration list starts null.
        /// </summary>
        private QuoteNoteConfigList m_QuoteNoteConfigs;
        private string m_sSystemNameContactIntegrationID = "Integration ID";
        private string m_sSystemNameReportSelection = "Report";
        /// <summary>
        /// All seven billing fields in the contact search start at ControlStateEnum.Readonly, not
        /// Visible as the sold-to tab fields do.
        /// </summary>
        private ControlStateEnum m_eContactSearchShowBillingName = ControlStateEnum.Readonly;
        private ControlStateEnum m_eContactSearchShowBillingCity = ControlStateEnum.Readonly;
        private ControlStateEnum m_eContactSearchShowBillingZip = ControlStateEnum.Readonly;
        private ControlStateEnum m_eContactSearchShowBillingState = ControlStateEnum.Readonly;
        private ControlStateEnum m_eContactSearchShowBillingCounty = ControlStateEnum.Readonly;
        private ControlStateEnum m_eContactSearchShowBillingCountry = ControlStateEnum.Readonly;
        private ControlStateEnum m_eContactSearchShowBillingAddress = ControlStateEnum.Readonly;
        /// <summary>
        /// The default user info tab and the four user info states have no initializer and hold
        /// enum value 0. m_UserInfoShowCompanyTab, a separate bool, starts true.
        /// </summary>
        private UserInfoTabEnum m_eUserInfoDefaultTab;
        private ControlStateEnum m_eUserInfoGeneralTabShowInformation;
        private ControlStateEnum m_eUserInfoShowDefaultClient;
        private ControlStateEnum m_eUserInfoShowDefaultWindowStore;
        private ControlStateEnum m_eUserInfoShowDefaultBusinessSegment;
        /// <summary>
        /// The report export options start at 1271, not 0.
        /// </summary>
        private int m_iReportExportOptions = 1271;
        /// <summary>
        /// The singular and plural names are separate strings. The project owner names start with
        /// the same text as the contact names, "Contact" and "Contacts", but changing one pair does
        /// not change the other.
        /// </summary>
        private string m_sSystemNameClientSingular = "Client";
        private string m_sSystemNameClientPlural = "Clients";
        private string m_sSystemNameContactSingular = "Contact";
        private string m_sSystemNameContactPlural = "Contacts";
        private string m_sSystemNameProjectOwnerSingular = "Contact";
        private string m_sSystemNameProjectOwnerPlural = "Contacts";
        private string m_sSystemNameManufacturerPriceSingular = "Manufacturer Price";
        private string m_sSystemNameDealerPriceSingular = "Dealer Price";
        private string m_sSystemNameCustomerPriceSingular = "Customer Price";
        private string m_sSystemNameManufacturerPriceAbbreviation = "MP";
        private string m_sSystemNameDealerPriceAbbreviation = "DP";
        private string m_sSystemNameCustomerPriceAbbreviation = "CP";
        private bool m_bShowChildLinesOnReports;
        private string m_sPriceModButtonName = "Price Mods";
        private bool m_bAllowUpdatePKAfterBooking = false;
        private string m_sSystemNameStateName = "State";
        private string m_sSystemNameZipName = "Zip";
        private bool m_bEnableLineItemZeroQtyOnReports;
        /// <summary>
        /// Both line item history flags start true.
        /// </summary>
        private bool m_bGenerateLineItemHistoryForNumbersLessThanZero = true;
        private bool m_bGenerateLineItemHistoryForChildLines = true;
        /// <summary>
        /// The list of extra sold-to fields starts null.
        /// </summary>
        private List<ExtraField> m_lSoldToTabExtraFields;
        /// <summary>
        /// These enum fields are set explicitly to ControlStateEnum.Nothing.
        /// </summary>
        private ControlStateEnum m_eShowProjectOwnerFieldInQuoteSoldToTab = ControlStateEnum.Nothing;
        private bool m_bPackingChargeIncludeQuantity;
        private string m_sProgrammingPointAssembly;
        private string m_sProgrammingPointClass;
        private string m_sProgrammingPointAssemblyPath;
        private ControlStateEnum m_eShowTaxAmountFieldOnBillingTab = ControlStateEnum.Nothing;
        private string m_sCreateQuoteFromOpportunityButtonCaption = "Create Quote from Opportunity";
        /// <summary>
        /// These assembly, class and path strings start as String.Empty, not null.
        /// </summary>
        private string m_sCreateQuoteFromOpportunityAssembly = String.Empty;
        private string m_sCreateQuoteFromOpportunityClass = String.Empty;
        private string m_sCreateQuoteFromOpportunityAssemblyPath = String.Empty;
        private bool m_bEnableLineItemNotes = false;
        private string m_sSpecialOrderAssembly = String.Empty;
        private string m_sSpecialOrderClass = String.Empty;
        private string m_sSpecialOrderReadOnlyClass = String.Empty;
        private string m_sSpecialOrderListClass = String.Empty;
        /// <summary>
        /// The warranty time frame starts at 0.
        /// </summary>
        private int m_iWarrantyTimeFrame = 0;
        private bool m_bEnableLineItemInfo = false;
        private bool m_bPKConversionWarningsAreErrors = false;
        private int m_iActiveSalesRepCode;
        private string m_sExtraWarrantyReorderInstructions;
        private bool m_bChildQuotesInContractOrPendingFolders = false;
        private string m_sNameForExternalDelete;
        private bool m_bDoNotAllowInternalDelete = false;
        private bool m_bDoNotInferOrderedFromDeleted;
        private string m_sEditCustomersOfflineWarning;
        private string m_sCustomStoredProcedureToExecuteOnSQLSave;
        private bool m_bDownloadQuotesInTabs = false;
        private bool m_bAutoDeleteQuoteOnExit = false;
        private bool m_bHideAccessoryAttributes = false;
        private bool m_bHideParentAttributes = false;
        private bool m_bReadMessagesInBatches = false;
        private string m_sStartPageForCustomProgrammingPoint = String.Empty;
        private bool m_bAutoLoadFromQuoteSearch = true;
        private bool m_bDisableDepositPaymentTermsAndTaxCodeAfterBooking = false;
        private bool m_bDisableQuoteDescriptionAndProjectNameAfterBooking = false;
        private bool m_bAllowOrderWithDeniedLines = false;
        private bool m_bPasswordExpirationDisallowsLocalLogon = false;
        private bool m_bAlwaysShowCustomerTabOnDiscounts = false;
        private bool m_bDisplayWarningsOnPKUpdate = false;
        private string m_sTerminalServerMissingPKInstruction = "";
        private bool m_bUseOldWebBrowserTab = false;
        private bool m_bOnlyUseProjectsFromQuotes = false;
        private bool m_UseCustomerListPrice;
        private bool m_UsePreferenceGroups = false;
        private bool m_bOnlyFilterPreferenceGroupsByUserSecurity = false;
        private bool m_UseUnCompressedDescription = false;
        private bool m_bDisableReSaveOrderHeldQuote = false;
        private bool m_SpecialOrderAllowMultipleChange = false;
        private string m_sSpecialOrderCustomInstructionsText = "";
        private bool m_SpecialOrderShowSearch = false;
        private bool m_SpecialOrderAllowCustomItemsBySetup = false;
        private bool m_bSpecialOrderShowQuoteListView = false;
        private string m_sSpecialOrderCustomComboBoxLabel = "";
        private string m_sSpecialOrderCustomComboBoxOptions = "";
        private bool m_bSpecialOrderShowPriceMods = false;
        private string m_sSpecialOrderAdvanceStatusButtonName = "";
        private bool m_bDefaultSpecialOrderStatusUponEngineering = false;
        /// <summary>
        /// These two strings start with column names as text. The names are not checked at compile
        /// time, only where the text is used.
        /// </summary>
        private string m_sTerritoryColumnInClientsTable = "ShippingCountry";
        private string m_sTerritoryColumnInUsersTable = "Country";
        private bool m_bShowAssignedToFieldInSpecialOrderForm = false;
        private bool m_bShowBrandFieldInSpecialOrderForm = false;
        private bool m_bShowTerritoryFieldInSpecialOrderForm = false;
        private bool m_bShowOriginalSubmissionFieldInSpecialOrderForm = false;
        private bool m_bAllowSpecialOrderLineBOMEdit = false;
        private string m_sCancelEngineeringButtonLabel = "Cancel Engineering";
        private bool m_bShowListPriceOnSpecialOrderForm = false;
        private bool m_bShowDealerPriceOnSpecialOrderForm = false;
        private string m_sSpecialOrderListPriceLabelName = "Customer Price";
        private bool m_bShowExtraPricingFieldsOnUpdatePK = false;
        private bool m_AllowCredits = false;
        private bool m_bShowCustomCreditMenuItem = false;
        private bool m_SpecialOrderEngineerApprovalOnOrder = false;
        private bool m_SpecialOrderDynamicDirectStatusEntry = false;
        private bool m_bUseDynamicSpecialOrderStatus = false;
        private string m_sEngineeringButtonCaption = "Engineering Comment";
        private bool m_bSpecialOrderQuotes = false;
        private bool m_bKeepJobInfoAndCommentForNewContact = true;
        private bool m_bPKSetsSpecialOrderPrice = false;
        /// <summary>
        /// These enum fields are set explicitly: Always here, None for the TBD display setting and
        /// WarnOnce for the global stop type below.
        /// </summary>
        private WhenToEnableQuoteInstallable m_eWhenToEnableQuoteInstallable = WhenToEnableQuoteInstallable.Always;
        private bool m_bInstallationLineAllowEditDealerPrice = false;
        private SpecialOrderBeforePricingSetDisplayTBD m_eSpecialOrderBeforePricingSetDisplayTBD = SpecialOrderBeforePricingSetDisplayTBD.None;
        private bool m_bOnlyDisplayCustomerPriceOnLIControl = false;
        private bool m_bDisableHidePricingButtonOnLIControl = false;
        private string m_sDefaultQuoteName;
        private string m_sDefaultProjectName;
        private string m_sSystemNameQuoteName = "Quote";
        private string m_sSystemNameProjectName = "Project";
        private bool m_bSeriesChangeUsePreferences = false;
        private StopTypeEnum m_stUnansweredGlobalStopType = StopTypeEnum.WarnOnce;
        private bool m_bGlobalChangesSearchAndReplace = false;
        private bool m_bDisableReorderPriceNotification = false;
        private bool m_bContactForJobShow = false;
        private string m_sContactForJobName;
        private string m_sContactForJobMessage;
        /// <summary>
        /// The note type validation ID starts at 0.
        /// </summary>
        private int m_iContactForJobNoteTypeValidationID = 0;
        private bool m_bUseAlternativeItemID = false;
        private bool m_bAlwaysKeepOverriddenCustomerPrices = false;
        private bool m_bDefaultKeepCustomerPricesOption = false;
        private bool m_bShowUserManagementSalesRepsTab = false;
        private string m_sUserManagementSalesRepsTabName = "Sales Reps";
        private int m_iEnableDealerPrefix = 0;
        private bool m_bClientsCanHaveSubAccounts = false;
        private bool m_bHtmlTitleBar = false;
        private bool m_ShowUpdateAllLineItemsButton = false;
        private string m_sPrintButtonWarning = "WARNING: Changes were not saved";
        private bool m_bHideChangePasswordOption = false;
        private bool m_bEnableSharedContacts = false;
        private bool m_bolLoadUsersForQuoteSearch = true;
        private bool m_bolLoadClientsForQuoteSearch = true;
        private bool m_DisableContactBillingEdit = false;
        private string m_sSpecialOrderApprovalLabelText = ""; //Default is blank
        private string m_sContractAdjustmentsText = "Contract Adjustments"; //Default is this text
        private bool m_bContractAdjustmentsEnabled = false; //Default is not enabled
        private bool m_bUseProjectOwnerShippingInfo = false;
        private bool m_bInstallationLinesEnabled = false;
        private bool m_bAllowLineItemSearch = true; //Default is previous behavior
        private bool m_bEditServiceLinesWithOriginalPK = true; //Default is previous behavior
        private bool m_bLockupServiceAllowed = true; //Default is previous behavior
        private bool m_bWarrantyServiceAllowed = true; //Default is previous behavior
        private bool m_bServiceOrderEnabled = false; //Default is not enabled
        private bool m_bApplyDealerTaxToServiceOrderLines = false;//Default is not enabled
        private bool m_bReleaseScreensSeparatelyEnabled = false; //Default is not enabled
        private bool m_bProductionPaperworkIncludedInReports = false; //Default value
        private string m_sOrderPricingUpdateMessage = "WARNING: MISSING OR UPDATED PRICES WERE FOUND FOR SOME OR ALL SHIPPING SETS. ARE YOU SURE YOU WANT TO CONTINUE?"; // Current Value
        private bool m_bRemakesEnabled = false; //Default is previous behavior
        private int m_iImportQueueInterval = 5; //seconds
        private int m_iImportQueueTimeout = 30000; //in miliseconds
        private string m_sSystemNameDealerMisc = "Dealer Shipping"; //Default
        private bool m_bDisableDealerShippingChargeEdit = false; //Default value
        private bool m_bDisableDealerHandlingChargeEdit = false; //Default value
        private bool m_bDisableDealerMiscChargeEdit = false; //Default value
        private bool m_bSelectBrandsOnNewLine = false; //Default value
        /// <summary>
        /// The brand filter type is written with its full namespace and starts at
        /// UserPKSecurityAndSetup.
        /// </summary>
        private ZALDETIA.CommonLibrary.Brands.BrandFilterType m_eBrandFilter = ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserPKSecurityAndSetup;
        private bool m_bUseClientPreferences;
        private bool m_bHideUserPreferences;
        private bool m_bUseTouchQuoteForWindowsApplication;
        private bool m_bUseTouchQuoteAssessmentsInCenterpoint;
        private bool m_bTouchQuoteAssessmentsAreReadOnlyOnceConfigured;
        private bool m_bTouchQuoteUsesRealCatalogs;
        private bool m_bHideTouchQuoteBuildButton;
        /// <summary>
        /// The signature width and height start at 0, while the button text and image name have
        /// fixed defaults.
        /// </summary>
        private int m_iTouchQuoteSignatureWidth;
        private int m_iTouchQuoteSignatureHeight;
        private string m_sTouchQuoteLineItemsTabButtonText = "Edit Opening Details";
        private string m_sTouchQuoteLineItemsTabButtonImage = "editopening";
        private bool m_UseAttributesPKFiltering;
        private bool m_ShowNonVisibleAnswersInAttributeDisplay;
        private string m_sSeparateShipDateToolbarButtonLabel;
        private string m_sManagedAccessoriesFormAssembly;
        private string m_sManagedAccessoriesFormClass;
        private bool m_bEnableHashCodeAudit = false;
        private string m_sWebAuthenticationKey;
        private bool m_bStoreQuoteContactInformation = false;
        private bool m_bForceUpdatePKForNonPPConfigurator = false;
        private bool m_bForceUpdatePKUponLIModification = false;
        private bool m_bUpdateQuotePricesFromManagedAccessoriesPurchaseView = true;
        private bool m_bAdvancedSearchCreationDateOnlyShowDatePart = false;
        private bool m_bAllowSpecialOrderUnitModifyBeforeAssignToEngineer = false;
        /// <summary>
        /// The upload quote thread time starts at 15.
        /// </summary>
        private int m_iUploadQuoteThreadTime = 15;
        private string m_sOrderHoldQueueName;
        /// <summary>
        /// The hold filter types are held as the string "0", not as an int, so code reading it sees
        /// text.
        /// </summary>
        private string m_sOrderHoldFilterTypes = "0";
        private bool m_bUseTerritoryOnOrderHoldQueue = false;
        private string m_sManufacturingSummaryWebsiteLink;
        private string m_sQuoteVerificationHoldCompletionReport = String.Empty;
        private bool m_bUseDealerClientType = false;
        private bool m_bEnableQuoteVerificationQueue;
        private bool m_bRequireQuoteVerificationForAllClients;
        private bool m_bRequireQuoteVerificationForInternalUsers;
        private bool m_bAllowVerificationCreationByInternalUsersForExternalQuotes;
        private bool m_bRequireQuoteVerificationForQuoteCertify;
        private bool m_bRequireQuoteVerificationForQuoteEngineer;
        private bool m_bRequireQuoteVerificationForQuoteOrder;
        private bool m_bNotifyUserOnVerificationHoldCompletion;
        private bool m_bSendReportOnVerificationHoldCompletion;
        private bool m_bQuoteVerificationDisplayUserLastNameFirst = false;
        private bool m_bQuoteVerificationFiltersEnabled;
        private bool m_bRequireQuoteVerificationForExternalUsers;
        private bool m_bEnableTaxExemptForDropShip;
        private bool m_bForceSearchOnClientManagementForm = false;
        private bool m_bForceSearchOnUserManagementForm = false;
        private bool m_bAllowOverrideForQuoteExpirationDateDuringOrdering = false;
        private int m_iQuoteExpirationDaysInFutureForOrder = 0;
        private bool m_bAllowPricingTypeOverrideOnPricingGlobalChangesForm = false;
        private bool m_bShowPricingTypePreferences = false;
        private bool m_bDisplayCustomUpcharge = false;
        private string m_sCustomUpchargeText = "Custom upcharge";
        /// <summary>
        /// Color.Empty has IsEmpty true, while Color.FromArgb(0, 0, 0, 0) has the same ARGB values
        /// but IsEmpty false. The two do not compare equal, so a test for an unset color has to use
        /// IsEmpty or compare with Color.Empty.
        /// </summary>
        private Color m_AlternateRowColor = Color.Empty;
        private string m_sUpdateQuotePriceText = "Update Quote Prices";
        private string m_sProjectInfoText = "Project Info";
        private bool m_bEnablePastEffectiveQuoteDate = false;
        private Color m_VerificationLineColor = Color.Empty;
        private bool m_bStorePONumberOnSave = false;
        private bool m_bEnableLockOutServiceFlag = false;
        private bool m_bResetPricingTypeOnQuoteCopy = false;
        private bool m_bAllowLIMDrawingImportForSpecialOrder = false;
        private string m_sSpecialOrderLIMDrawingButtonName = "LIM Drawing";
        /// <summary>
        /// The bool array is explicitly null, so its Length cannot be read until an array is
        /// assigned.
        /// </summary>
        private bool[] m_FieldsDefaultingToOtherFieldsFoundArray = null;
        private string m_sCreateEngineeringQuoteSavedMessage;
        private bool m_bUseAutomatedClientIntegrationID;
        private string m_sClientExtraFieldsButtonLabel = "Extra Fields";
        private bool m_bUseMultipleCurrencies;
        private bool m_bRunInRetailMode;
        private bool m_bHideQuoteStatusTab = false;
        private bool m_bHideRequiredDataTab = false;
        private bool m_bHideStartPageTabForOpenQuote = false;
        private bool m_bHideSoldToBillingTab = false;
        private string m_sShippingLotName = "Lot";
        private ControlStateEnum m_eShowPONumberFieldInQuoteSoldToTab = ControlStateEnum.Nothing;
        private bool m_bAllowAutoLogin = false;
        private bool m_bForcePKUpdateWhenOpeningQuotes = false;
        /// <summary>
        /// The maximum master line count starts at 0.
        /// </summary>
        private int m_iMaximumLineItemMastersPerQuote = 0;
        private bool m_bCaptureCreditCardForCashDeposits = false;
        private bool m_bAutoLoadReports = false;
        private string m_sReportingExternalAppLaunchPath1;
        private string m_sReportingExternalAppLaunchButtonCaption1;
        /// <summary>
        /// The two reporting launch parameters are strings, unlike the ExternalAppLaunchParameter
        /// enum parameters of the launch groups above.
        /// </summary>
        private string m_sReportingExternalAppLaunch1Parameter1;
        private string m_sReportingExternalAppLaunch1Parameter2;
        private bool m_ConfirmationProcess;
        private bool m_bRequireContactIsHardStop;
        /// <summary>
        /// The postal code maximum starts at 5.
        /// </summary>
        private int m_iPostalCodeMax = 5;
        private bool m_bAllowReverseContactCreation = false;
        private bool m_bShowSurTaxCharges;
        private bool m_bShowSurTaxLineItemCharges;
        private bool m_bShipDateReadOnly = false;
        /// <summary>
        /// m_sConfigXML starts as String.Empty, while m_oCustomXML, the XmlElement further down,
        /// starts null.
        /// </summary>
        private string m_sConfigXML = String.Empty;
        private string m_sTaxExemptDisplayName = "Tax Exempt";
        private bool m_bRunConfiguratorBrireLorpingChanges = true;
        /// <summary>
        /// The tab name length starts at 20. Both quote open limits start at 0.
        /// </summary>
        private int m_iMaxQuoteTabNameLength = 20;
        private int m_iQuoteOpenLimit = 0;
        private int m_iTerminalQuoteOpenLimit = 0;
        private bool m_bDisplayDiscountForNonTwoStepUser;
        private bool m_bDisplayBackorderQuantityInTracking = false;
        private bool m_bUseWorkCalendar = false;
        private bool m_bShowSupportHelpMenuItem;
        private bool m_bDisableClientsEmailFaxFrom = false;
        /// <summary>
        /// The default email and fax target is set explicitly to EmailAddressOptions.None.
        /// </summary>
        private EmailAddressOptions m_eDefaultClientsEmailFaxTo = EmailAddressOptions.None;
        private XmlElement m_oCustomXML;
        /// <summary>
        /// The quote and project name maximum lengths start at 0, unlike m_iMaxQuoteTabNameLength,
        /// which starts at 20.
        /// </summary>
        private int m_iQuoteNameMaxLength;
        private int m_iProjectNameMaxLength;
        private string m_sQuoteClientMarkupSetupChargeName;
        private bool m_bUseQuoteClientMarkupSetupCharge = false;
        private string m_sDeliveryChargeName;
        private string m_sPKCustomSetupChargeName;
        /// <summary>
        /// As a double, this amount stores decimal fractions such as 0.1 as binary approximations.
        /// For example, 0.1 + 0.2 evaluates to 0.30000000000000004, not 0.3.
        /// </summary>
        private double m_dPKCustomSetupChargeAmount;
        private bool m_bUsePKCustomSetupCharge = false;
        private bool m_bQuoteClientMarkupSetupChargeZeroCustomerPrice = false;
        /// <summary>
        /// The allowed-characters pattern starts null, and Regex constructors throw
        /// ArgumentNullException for a null pattern.
        /// </summary>
        private string m_sAllowedCharactersRegEx;
        /// <summary>
        /// Both int-to-int dictionaries start null. Once assigned, Dictionary.Add throws
        /// ArgumentException on a duplicate key, while the indexer setter replaces the existing
        /// value.
        /// </summary>
        private Dictionary<int, int> m_oConfiguratorQtyLimits;
        private Dictionary<int, int> m_oConfiguratorQtyWarnings;
        private bool m_bAllowEngineeringQuoteEdits;
        private bool m_bResourceScheduleModule;
        private bool m_bUseDealerCallBack;
        /// <summary>
        /// The call-back frequency starts at 0 and the question text starts null.
        /// </summary>
        private int m_iDealerCallBackQuestionFrequency;
        private string m_sDealerCallBackQuestion;
        private string m_sBusinessSegmentText;
        private string m_sOrderTypeText;
        private bool m_bWorkflowUseClients;
        private bool m_bWorkflowUseOrderTypes;
        private bool m_bWorkflowUseBusinessSegments;
        private bool m_bUseLineLevelInstallation;
        private bool m_bQuoteLevelInstallationUseYesNo;
        private bool m_bShowKeepPricesFormOnClientChange;
        private bool m_bShowOnlyReasonCodesReturns;
        private bool m_bShowCitySearch;
        private bool m_bEnablePurchaseOrdersTab = false;
        private bool m_bEnablePurchaseOrdersToolbarButton = false;
        private bool m_bWFQLicensed = false;
        private bool m_bSIRLicensed = false;
        /// <summary>
        /// This stores the auto-save choice as an int and starts at 0 (none). Callers cast it back to their enum
        /// when reading it.
        /// </summary>
        private int m_iAutoSaveOnPrintQuote = 0;
        private bool m_bServiceShowProductCode = false;
        private bool m_bPreventEngineeringOfFinishedQuotes = false;
        private bool m_bEnableContractQuoting = false;
        private bool m_bGroupInternalTreeByProjects = false;
        private bool m_bForceQuoteSynchronizationOnLogin = false;
        private bool m_bEncryptReportingXMLFile = false;
        private bool m_bEnableCustomProcessWF = false;
        private bool m_bCreditCardScannerEnabled;
        private string m_sCashDepositsDisplayNameSingular;
        private string m_sCashDepositsDisplayNamePlural;
        private bool m_bProcessCashDepositsAsPayments;
        private bool m_bQuickBooksMerchantServicesIntegration;
        private bool m_bDisplayClientCreditBalance;
        private bool m_bUseCreditCardVerificationNumber;
        private bool m_bUseCreditCardNameOnCard;
        private bool m_bUseClientPOValidation;
        private bool m_bEnableRetentionAndHeldItems;
        private bool m_bShowAssociatedUserForSalesRep;
        private bool m_bShowDefaultSalesRepForClient;
        private bool m_bShowLocalLogin = true;
        private bool m_bAllowChangeExpiredPassword = false;
        private int m_iPasswordExpirationDaysInternal;
        private int m_iPasswordExpirationDaysExternal;
        /// <summary>
        /// The server save countdown starts at 15.
        /// </summary>
        private int m_iQuoteServerSaveCountdown = 15;
        private bool m_bAllowSKUFileLookup = false;
        private string m_sSKUFilesLocation;
        private bool m_bShowContactsGeneralTab;
        /// <summary>
        /// Accepts an empty or all-whitespace value, one of the listed two-letter codes, or the
        /// literal ZALDETIA. The ^ and $ anchors wrap both alternatives, so "CAX" or " CA" with a
        /// leading space fails. Any replacement pattern needs the same anchoring, or it will match
        /// part of a longer input.
        /// </summary>
        private string m_sJobDropShipStateRegEx = "^\\s*$|^(((AL)|(AK)|(AZ)|(AR)|(CA)|(CO)|(CT)|(DE)|(FL)|(GA)|(HI)|(ID)|(IL)|(IN)|(IA)|(KS)|(KY)|(LA)|(ME)|(MD)|(MA)|(MI)|(MN)|(MS)|(MO)|(MT)|(NE)|(NV)|(NH)|(NJ)|(NM)|(NY)|(NC)|(ND)|(OH)|(OK)|(OR)|(PA)|(RI)|(SC)|(SD)|(TN)|(TX)|(UT)|(VT)|(VA)|(WA)|(WV)|(WI)|(WY)|(DC)|(PR)|(VI)|(GU))|(ZALDETIA))$"; //Default Reg Ex, user can edit this in Preferences
        /// <summary>
        /// Unlike the state pattern above, this one is null until assigned.
        /// </summary>
        private string m_sJobDropShipPhoneNumberRegEx; //Not defaulted
        /// <summary>
        /// The charge name starts null and the read-only column flag starts false.
        /// </summary>
        private string m_sNonInvoiceableInstallChargeName;
        private bool m_bInstallChargesNonInvoiceableColumnReadOnly;
        private bool m_AutoUpdateInstalltionLineTaxes = false;
        private bool m_bDefaultsOnly;
        private bool m_bSkipApplicationBranding;
        private bool m_bAllowUseAppConfigFlatFile;
        /// <summary>
        /// The version message countdown starts at 5.
        /// </summary>
        private int m_iCheckVersionMessageCountdown = 5;
        private bool m_bEnableTwoStepCompanyPricingFields;
        private string m_sArchivedPKMessage;
        private bool m_PKTestsIncludeSuccessfulTestsAffectsReport;
        private bool m_PKTestsCSVExportErrorsAsDiscreteRows;
        private bool m_PKTestsCSVExportIncludeErrorDetails;
        private string m_sSystemNameRetailQuoteSingular;
        private string m_sSystemNameRetailQuotePlural;
        private bool m_bHideExportButtonOnConsistencyCheck = false;
        private bool m_bSavePKTestData;
        /// <summary>
        /// 10000 milliseconds is 10 seconds.
        /// </summary>
        private int m_iShowToolTipCaptionInMilliSeconds = 10000;
        private bool m_bCheckforTranslatedPrefsGlobalChanges;
        /// <summary>
        /// This state has no initializer and holds enum value 0, while the first-order and
        /// latest-order date states below are set to Visible explicitly.
        /// </summary>
        private ControlStateEnum m_eShowNumberOfOrdersFieldOnQuoteStatusTab;
        private ControlStateEnum m_eShowFirstOrderDateOnQuoteStatusTab = ControlStateEnum.Visible;
        private ControlStateEnum m_eShowLatestOrderDateOnQuoteStatusTab = ControlStateEnum.Visible;
        private bool m_bEnableAutoGenerateSentQuoteXMLFile = false;
        private string m_sAutoGenerateSentXMLFileLabel;
        /// <summary>
        /// This dictionary is created at construction, so it starts empty rather than null. Its
        /// string keys use the default comparer, which is case-sensitive, so "A" and "a" are
        /// different keys.
        /// </summary>
        private Dictionary<string, string> m_aPKTestBedBomExceptionTypes = new Dictionary<string, string>();
        private string m_sForceFaxNumberFormatErrorMessage;
        /// <summary>
        /// "en-US" is a culture name that CultureInfo accepts. m_bEnableTranslator, below, starts
        /// false.
        /// </summary>
        private string m_sTranslatorDefaultCulture = "en-US";
        private bool m_bEnableTranslator = false;

        /// <summary>
        /// This field uses an underscore prefix, not the m_ prefix, and starts null.
        /// </summary>
        private string _overrideCPDBConnectionString;
    }
    #endregion CLASS: clsApplicationConfiguration
}
