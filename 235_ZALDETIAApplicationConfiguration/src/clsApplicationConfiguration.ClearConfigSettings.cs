/*
 * Resets a large set of clsApplicationConfiguration members to built-in defaults in one straight
 * pass, so that values assigned afterwards start from a known state. Most members get literals. A
 * few take values from the running process at call time: the current thread's culture, the
 * USERPROFILE environment variable, the file location of this code's own assembly, and text from
 * the Strings class. Collections and nested configuration objects are replaced with new, empty
 * instances rather than cleared, so any reference held elsewhere to an old instance stops
 * reflecting this object. The only if statement picks the folder the splash image is based on, and
 * one static flag on QuotingPreferences is reset as well, so the call reaches beyond this one
 * instance.
 */
using static ZALDETIA.CommonLibrary.Constants.GeneralConstants;
using System;
using System.Data.SqlClient;
using System.Threading;
using System.Reflection;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Constants;
using System.Diagnostics.Eventing.Reader;
using System.Collections.Generic;
using System.Drawing;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.SeparationMode;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Brands;
using System.Security.Cryptography;
using System.Net;

namespace ZALDETIA.ApplicationConfiguration
{
	public partial class clsApplicationConfiguration : ILoginConfiguration
	{
		///<summary>
		///This function is called before any configuration settings are pulled in and is used to initialize all those variables that aren't set here in asaap.ini.
		///</summary>
		private void ClearConfigSettings(string OverridePath)
		{
			// A new list instance replaces whatever list the property held before. A second call
			// therefore discards any remoting entries gathered since the first call instead of
			// keeping them.
			FENMERORemotingConfiguration = new FENMERORemotingConfigurationList();
			// The culture is read from whichever thread runs this method, at the moment it runs.
			// Changing the thread culture afterwards does not change ApplicationCulture. Calling
			// this from a worker thread that has a different culture stores that thread's culture
			// instead.
			ApplicationCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
			EDIPKTestingParserAssembly=string.Empty;
			EDIPKTestingParserAssemblyPath=string.Empty;
			EDIPKTestingParserClass=string.Empty;
			// The parameter has the same name as the member, so the this. qualifier is what makes
			// this an assignment to the member; without it the parameter would be assigned to
			// itself and the member would keep its old value. Every later unqualified OverridePath
			// in this method, including the null test near the end, reads the parameter, not the
			// member.
			this.OverridePath = OverridePath;
			UseApplicationBranding = false;
			ApplicationBrandingPrefix = "";
			CustomRenderBackgroundImage="";
			m_sSplashImage = string.Empty;
			m_bUseWorkCalendar = false;
			m_bHideManufacturerPricesOnLIControl = false;
			m_bShowFirstLIOnlyOnLIControl = false;
			SpecialOrderDisplayTBDForQuoteTotalsOnPaperWork = false;
			BaseCampOrderIntegrationExportCaption = "Export";
			m_bAllwaysKeepOverridePrices = false;
			m_sPOLineControlAssembly = "";
			m_sPOLineControlClass = "";
			m_sPOLineControlAssemblyPath = "";
			m_bDisableReSaveOrderHeldQuote=false;
			m_sTaxExemptDisplayName = "Tax exempt:";
			m_bRunConfiguratorBrireLorpingChanges = false;
			AutoWidthWhenExpandingChildrenInGridBasedProjectTree = true;
			AllowCustomEULA = false;
			m_bShowCustomCreditMenuItem = false;			
			m_bRequireContactIsHardStop = false;
			m_bPKCacheEnabled = false;
			AlwaysRemoveSpecialOrderApproval = false;
			PreLoadConfiguratorData = true;
			// Preloading defaults to on, and its thread priority defaults to
			// ThreadPriority.Lowest, the lowest value of that System.Threading enumeration.
			PreLoadConfiguratorDataThreadPriority = ThreadPriority.Lowest;
			ResetSpecialOrderBOMOnCopy = SpecialOrderBOMResetType.All;
			AlwaysSkipMissingPKForm= MissingPKPrompts.WhenExternalUser;
			// Background uploading defaults to on, with SaveToServerTimer at 5 and
			// MaxUploadAttempts at 25. These are separate fields with no link between them in this
			// method, so changing one default leaves the others unchanged.
			m_bAutoUploadQuotesThread = true;
			PromptUserToSaveQuoteInThread = QueueSaveTypeContextFlags.AutoQuoteThread;
			SaveToServerTimer = 5;
			SaveToServerDefaultAction = false;
			MaxUploadAttempts = 25;
			ExternalUsersLoadQuoteChildrenOnDemand = true;
			// An empty list rather than null, so code that walks the required shipping fields
			// before any are added sees zero items instead of hitting a null reference.
			m_oContactShippingRequiredFields = new List<ContactShippingRequiredField>();
			sLocalUserDatabase = "";
			sQuoteHeaderAssembly="";
			sQuoteHeaderClass="";
			DrawingTolerance = 64;
			sApplicationIcon = "";
			m_sApplicationIconPath = string.Empty;
			HelpLogo = "";
			// MinimumPKVersion starts at -1, which is below any zero or positive version number.
			// The same -1 start is used for several other numeric limits in this method, among
			// them iMaximumLineQty, m_iMaximumMasterLineNumber, m_iWarrantyTimeFrame and
			// m_iMaximumLineItemMastersPerQuote, so any code comparing against these must allow
			// for a negative value.
			MinimumPKVersion = -1;
			bCheckPricingAtOrderTime = false;
			// The four remote server slots and the three service names all start as empty strings.
			// No default host or service name is built here, so they stay empty until something
			// assigns them.
			RemoteServer1 = "";
			RemoteServer2 = "";
			RemoteServer3 = "";
			RemoteServer4 = "";
			SecureService = "";
			QuoteService = "";
			IntegrationService = "";
			sSaveButtonText = "";
			sSpecialOrderMessage = "";
			CustomIntegrationButtonCaption = "Custom Integration";
			CustomIntegrationButtonToolTip = "Custom Integration";
			ShowSentToBackendSystemLineItemIcon = false;
			ShowPKMessageInLiteLineItemView = false;
			ShowExtraSearchFieldsForContactSearching = true;
			DisableNewContactUntilAfterSearchForContactWorkflow = false;
			// Both select-button captions start identical, each with an ampersand before S. In
			// Windows Forms control text an ampersand marks the next letter as the access key and
			// is not shown. The same convention appears later in "&Admin...".
			ContactSearchWithResultsSelectButtonNameNoSelection = "&Select";
			ContactSearchWithResultsSelectButtonNameWithSelection = "&Select";
			
			ContactPreferencesVisible = true;
			m_sSpecialOrderAdvanceStatusButtonName = "Next";
			m_bDefaultSpecialOrderStatusUponEngineering = false;
			// The territory defaults are column names stored as plain text: ExtraField1 for the
			// clients table and Custom1 for the users table. They are not checked against any
			// schema in this method.
			m_sTerritoryColumnInClientsTable="ExtraField1";
			m_sTerritoryColumnInUsersTable="Custom1";

			m_bShowAssignedToFieldInSpecialOrderForm = true;
			m_bShowBrandFieldInSpecialOrderForm = false;
			m_bShowTerritoryFieldInSpecialOrderForm = false;
			m_bShowOriginalSubmissionFieldInSpecialOrderForm = true;

			m_bAllowSpecialOrderLineBOMEdit = false;
			m_sCancelEngineeringButtonLabel = "Cancel Engr.";

			m_bAllowUsageAsVendorSystem=true;
			
			m_bShowListPriceOnSpecialOrderForm = true;
			m_bShowDealerPriceOnSpecialOrderForm = true;
			m_sSpecialOrderListPriceLabelName = "List Price:";

			m_bShowExtraPricingFieldsOnUpdatePK = false;
			m_bEnableHashCodeAudit = false;

			// All integration connection strings start empty, including the scheduler one, while
			// bIntegratedScheduler starts false. With an empty string, no connection target exists
			// until one is assigned.
			m_sCenterpointConnectionString = "";
			m_sCenterpointDatabase = "";
			m_sIntegrationSqlServerConnectionString = "";
			m_sIntegrationParadigmMasterSqlServerConnectionString = "";
			bIntegratedScheduler=false;
			sIntegratedSchedulerConnectionString="";

			IntegrationBackendConnectionString = "";

			GenerateBOMOnClientMachine = false;
			GenerateBOMOnClientMachineForExternalUsers = false;

			ShowConfirmDeleteOrderInsteadOfCancelMessage = true;
			m_bGenerateLineItemHistoryForNumbersLessThanZero=false;
			m_bGenerateLineItemHistoryForChildLines=false;

			ShowOrderConfirmation=false;

			UseClientDisclaimers=false;

			bUniqueMinorLineNumber=false;		// default value for crowning report

			QFSearchType = QuickFindSearchType.QuoteNumber;

			// This is the first of three matching blocks for external launch buttons 1, 2 and 3.
			// Each block gets an empty path, an empty caption, an empty icon path and seven
			// parameter slots set to ExternalAppLaunchParameter.NONE. Blocks 2 and 3 below repeat
			// the pattern field for field.
			m_sExternalAppLaunchPath1="";
			m_sExternalAppLaunchButtonCaption1 = "";
			m_sExternalAppLaunchIconPath1 = "";
			m_eExternalAppLaunch1Parameter1 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch1Parameter2 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch1Parameter3 = ExternalAppLaunchParameter.NONE;			
			m_eExternalAppLaunch1Parameter4 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch1Parameter5 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch1Parameter6 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch1Parameter7 = ExternalAppLaunchParameter.NONE;

			m_sExternalAppLaunchPath2="";
			m_sExternalAppLaunchButtonCaption2 = "";
			m_sExternalAppLaunchIconPath2 = "";
			m_eExternalAppLaunch2Parameter1 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch2Parameter2 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch2Parameter3 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch2Parameter4 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch2Parameter5 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch2Parameter6 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch2Parameter7 = ExternalAppLaunchParameter.NONE;

			m_sExternalAppLaunchPath3="";
			m_sExternalAppLaunchButtonCaption3 = "";
			m_sExternalAppLaunchIconPath3 = "";
			m_eExternalAppLaunch3Parameter1 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch3Parameter2 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch3Parameter3 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch3Parameter4 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch3Parameter5 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch3Parameter6 = ExternalAppLaunchParameter.NONE;
			m_eExternalAppLaunch3Parameter7 = ExternalAppLaunchParameter.NONE;

			// A fresh, empty string list for launch button 1's parameters. It replaces any list
			// left from an earlier call, and any entries that list held are dropped.
			m_oExternalAppLaunch1Parameters = new List<string>();


			ShowUOMForPartsDescriptionOnLineItemControl = false;

			// Automated PK management defaults to on with a minimum of 30 days. The default number
			// of days comes from the constant COMMAND_TIME_OUT rather than a literal. That same
			// constant also sets both password expiration defaults and
			// ResourceScheduleCommandTimeout further down, so a change to the constant moves all
			// four defaults together.
			AutomatedPKManagementEnabled = true;
			AutomatedPKManagementMinDays = 30;
			AutomatedPKManagementDefaultDays = COMMAND_TIME_OUT;

			// Special-order launch buttons 1 and 2 follow the external launch pattern above,
			// except that no icon path field is reset for them here. Each gets an empty path and
			// caption and seven parameters set to NONE.
			m_sSpecialOrderExternalAppLaunchPath1="";
			m_sSpecialOrderExternalAppLaunchButtonCaption1="";
			m_eSpecialOrderExternalAppLaunch1Parameter1 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch1Parameter2 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch1Parameter3=ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch1Parameter4 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch1Parameter5 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch1Parameter6 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch1Parameter7 = ExternalAppLaunchParameter.NONE;

			m_sSpecialOrderExternalAppLaunchPath2="";
			m_sSpecialOrderExternalAppLaunchButtonCaption2="";
			m_eSpecialOrderExternalAppLaunch2Parameter1 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch2Parameter2 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch2Parameter3 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch2Parameter4 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch2Parameter5 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch2Parameter6 = ExternalAppLaunchParameter.NONE;
			m_eSpecialOrderExternalAppLaunch2Parameter7 = ExternalAppLaunchParameter.NONE;

			CreditCardSecurityReminderMessage = string.Empty;

			ManagedAccessoriesCustomMessage = string.Empty;

			m_eNoteStructureVersion = NoteStructureVersion.PlainText;
			m_bEnablePriceBooks = false;
			m_bAllowPriceBookSelection = true;
			m_iDefaultPriceBookID = 0;
			m_RequirePriceBookBeforeNewLine = false;

			ShowLineItemBackorderStatus=false;
			KeepBackorderStatusOnLICopy=false;

			LIFieldsToResetOnCopy="";
			QuoteFieldsToResetOnCopy="";

			UseQuoteTemplates = false;
			SystemNameTemplateSingular = "Template";

			DefaultNewQuoteTemplatesToActive=true;

			m_iCustomerHeaderDefaultDateOffset=-1;

			m_allowNullPONumbersEvenWhenRequired = false;

			FaxFromNumbers = new List<string>();
			EmailFromAddresses = new List<string>();

			m_forceFaxNumberFormat = false;

			m_sForceFaxNumberPattern=string.Empty;

			m_AllowCopyBillingInfoFromShippingInfo = false;
			m_bLockShippingBranchWhenExistLineItems = false;
			m_bShowEmailFieldOnBillingTab = true;
			m_HideSoldToTab = false;
			m_UseAlternateFieldOrderOnAdvancedSearchForm=false;
			m_ShowClientIntegrationID2FieldInAdvancedSearch=false;
			m_sClientIntegrationIDSearchName="Client Integration ID";
			m_sClientIntegrationID2SearchName="Client Integration ID 2";

			// The separator is a template made of hash-delimited tokens such as #NEWLINE#,
			// #BEGIN/END# and #USER#. The tokens are stored literally here, and this method does
			// not replace any of them.
			ClientNoteDefaultSeparator="#NEWLINE#===========#BEGIN/END# AUTOMATIC NOTES===========#NEWLINE##USER#";
			ClientNoteDefaultingAction = ClientNoteDefaultingAction.UponCreateLineItem;

			m_bAutoPopulateLIPOFromQuoteWhenBlank=false;

			m_bShowMultiLineOrderCommentsField = false;

			ValidateDropShipAddressInCustomPP = false;

			UpdateNotesTabAfterBeforeOrderPPRuns = false;

			m_eClientTaxCodeLocation = ClientTaxCodeLocations.OnClient;

			DisableUpdateNewTaxCodeRatesToQuote = false;

			// Both credit limit checks default to off, while both allow-to-proceed flags default
			// to true. Turning on a check through settings therefore leaves its proceed flag at
			// true unless that flag is set as well. The two messages carry a literal #CLIENT#
			// token that is stored here without substitution.
			m_DisableCreditLimitFieldsInClientManagement = false;
			m_CheckCreditLimitAtCertify  = false;
			m_sCertifyCreditLimitCheckMessage = "This quote will put #CLIENT# over their credit limit.";
			m_AllowToProceedWhenOverCreditLimitAtCertify = true;
			m_CheckCreditLimitAtOrder  = false;
			m_sOrderCreditLimitCheckMessage = "This quote will put #CLIENT# over their credit limit.";
			m_AllowToProceedWhenOverCreditLimitAtOrder = true;
			m_bCheckOutstandingQuotesInCreditLimitChecks = false;
			m_bDeductCashDepositsInCreditCheck = false;
			m_bDeductCreditMemosInCreditCheck = false;
			m_StopDirectDlrPriceEdits = false;

			m_HideFENMEROLogo = false;
			m_ShowLotSearhForm = false;
			m_ShowModelSearchForm = false;
			m_ShowModelSearchForm = false;
			m_ShowVendorsForClientTaxCodes = false;
			m_ShowShippingNameOnQuoteTitleBar = false;
			m_bShowClientIntegrationIDOnQuoteTitleBar = false;
			m_bUseCustomerSystemUserID = false;



			m_bHidePricingColumn=false;
			m_bShowBandsIcon=false;
			m_bShowAltNotificationMessageOrderHeld = false;

			m_iDaysToWarnBeforePasswordExpiration = -1;
			// Both password expiration texts come from the Strings class instead of being written
			// as literals, so their wording is whatever that class returns at the moment this
			// method runs.
			m_sPasswordExpirationApproachingMessage = Strings.PasswordExpirationApproachingMessage;
			m_sPasswordExpiredMessage = Strings.PasswordExpiredMessage;

			m_bShowContractAndPendingProjectTreeFolders = false;
			m_bLimitTaxCodesByCountyForManagement = false;

			iMaximumLineQty=-1;

			LastLoginDayLimit=7;
			bCanAddNewClient=false;


			m_LineItemInfoShowInfo = true;
			m_LineItemInfoShowCodes = false;
			m_bShowLineItemProjectInfo=false;
			m_bShowLineItemInstallationInfo = false;
			m_eWhenToEnableQuoteInstallable = WhenToEnableQuoteInstallable.QuoteLeadTimeAndCustomLineInstallable;
			m_bInstallationLineAllowEditDealerPrice = true;

			bDiscountUserEnteredParts = false;
			bDisableOrderForLinesWithColor = false;

			bAllowPrintingOfPendingOrders=true;

			ExportManagement = false;
			bAllowSkipCertify = false;
			bAllowAllUserSkipCertify = false;
			bCustomStartPage = false;
			sStartPageQuerySttringParameter="";
			AutoHideCustomPriceForm = true;

			m_bUseCapitalLettersForStateInput = false;
			SeparationMode = SeparationMode.Combined;
			// A new DataSyncConfiguration object replaces the previous one, so any changes made to
			// the old object are not carried over.
			this.DataSyncConfiguration = new DataSyncConfiguration();
			ShowAllLinesForSpecialOrderLIMsInCustomProcess = false;

			bCallConfiguratorOnQtyChange = false;
			bSpecialOrder = false;
			bShowInverseOption = false;
			bUpdateCertifedPricing = false;
			bShowFaxQueueSecondary = false;
			sQtyColor = "White";
			ManufacturerModifyOrderAckQuotes=false;
			bAllowDXFImport=false;
			AlwaysRunQuoteConversionOnDragDrop=false;
			sEmailFromAddress="";
			bDisableIntegrationIDOffline=false;
			bAllowCorporateAccountmarkupEdit=false;
			bSetNonDefaultSalesRep = true;
			bDisableSavingAfterBooked=false;

			bDisableExternalCompareTwoPKTesting=false;
			bPKTestingGroupUserBarrier=false;
			bPKTestUsePctRange=false;
			bViewPendingCustomData=false;
            m_sVinylProductSeries="VINYL";
			m_bAllowLineRenumbering=false;
			m_bDisableLineRenumberingForSpecialOrder=false;
			m_bAllowIncrementalInsert=false;
            m_bPKUpdateCustomerPricePromptFromTree=false;
            m_bPKTestQtyDiscounts = false;
            m_bAllowQtyDiscounts = false;
            m_bAllowHideCustomerPricing = false;
            m_bRequireClientToViewLines = false;
             m_iMaximumMasterLineNumber = -1;
            m_iSoldToShipAddress1And2MaxLength = -1;
            PassUserAndPasswordToExternalAdminExecutable=false;
            ResetCustomHeaderFieldsOnClientChange=true;

            s_DisplayNameBuildingType = "Building type:";
            s_DisplayNameProjectType = "Project type:";
            s_DisplayNameStructureHeight = "Structure height (floors):";
            s_DisplayNameDeliveryType = "Delivery type:";
            s_DisplayNameFundingType = "Funding type:";
            s_DisplayNameNewFloorArea = "Total new floor area:";
            m_bDisableSpecialOrderCheckboxOnOrder = false;

            m_iCustomProcessMaxSingleAttachmentSize = 0;
            m_iCustomProcessMaxTotalAttachmentsSize = 0;

            UseProjectLevelData = false;
            ProjectLevelDataForOpportunities = false;
            IncludeProjectLevelDataInReportingXML = false;
            CustomStoredProcedureToExecuteOnProjectSQLSave = string.Empty;
            AllowInternalUserClientAssociations = false;

            HideProjectTreeProjectRename = true;
            PromptOnLineItemNoteChangedCancel = false;
            ShowCustomOrderVerificationTab = false;
            CustomOrderVerificationTabName = "OV";
            CustomInstallTabName = "OV/Install";


            m_bLockContactsWhenBooked = false;
            m_bAllowSaveOnShipDateChangeWhenWarrantied = false;

            m_bShowDimensionsOnExportCADButton=false;

            m_bSpecialOrderCustomTextFieldVisible = false;
            m_sSpecialOrderCustomTextFieldLabel = "Custom:";

            m_sLineItemInfoJambDepthLabel = "Jamb Depth:";

            m_bIncludeAllConfiguratorsInAttributeDisplay = false;

            // Report Email
            m_bUseEmailQueueForReports = false;
            m_sReportEmailMessage = "";

            m_bShowProductTabInSeriesChange = false;
            m_bIncludeGroupInformationWithPriceModsOnExport = false;

            m_sArchivedPKMessage = "This quote depends on at least #MISSING_PKS# PK versions which have been archived.";

            DefaultClientNewQuoteSort=0;

            bCustomerNumberNumeric = false;

			sBaseQuoteHeaderCustomAssembly="";
			sBaseQuoteHeaderCustomClass="";
			m_sBaseQuoteHeaderCustomTestAssembly = "";
			m_sBaseQuoteHeaderCustomTestClass = "";

			sExtraPricingAssembly="";
			sExtraPricingClass="";

			bUserImportExport=false;

			// Unlike most enum defaults in this method, this one is a context-flags value. It
			// starts as ReportPrintingContextFlags.CleanQuote rather than a none value.
			ShowFaxScreenOnOrder=ReportPrintingContextFlags.CleanQuote;
			bSkipPKUpdateOnReOrder=false;
			m_bSkipPKUpdateOnHeldOrders=false;
			m_bUpdateLinesOnOrder=false;
			bConfiguratorQuickCodes=false;
			m_bShowLineItemExtraIcons=false;
			fMaxDealerCustomPricingNegativeValue = 0;
			// iLineNumberSeed and m_iLineItemStartNumber, set further down, both default to 100.
			// They are independent fields, and neither is derived from the other.
			iLineNumberSeed=100;
			bCustomEDIVisible=false;
			bRecalculateDiscounts=false;
			m_EditDiscountsAsTable=false;
			m_GroupPriceModsDiscounts=false;
			m_GroupedDiscountFormShowsGrouper=false;
			bDealerXMLExport=false;
			SpecialOrderPostDownload=false;
			UnitConfigurationLocation=string.Empty;
			UnitConfigurationToken=string.Empty;
			UnitConfigurationKey=string.Empty;
			UnitConfigurationStorageLocation=BlobStorageType.NotSpecified;
			HistoryLocation=string.Empty;
			HistoryToken=string.Empty;
			HistoryStorageLocation=BlobStorageType.NotSpecified;
			// The SQL retry defaults are: retry on all exceptions, at most 8 retries, and chaos
			// disabled with a rate of 0D. The D suffix makes that zero a double literal.
			SqlRetryAllExceptions=true;
			SqlRetryChaosRate=0D;
			SqlRetryCount=8;
			SqlRetryEnableChaos=false;
			GenerateQuoteHistoryDetail=true;
			GenerateLIHistory=true;
			GenerateInternalPrintingHistory=false;
			m_bIncludeClientNoteEnum=true;
			SwitchToLatestDBSchemaVersion=false;

			bUseUnitConfigHashing=false;

			iNetworkMonitorTime=10;

			// Both version monitor intervals are written as the product 30*60. The compiler folds
			// this to the constant 1800, while iNetworkMonitorTime just above is a plain 10. The
			// code states no unit for any of them, so compare the three with care.
			m_iApplicationVersionMonitorTime = 30*60;

			m_bCatalogVersionUpdate = false;
			m_iCatalogVersionMonitorTime = 30*60;

            NewQuoteUseNoLoading=false;
            LoadInitialList=false;
			SetupCharges=false;
			CertifyReport=null;
			ShowReportWhenCertify=false;
			SetupChargesName=Strings.SetUpChargesText;
			bCheckLineLocked=false;
			bSkipCertifyForInternalQuotes=false;
			bCalculateDPRatings=false;
			bUploadCustomerPricing=true;
			bColorUserEnteredParts=false;
			bForceShipAddressForNewClient=false;
			bEnableGCCustomerTaxes=true;
			bAlwaysPromptForPriceOverride=false;
			m_bPackingChargeIncludeQuantity = false;
			m_bDisplayCopyLinesCheckBox = false;
			m_sCopyLinesCheckBoxText = "Copy Deleted and Cancelled Lines";
			m_bPackingChargeIncludedInHandling = true;
			m_bDisplayUpdatePKOnCopy = false;
			m_bShowConstructionTypeInNewQuoteForm = false;
			// DateTime.MinValue is the smallest value a DateTime can hold, so it sorts before any
			// real date. Any comparison against a real date sees the rollover date as earlier.
			m_dtPricingRolloverDate = DateTime.MinValue;


			sCertifyName="";
			certifyvisible=true;
			LeadTimeAutoCalculated=false;
			bLeadTimeVisible=true;
			bPKVersionVisible=true;
			bSaveServerVisible=true;
			bCommentVisible=true;
			bCommentLock=false;
			bDealerCustomPriceVisible=false;
			bEditCustomerPrice=false;
			bEditDealerPrice=false;
			bDragNDropInside=true;
			bResetNumberAfterDelete=true;
			bResetQtyOnCopy=false;
			bResetCommentOnCopy=false;
			bShowCustomTotalDealerPrice=false;
			bMessageOfTheDay=false;
			bManufacturerSeeAllReports=false;
			m_sCommentDefaultValue="None Assigned";
			bUpdateLinesOnContactChange=false;
			bDiscountCodesVisible=false;
			bUseBestDiscountCodePercentage=false;
			JobsEnabled=false;
			bShowDealerCustomTax=false;
			bShowDealerCustomFreight=false;
			bShowDealerCustomMisc=false;
			bShowDetailPage=false;
			bGCDealerPrice=false;
			bCalcOverridenDiscOnEdit=false;
			bEditCustomPriceMods=false;
			bFullClientControl=false;
			m_sSpecialOrderCustomInstructionsText = "";
		
			m_sWebAuthenticationKey = "";

			sInvoiceXMLClass ="";
			sInvoiceXMLAssembly="";
			InvoiceReportClass="";
			ApplicationName="ParadigmPlus";
			
			sCustomLineItemControlAssembly="";
			sCustomLineItemControlClass="";
			sAdvancedSearchAssembly="";
			sAdvancedSearchClass="";
			
			m_sAdvancedLineItemSearchClass = string.Empty;
			
			bUseActiveReports=false;
			bShowAllActiveReports=false;
			iResolutionWidth=100;
			iResolutionHeight=100;

			bUseSharedAppFolderForTerminalServices=false;
			// The value is read from the process environment at call time.
			// Environment.GetEnvironmentVariable returns null when USERPROFILE is not defined, so
			// this member can end up null rather than empty.
			m_sTerminalServerDatabaseDirectory=Environment.GetEnvironmentVariable("USERPROFILE");
			m_eSharedDatabasesForTerminalServices = SharedDatabasesForTerminalServices.SqlServerAndSharedPKFile;
			m_iTerminalServicesSharedPKDatabaseMinimumPKVersion= -1;
			// This path uses forward slashes with a slash at each end, unlike the backslash paths
			// elsewhere in this method.
			m_sPortsFilesDirectory="/ports/";

			m_iMinutesFromWarningToShutdownForTS=5;
			m_bForceTerminalServicesShutdown=true;


			// The label is built by concatenating Strings.Name with a colon. In C#, concatenating
			// a null string gives the same result as concatenating an empty one, so a missing
			// resource would leave just ":".
			ShippingNameLabelText = Strings.Name + ":";

			sNewQuoteAssembly="";
			sNewQuoteClass="";

			sUserManagement="";

			backendType = ManufacturerMeasurementTypes.Imperial;

			//  m_eAvailableMeasurementTypes should be a -1 since the constructor will expect that  
			m_eAvailableMeasurementTypes = AvailableMeasurementTypes.All;
			iDefaultTabToDisplay=2;
			AllowMultipleSessions=false;

			bDisableResaveOrderedQuote=false;
			bSortQuotesByName=false;

			m_bEnablePriceLocking=false;

			SkipAutoLoaderUpdate = false;

			m_ShowNewToolbarFindQuoteButton=false;
			m_RemoveClientSelectionFromNewQuoteForm=false;

			m_AllowCreateQuoteFromOpportunity=false;
			m_ShowContractingBookingButton=false;

			m_iFilterProjectTree = -1;
			m_ShowPendingFolderInProjectTree=false;
			m_HideRelatedItemsTab=false;

			m_AllowForecasting=false;
			m_DisableDefaultShippingOnOptions=false;

			m_UseWindowStoreFunctionality = false;
			m_UseBusinessSegmentFunctionality = false;
			m_UseCommissionSplitFunctionality = false;
			m_iCommissionSplitSalesReps = -1;

			m_PullContactShippingAddressByDefault = true;
			m_EnablePostalCodeValidation = false;
			m_bAlwaysValidatePostalCodes = false;

			m_ShowNewCommentsTab=false;

			m_EnableCrossLineItemValidation=false;
			m_LineItemValidationCheckOnQuoteSave=false;
			m_LineItemValidationCheckOnQuoteCertify=false;
			m_LineItemValidationCheckOnQuoteOrder=false;

			m_ShowPricingAtQuoteLevel=false;

			m_EnableManagedAccessories=false;
			m_PromptForCancelFeeIfPastLRD=false;

			m_ShowPKUpdatePricingChangesOnPO = false;

			//enable purchase order/MPG functionality
			m_EnablePOFunctionality = false;
			m_ShowWarrantyFieldOnPOGeneralTab = false;

			m_sConfirmOrderMessageBox = "";
			m_sConfirmOrderDirtyMessageBox = "";

			m_EnableLIPricingBreakdown = false;

			//for Terminal Services v2
			m_EnableLocalContactSearching = false;

			m_AllowContactEdit=true;
			m_ShowContactSelectionOnMainScreen = true;
			
			m_DeleteQuotesOffline = true;
			m_AllowImportExportOnQuotes = true;
			m_ShowUserManagementAddButton = true;
			m_ShowUserManagementDeleteButton = true;
			m_UserInfoShowCompanyTab = true;
			m_ShowJobInfoTab = true;
			m_ShowSoldToCommentsTab=true;
			m_ShowPricingTabOnPreferencesForm = true;
			m_ShowPricingTotalsOnLineItemsTab = true;
			m_DisableContactBillingEdit = false;
			m_bUseProjectOwnerShippingInfo = false;
			m_iCommentRoomFieldLength = 0;
			m_iLineItemStartNumber = 100;
			m_eUserInfoDefaultTab = UserInfoTabEnum.General;
			m_eUserInfoGeneralTabShowInformation = ControlStateEnum.Hidden;
			m_eUserInfoShowDefaultClient = ControlStateEnum.ShownByAdmin;
			m_eUserInfoShowDefaultWindowStore = ControlStateEnum.ShownByAdmin;
			m_eUserInfoShowDefaultBusinessSegment = ControlStateEnum.ShownByAdmin;
			m_eShowQuoteProjectFieldsInTab = QuoteControlTabEnum.SoldTo;
			m_eShowCompanyFieldInQuoteSoldToTab = ControlStateEnum.Hidden;
			m_eSoldToTabShowName = ControlStateEnum.Hidden;
			m_eSoldToTabShowPhone = ControlStateEnum.Hidden;
			m_eSoldToTabShowFax = ControlStateEnum.Hidden;
			m_eSoldToTabShowContactInfo = ControlStateEnum.Hidden;
			m_eSoldToTabShowIntegrationID = ControlStateEnum.Hidden;
			m_eShowPOStatusOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eShowContractDateOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eShowBookDateOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_ShowFreightTaxFieldOnBillingTab = true;
			m_ShowLaborTaxFieldOnBillingTab = true;
			m_PaymentsTakenInSystem = false;
			m_iAvailablePaymentTypes = 0;
			m_UseProductGroupDates = false;
			m_EnforceLineItemDates = false;
			m_DepositsTakenInSystem = false;
			m_eShowNumberOfRevisionsFieldOnQuoteStatusTab = ControlStateEnum.ShownReadOnly;
			m_eShowLaborAmountOnBillingTab = ControlStateEnum.Hidden;
			m_eShowLaborPercentOnBillingTab = ControlStateEnum.Hidden;
			m_eShowFreightAmountOnBillingTab = ControlStateEnum.Hidden;
			m_eShowFreightPercentOnBillingTab = ControlStateEnum.Hidden;
			// The icon object starts as null, while the icon name and icon path near the top start
			// as empty strings. Code reading m_oApplicationIcon must therefore allow for null.
			m_oApplicationIcon = null;
			m_ShowIntegrationIDOnSearchForm=true;
			m_bSoldToTabShowOldPhoneForServerContacts=false;
			m_bSoldToTabShowOldNameForServerContacts = false;
			m_bShowIntegrationID2OnSearchForm=false;
			m_bQuoteIntegrationIDSearchName="Quote Integration ID";
			m_bQuoteIntegrationID2SearchName="Quote Integration ID2";
			m_bShowCustomQuoteStatusTab=false;
			m_bCustomQuoteStatusName="Quote Status";
			m_bShowQuoteStatusTab=true;
			m_sReturnAuthorizationReport = "";
			m_AlertUsersOfLineItemsInProduction=false;
			m_KeepQtyOnDragDropLICopy = false;			
			m_PricingGlobalChangesFormDefaultsToDealerTab=false;
			m_sSoldToTabPONumberLabelName = "PO Number:";

			m_AutomaticallyShowConfiguratorSelectOnEmptyQuote=false;
			m_sExternalAdminExecutable="";
			// The ampersand in "&Admin..." marks A as the access key in Windows Forms menu text,
			// as with the select-button captions above.
			m_sExternalAdminMenuCaption = "&Admin...";
			m_eShowTaxAmountFieldOnBillingTab = ControlStateEnum.Hidden;
			m_RoundPricesBeforeStoring = false;
			m_iPercentRoundingPrecision = -1;
			m_iGrossMarginRoundingPrecision = 2;
			m_eShowDiscountsFieldOnBillingTab = ControlStateEnum.Hidden;
			m_eShowTaxExemptNumberOnPaymentsControl = ControlStateEnum.Hidden;
			m_eShowTaxExemptNumberOnBillingTab = ControlStateEnum.ShownByAdmin;
			m_eShowAuthorizationNumberOnPaymentsControl = ControlStateEnum.Hidden;
			m_eShowAuthorizationNumberOnBillingTab = ControlStateEnum.ShownByAdmin;
			m_eShowAccountNumberOnPaymentsControl = ControlStateEnum.Hidden;
			m_eShowAccountNumberOnBillingTab = ControlStateEnum.ShownByAdmin;
			m_sIntegrationFlagLabelOnQuoteStatusTab = "Integration flag:";
			m_eShowCertificationFieldOnQuoteStatusTab = ControlStateEnum.Hidden;
			m_eShowAcknowledgementFieldOnQuoteStatusTab = ControlStateEnum.Hidden;
			m_eShowLRDOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eShowNumberOfChangeOrdersOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eShowIntegrationFlagOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eContactSearchShowBillingName = ControlStateEnum.Hidden;
			m_eContactSearchShowBillingCity = ControlStateEnum.Hidden;
			m_eContactSearchShowBillingZip = ControlStateEnum.Hidden;
			m_eContactSearchShowBillingState = ControlStateEnum.Hidden;
			m_eContactSearchShowBillingCounty = ControlStateEnum.Hidden;
			m_eContactSearchShowBillingCountry = ControlStateEnum.Hidden;
			m_eContactSearchShowBillingAddress = ControlStateEnum.Hidden;
			m_iReportExportOptions = 0;
			m_sContractingButtonName = "Contract";
			m_sBookingButtonName = "Book";
			m_sExternalReportButtonName = "";
			m_sExternalReportURL = "";
			m_sOrderButtonCaption = "Order";
			m_sPrintButtonCaption = Strings.PrintEmail;
			m_sSoldToTabCustomControlAssembly = "";
			m_sSoldToTabCustomControlClass = "";
			m_sCustomerSearchAssembly = "";
			m_sCustomerSearchClass = "";
			m_sSystemNameShipping = "Shipping";
			m_QuoteNoteConfigs = new QuoteNoteConfigList(6);
			CommentRoomFieldTitle = "Comment/Room";
			QuoteStatusTabName = "Quote Status";
			RequiredDataTabName = "Required Data";
			SoldToTabName = "Sold To";
			NotesDisplayName = "Notes";
			LineItemsTabName = "Line Items";
			VendorQuotesTabName = "Vendor Quotes";
			QuoteWorkflowTabName = "Quote Workflow";
			CustomItemsTabName = "Custom Items";
			PurchaseOrdersTabName = "Purchase Orders";
			RelatedItemsTabName = "Related Items";
			HistoryTabName = "History";
			DiscountsTabName = "Discounts";
			FaxTabName = "Fax";
			BillingTabName = "Billing";
			ProjectTabName = "Project";
			m_sSystemNameContactIntegrationID = "Integration ID";
			m_sSystemNameReportSelection = "Select Quote Form";
			m_sSystemNameClientSingular = "Client";
			m_sSystemNameClientPlural = "Clients";
			m_sSystemNameContactSingular = "Contact";
			m_sSystemNameProjectOwnerSingular = "Project Owner";
			m_sSystemNameProjectOwnerPlural = "Project Owners";
			m_sSystemNameContactPlural = "Contacts";
			m_sSystemNameManufacturerPriceSingular="Manufacturer";
			m_sSystemNameDealerPriceSingular="Dealer";
			m_sSystemNameCustomerPriceSingular="Customer";
			m_sSystemNameManufacturerPriceAbbreviation="Mfr.";
			m_sSystemNameDealerPriceAbbreviation="Dlr.";
			m_sSystemNameCustomerPriceAbbreviation="Cust.";
			// Each ?? operator keeps the resource text when Strings returns a non-null value and
			// falls back to the literal only when it returns null. An empty resource string is
			// kept as empty, not replaced. For example, a null SystemNameSKUDefault gives "SKU".
			SystemNameSKU=Strings.SystemNameSKUDefault ?? "SKU";
			SystemNameStockUnit=Strings.SystemNameStockUnitDefault ?? "Stock Unit";
			StockUnitSearchMessage=Strings.StockUnitSearchMessage ?? string.Empty;
			SystemNameSKUPlural=Strings.SystemNameSKUDefaultPlural ?? "SKUs";
			SystemNameStockUnitPlural=Strings.SystemNameStockUnitDefaultPlural ?? "Stock Units";
			m_bShowChildLinesOnReports = false;
			m_sPriceModButtonName = "";
			m_bAllowUpdatePKAfterBooking=true;
			m_sSystemNameStateName = "";
			m_sSystemNameZipName = "";
			m_bEnableLineItemZeroQtyOnReports=false;
			m_bShowAttributesDisplayButton = false;
			m_bAllowQuoteAttachments = false;
			m_bDealerSystem = false;
			m_sWFQTabLabel = "Workflow Queue";
			m_sStartWFButtonLabel = "Start Workflow";
			m_bRequireWorkflowSecurity = false;
			m_bEnableWFQ = false;
			m_iGPCPricingFilter = 1;
			m_sAttributesDisplayButtonName = "Attribute Display";
			m_lSoldToTabExtraFields = new List<ExtraField>();
			m_eShowProjectOwnerFieldInQuoteSoldToTab = ControlStateEnum.ShownByAdmin;
			// The programming point default names an assembly, a namespace-qualified class and a
			// folder. The folder is GeneralConstants.DEBUGProjectsDirectory followed by a relative
			// part, joined by plain string concatenation. No separator is inserted between the two
			// parts, and the result ends with a backslash.
			m_sProgrammingPointAssembly = "ProgrammingPoints";
			m_sProgrammingPointClass = "WeltaRia.ProgrammingPoints.ProgrammingPoints";
			m_sProgrammingPointAssemblyPath = GeneralConstants.DEBUGProjectsDirectory + "ZALDETIA\\asikernel\\ProgrammingPoints\\bin\\";
			WPFCustomLineItemControlAssembly = string.Empty;
			WPFCustomLineItemControlClass = string.Empty;

			UserIntegrationIDReadOnly = true;
			ValidateGroupIntegrationIDForDuplicates = false;
			GroupIntegrationIDReadOnly = true;
			ShowLineItemLongDescriptionAsToolTip = false;
			m_sCreateQuoteFromOpportunityButtonCaption = "Load Opportunity";
			// The create-from-opportunity form gets the same three-part default, built the same
			// way: an assembly, a namespace-qualified class, and a folder made by concatenating
			// onto GeneralConstants.DEBUGProjectsDirectory.
			m_sCreateQuoteFromOpportunityAssembly = "BaseOpportunitySearch";
			m_sCreateQuoteFromOpportunityClass = "WeltaRia.BaseOpportunitySearch.FormBaseOpportunitySearch";
			m_sCreateQuoteFromOpportunityAssemblyPath = GeneralConstants.DEBUGProjectsDirectory + "ZALDETIA\\asikernel\\BaseOpportunitySearch\\bin\\";
			m_sSelectReportTitle = "";
			m_sReportOptionsTitle = "";
			m_bAllowPdfExportForReports=true;
			m_bAllowRtfExportForReports=true;
			m_bAllowTextExportForReports=true;
			m_bAllowTiffExportForReports=true;
			m_bEnableLineItemNotes = false;
			m_sSpecialOrderAssembly = "";
			m_sSpecialOrderClass = "";
			m_sSpecialOrderReadOnlyClass = "";
			m_sSpecialOrderListClass = "";
			m_iWarrantyTimeFrame = -1;
			EnableLineItemCancelButton = false;
			EnableLineItemZeroQtyCancel = false;
			AllowCancel = false;
			m_bEnableLineItemInfo = false;
			m_bPKConversionWarningsAreErrors = false;
			m_iActiveSalesRepCode = 0;
			m_sExtraWarrantyReorderInstructions = "";
			m_bChildQuotesInContractOrPendingFolders = false;
			m_sNameForExternalDelete = "Delete";
			m_bDoNotAllowInternalDelete = false;
			m_bDoNotInferOrderedFromDeleted=false;
			m_sEditCustomersOfflineWarning="";
			m_sCustomStoredProcedureToExecuteOnSQLSave="";
			m_bDownloadQuotesInTabs=true;
			m_bAutoDeleteQuoteOnExit = true;
			m_bHideAccessoryAttributes = false;
			m_bHideParentAttributes = false;
			m_bReadMessagesInBatches=true;
			m_sStartPageForCustomProgrammingPoint="";
			m_bAutoLoadFromQuoteSearch=false;
			// The five user custom field lengths each default to 50, and their names and read-only
			// flags are reset in the matching block further down. Each slot has its own field, so
			// changing one leaves the other four unchanged.
			m_iUserCustomFieldLength1=50;
			m_iUserCustomFieldLength2=50;
			m_iUserCustomFieldLength3=50;
			m_iUserCustomFieldLength4=50;
			m_iUserCustomFieldLength5=50;
			m_bDisableDepositPaymentTermsAndTaxCodeAfterBooking = false;
			m_bDisableQuoteDescriptionAndProjectNameAfterBooking = false;
			m_bAllowOrderWithDeniedLines=false;
			m_bPasswordExpirationDisallowsLocalLogon=false;
			OrderIntegrationExportCaption="Export";
			m_bAlwaysShowCustomerTabOnDiscounts = false;
			m_bDisplayWarningsOnPKUpdate = false;
			m_sTerminalServerMissingPKInstruction = "This line item is missing the PK version it was configured with and cannot be edited.  If you need help updating the PK on this line item please contact your administrator.";
			m_bUseOldWebBrowserTab=false;
			m_bOnlyUseProjectsFromQuotes = false;
			m_bUseDynamicSpecialOrderStatus=false;
			m_CanAssignSameGroupSecurityLevel=true;

			m_sUserCustomFieldName1="";
			m_UserCustomFieldReadOnly1 = false;
			m_sUserCustomFieldName2="";
			m_UserCustomFieldReadOnly2 = false;
			m_sUserCustomFieldName3="";
			m_UserCustomFieldReadOnly3 = false;
			m_sUserCustomFieldName4="";
			m_UserCustomFieldReadOnly4 = false;
			m_sUserCustomFieldName5="";
			m_UserCustomFieldReadOnly5 = false;

			m_ShowWarningMessageForRushOrders = false;
			m_UpdatePricingForRushOrders = false;
			m_sWarningMessageForRushOrders = "";
			m_sEngineeringButtonCaption = "";
			m_bSpecialOrderQuotes = false;
			m_bKeepJobInfoAndCommentForNewContact=false;
			m_bPKSetsSpecialOrderPrice = false;
			m_bOnlyDisplayCustomerPriceOnLIControl = false;
			m_bDisableHidePricingButtonOnLIControl = false;
			m_SpecialOrderAllowMultipleChange=false;
			m_AllowCredits=false;
			AllowDragDropMultipleLineItems = true;
			m_SpecialOrderAllowCustomItemsBySetup = false;
			m_SpecialOrderDynamicDirectStatusEntry = false;
			m_sDefaultQuoteName = "Unassigned";
			m_sDefaultProjectName = "Unassigned";
			m_sSystemNameQuoteName = "";
			m_sSystemNameProjectName = "";
			NewQuoteUseNoLoadingForInternal=false;
			bHideValueAddedLineIcon=true;
			bHideAssemblyTypeIcon = false;
			GlobalSeriesChangeShowAdditionalInfo = false;
			m_bSeriesChangeUsePreferences = false;
			m_stUnansweredGlobalStopType = StopTypeEnum.None;
			m_bGlobalChangesSearchAndReplace = true;
			GlobalChangesProductSearchMenuText=null;
			m_bDisableReorderPriceNotification = false;
			ShowNewReturnButton = false;
			OnlyAllowReturnsWhenInvoiced = true;
			ShowAddRemoveForReturns = true;
			NewReturnButtonText = "New Return";
			ShowReturnsInQuoteView = false;
			AllowReturnsOnServiceOrders = false;
			m_bContactForJobShow = false;
			m_sContactForJobName = "";
			m_sContactForJobMessage = "";
			m_iContactForJobNoteTypeValidationID = 0;
			m_bUseAlternativeItemID = false;
			m_bAlwaysKeepOverriddenCustomerPrices = false;
			m_bDefaultKeepCustomerPricesOption = false;
			m_bShowUserManagementSalesRepsTab = false;
			m_sUserManagementSalesRepsTabName = "";
			// Three nested configuration objects are created anew, so each call yields objects in
			// their constructor-default state, unaffected by anything set on earlier ones.
			TouchTimeConfiguration = new TouchTimeConfiguration();
            ResourceSchedulingConfiguration = new ResourceSchedulingConfiguration();
			ClientSearchConfiguration = new ClientSearchConfiguration();
			m_bClientsCanHaveSubAccounts = false;
			m_bHtmlTitleBar = false;
			m_ShowUpdateAllLineItemsButton=false;
			m_sPrintButtonWarning = string.Empty;
			m_bHideChangePasswordOption = false;
			m_bEnableSharedContacts = false;
			m_bolLoadUsersForQuoteSearch = true;
			m_bolLoadClientsForQuoteSearch = true;
			m_sSpecialOrderApprovalLabelText= string.Empty;
			m_bSpecialOrderShowQuoteListView = false;
			m_sSpecialOrderCustomComboBoxLabel = string.Empty;
			m_sSpecialOrderCustomComboBoxOptions = string.Empty;
			m_bSpecialOrderShowPriceMods = false;
			m_sContractAdjustmentsText = "Contract Adj";
			m_bContractAdjustmentsEnabled = false;
			m_bInstallationLinesEnabled = false;
			m_bAllowLineItemSearch=false;
			m_bEditServiceLinesWithOriginalPK=false;
			m_bLockupServiceAllowed = false;
			m_bWarrantyServiceAllowed = false;
			m_bServiceOrderEnabled = false;
			m_bApplyDealerTaxToServiceOrderLines = false;
			ServiceOrderAllowExternalUsers = false;
			ServiceOrderCanSwitchDealerServiceLineToManufacturerServiceLine = true;

			m_bReleaseScreensSeparatelyEnabled = false;
			m_bProductionPaperworkIncludedInReports = false;
			ProductionPaperworkRemoteServerIP = string.Empty;
			ProductionPaperworkRemoteServerPort = string.Empty;
			ProductionPaperworkRemoteServerName = string.Empty;

			m_UseAttributesPKFiltering = true;
			m_ShowNonVisibleAnswersInAttributeDisplay = true;
			m_sOrderPricingUpdateMessage = string.Empty;
			m_bRemakesEnabled=false;

			m_iImportQueueInterval = 1;
			m_iImportQueueTimeout = 300;

			m_sSystemNameDealerMisc=string.Empty;
			m_bDisableDealerShippingChargeEdit=false;
			m_bDisableDealerHandlingChargeEdit=false;
			m_bDisableDealerMiscChargeEdit=false;
			m_bSelectBrandsOnNewLine = false;
			m_eBrandFilter = ZALDETIA.CommonLibrary.Brands.BrandFilterType.None;
			m_bUseClientPreferences = false;
			m_bHideUserPreferences = false;

			m_bUseTouchQuoteForWindowsApplication=false;
			m_bUseTouchQuoteAssessmentsInCenterpoint=false;
			m_bTouchQuoteUsesRealCatalogs=false;
			TemplateOptionCreationShowLineItemMaster=false;
			m_bTouchQuoteAssessmentsAreReadOnlyOnceConfigured=false;
			m_bHideTouchQuoteBuildButton=false;
			// The signature size defaults to 350 by 120. Width and height are separate fields and
			// can be changed independently.
			m_iTouchQuoteSignatureWidth=350;
			m_iTouchQuoteSignatureHeight=120;
			m_sTouchQuoteLineItemsTabButtonImage=null;
			m_sTouchQuoteLineItemsTabButtonText=null;

			AllowQuoteDiscounts = false;

			EnablePriceTotalsTrace = false;
			m_sSeparateShipDateToolbarButtonLabel = string.Empty;
			m_sManagedAccessoriesFormAssembly=string.Empty;
			m_sManagedAccessoriesFormClass=string.Empty;

			m_bStoreQuoteContactInformation = false;
			m_bForceUpdatePKForNonPPConfigurator = false;
			m_bForceUpdatePKUponLIModification = false;
			m_bUpdateQuotePricesFromManagedAccessoriesPurchaseView = true;

			RemoveCanceledAndDeletedLinesForCreateAlternate = false;
			RemoveCanceledAndDeletedLinesFromSystem = false;
			CanDeleteLinesAfterOrdering = false;
			m_bAdvancedSearchCreationDateOnlyShowDatePart = false;
			m_bAllowSpecialOrderUnitModifyBeforeAssignToEngineer = false;
			// m_iUploadQuoteThreadTime is 30000, the same figure given to ActiveReportsTimeout
			// further down. The two are set separately, so neither follows the other.
			m_iUploadQuoteThreadTime = 30000;
			ShowProjectFieldInQuoteSoldToTab = true;
			ForceUseOfQuoteContactName = false;
			QuotePONumberSearchName = "PO Number";
			DisplayProjectNameOnTitleBar = true;
			m_sOrderHoldQueueName = "Order Hold Queue";
			// The order hold filter default is the text "2", a string rather than a number, so any
			// code that uses it as a number has to parse it first.
			m_sOrderHoldFilterTypes = "2";
			m_bUseTerritoryOnOrderHoldQueue = false;
			m_sManufacturingSummaryWebsiteLink = string.Empty;
			m_bUseDealerClientType=false;

			// Every quote verification switch in this block starts false, but
			// m_bRequireQuoteVerificationForExternalUsers, set just below, starts true while
			// m_bEnableQuoteVerificationQueue stays false.
			m_bEnableQuoteVerificationQueue=false;
			m_bRequireQuoteVerificationForAllClients=false;
			m_bRequireQuoteVerificationForInternalUsers=false;
			m_bRequireQuoteVerificationForQuoteCertify=false;
			m_bRequireQuoteVerificationForQuoteEngineer=false;
			m_bRequireQuoteVerificationForQuoteOrder=false;
			m_bNotifyUserOnVerificationHoldCompletion=false;
			m_bSendReportOnVerificationHoldCompletion=false;
			m_bQuoteVerificationDisplayUserLastNameFirst=false;
			m_bQuoteVerificationFiltersEnabled = false;
			m_sQuoteVerificationHoldCompletionReport = string.Empty;
			m_bAllowVerificationCreationByInternalUsersForExternalQuotes=false;
			NumberofLinesSelectedLabelText = "Number of lines selected:";
			ExtendedQuantitySelectedLinesLabelText = "Quantity:";

			m_bRequireQuoteVerificationForExternalUsers=true;

			m_bEnableTaxExemptForDropShip = false;
			m_bForceSearchOnClientManagementForm = false;
			m_bForceSearchOnUserManagementForm = false;
			m_bAllowOverrideForQuoteExpirationDateDuringOrdering = false;
			m_iQuoteExpirationDaysInFutureForOrder = 360;

			m_bDisplayCustomUpcharge = false;
			m_sCustomUpchargeText = "Custom Upcharge:";
			m_bAllowPricingTypeOverrideOnPricingGlobalChangesForm = false;
			m_bShowPricingTypePreferences = false;
			m_sQuoteClientMarkupSetupChargeName = "Client Markup";
			m_sDeliveryChargeName = "Delivery Charge";
			m_sPKCustomSetupChargeName = string.Empty;
			m_bUsePKCustomSetupCharge = false;
			m_bUseQuoteClientMarkupSetupCharge = false;
			m_bQuoteClientMarkupSetupChargeZeroCustomerPrice = false;
			NewQuoteTitle= "New Quote";
			// The pattern is a one-character class that matches a space or any character from '!'
			// to '}' in code order. That range covers letters, digits and most ASCII punctuation
			// but excludes '~', control characters and non-ASCII letters. For example, 'a' and '|'
			// match, but 'é' does not. The pattern has no anchors, so it tests single characters.
			m_sAllowedCharactersRegEx = @"[!-} ]";
			// The three-argument Color.FromArgb overload takes red, green and blue and makes the
			// color fully opaque. Here that is red 225 with green and blue at 255, a pale cyan.
			m_AlternateRowColor = Color.FromArgb(225, 255, 255);
			m_sUpdateQuotePriceText = "Update Price";
			m_sProjectInfoText = Strings.ProjectInfo;
			m_bEnablePastEffectiveQuoteDate = false;
			
			m_VerificationLineColor=Color.IndianRed;

			m_bStorePONumberOnSave=false;

			m_bEnableLockOutServiceFlag = false;

			LockOutServiceValues = new LockOutServiceValues();

			m_bResetPricingTypeOnQuoteCopy = false;

			AllowDataCaching = false;
			DisplayProjectNameOnQuoteTab = true;
			DisplayQuoteNumberOnQuoteTab = true;

			DashboardVirtualPath = string.Empty;
			m_bAllowLIMDrawingImportForSpecialOrder = false;
			m_sSpecialOrderLIMDrawingButtonName = "LIM Draw";
			// A one-element array whose single entry starts false, as every new bool array entry
			// does.
			m_FieldsDefaultingToOtherFieldsFoundArray = new bool[1];
			// #QuoteNumber# is a literal token in the message and is not filled in here.
			m_sCreateEngineeringQuoteSavedMessage = "Quote #QuoteNumber# has been queued for saving. It should be processed in a few minutes under normal conditions.";
			m_bUseAutomatedClientIntegrationID = false;
			ClientsExtraDataFields = new List<ClientExtraData>();
			m_sClientExtraFieldsButtonLabel = "Extra Fields";
			m_bRunInRetailMode = false;
			m_bHideQuoteStatusTab = false;
			m_bHideRequiredDataTab = false;
			m_bHideStartPageTabForOpenQuote = false;
			m_bHideSoldToBillingTab = false;
			m_sShippingLotName = "Lot:";
			m_eShowPONumberFieldInQuoteSoldToTab = ControlStateEnum.Hidden;
			VendorPKUsesVendorClients = true;
			DistributorNameForClientExport = null;

			HideStartPageTab = false;
			PreloadQuoteControls = true;
			m_bAllowAutoLogin = false;
			m_bForcePKUpdateWhenOpeningQuotes = false;
			m_iMaximumLineItemMastersPerQuote = -1;

			m_bCaptureCreditCardForCashDeposits = false;
			m_bAutoLoadReports = false;
			m_sReportingExternalAppLaunchPath1 = "";
			m_sReportingExternalAppLaunchButtonCaption1 = "";
			m_sReportingExternalAppLaunch1Parameter1 = "";
			m_sReportingExternalAppLaunch1Parameter2 = "";
			m_ConfirmationProcess = false;
			m_iPostalCodeMax = 10;
			m_bAllowReverseContactCreation = true;

			m_bShowSurTaxCharges = false;
			m_bShowSurTaxLineItemCharges = false;
			m_bShipDateReadOnly = false;
			ResultFieldOrder = new List<int>();
			SearchFieldOrder = new List<int>();

			// The quote tab name length limit defaults to 41 characters, while
			// m_iQuoteNameMaxLength and m_iProjectNameMaxLength below start at 0.
			m_iMaxQuoteTabNameLength = 41;
			
			DefaultFaxToNumberOption = EmailAddressOptions.Contact;

			m_bDisableClientsEmailFaxFrom = false;
			m_eDefaultClientsEmailFaxTo = EmailAddressOptions.Contact;

			m_iQuoteOpenLimit = 2;

			m_iTerminalQuoteOpenLimit = 2;
			m_bDisplayDiscountForNonTwoStepUser = false;
			m_bDisplayBackorderQuantityInTracking = false;

			m_bShowSupportHelpMenuItem = false;
			EmailAddressToOptions = EmailAddressOptionsFlags.All;
			// Fax targets combine None and Contact with a bitwise OR, while email targets get All.
			// If None is zero, as flag enumerations usually define it, the fax default equals
			// Contact on its own.
			FaxNumberToOptions = EmailAddressOptionsFlags.None | EmailAddressOptionsFlags.Contact;
			

			m_oCustomXML = null;

			m_iQuoteNameMaxLength = 0;
			m_iProjectNameMaxLength = 0;

			m_bUseQuoteClientMarkupSetupCharge = false;
			m_sAllowedCharactersRegEx = "[!-} ]";

			// Both configurator quantity maps start as empty int-to-int dictionaries. A lookup by
			// key on an empty dictionary finds nothing, so TryGetValue or ContainsKey is needed
			// before reading an entry.
			m_oConfiguratorQtyLimits = new Dictionary<int, int>();
			m_oConfiguratorQtyWarnings = new Dictionary<int, int>();

			m_bAllowEngineeringQuoteEdits = false;

			m_bUseDealerCallBack = false;
			m_iDealerCallBackQuestionFrequency = 7;
			m_sDealerCallBackQuestion = "Would you like to submit a request for this vendor to use the FENMERO system?";
			m_bWorkflowUseClients = false;
			m_bWorkflowUseOrderTypes = false;
            m_bWorkflowUseBusinessSegments = false;
			
			m_bUseLineLevelInstallation = false;
			m_bQuoteLevelInstallationUseYesNo = false;
			LineLevelInstallChargeMethod = InstallationChargeMethod.FlatRate;
			DisableInstallChargeRanges = false;

			m_bShowKeepPricesFormOnClientChange = false;
			m_bShowOnlyReasonCodesReturns = false;
			m_bShowCitySearch=false;

			m_iAutoSaveOnPrintQuote = 0;
			// Both license flags default to true, in contrast to most feature switches in this
			// method, which default to false.
			m_bWFQLicensed = true;
			m_bSIRLicensed = true;
			LineItemControlView = LineItemControlViews.Full;
			ImageToolTipSizeForLineItemControl = 300;
			ShowChildLineItemsOnLineItemControl = true;
			FullAlternateForm = true;
			ShowAlternateQuotesAsChildren = true;
			AlternateQuoteFormCheckAllButtonCaption = "Check All";
			AlternateQuoteFormUnCheckAllButtonCaption = "UnCheck All";
			IntegrateUpdateLineItemsIntoAlternateOptionChanges = true;
			
			ResetDateRequestedOnCopyOrAlternate = false;
			ResetShipDateOnCopyOrAlternate = true;
			CopyDepositsOnQuoteCopy = false;
			CopyDepositsOnCreateAlternate = false;

			RetainOriginalShipDateOnAlternate = false;
			m_bServiceShowProductCode = false;
			m_bPreventEngineeringOfFinishedQuotes = false;
			m_bEnableContractQuoting = false;
			m_bGroupInternalTreeByProjects = false;
			m_bForceQuoteSynchronizationOnLogin = false;
			m_bEncryptReportingXMLFile = true;
			m_bEnableCustomProcessWF = false;
			m_bCreditCardScannerEnabled = false;
			m_sCashDepositsDisplayNameSingular = "Cash Deposit";
			m_sCashDepositsDisplayNamePlural = "Cash Deposits";
			m_bProcessCashDepositsAsPayments = false;
			m_bQuickBooksMerchantServicesIntegration = false;
			m_bDisplayClientCreditBalance = false;
			m_bUseCreditCardVerificationNumber = false;
			m_bUseCreditCardNameOnCard = false;
			m_bUseClientPOValidation = false;
			m_bEnableRetentionAndHeldItems = false;
			m_bShowAssociatedUserForSalesRep = true;
			m_bShowDefaultSalesRepForClient = true;
			m_bResourceScheduleModule = false;
			// int.MaxValue is the largest possible string length, so a length test against this
			// limit always passes until a smaller value is set.
			ResourceSchedulingDescriptionToolTipLength = int.MaxValue;
			AutoLoginFile = string.Empty;
			AutoLoginPassword = string.Empty;
			CRMHandoffIntegration = false;
			m_bShowLocalLogin = false;

			m_bAllowChangeExpiredPassword = false;
			m_iPasswordExpirationDaysInternal = COMMAND_TIME_OUT;
			m_iPasswordExpirationDaysExternal = COMMAND_TIME_OUT;

			m_iQuoteServerSaveCountdown = 5;
			
			AllowNewQuoteWizard = false;

			m_bAllowSKUFileLookup = false;
			// The SKU folder starts from the file location of the assembly that defines
			// clsApplicationConfiguration. The splash path below uses
			// Assembly.GetExecutingAssembly instead, and since this method runs inside that same
			// class, both calls name the same assembly.
			m_sSKUFilesLocation = typeof(ApplicationConfiguration.clsApplicationConfiguration).Assembly.Location;
			// The file name is stripped to leave its folder, as in "C:\App\bin\x.dll" becoming
			// "C:\App\bin".
			m_sSKUFilesLocation = System.IO.Path.GetDirectoryName(m_sSKUFilesLocation);

			DisplaySpecialReportButtons = false;
			SpecialOrderContractSavePath = string.Empty;
			SpecialOrderContractExecutable = string.Empty;
			EmailIntegrationPrinterName = string.Empty;
			EmailIntegrationExecutable = string.Empty;

			ShowTeamMemberField = false;

			m_sBusinessSegmentText="Business segment";
			m_sOrderTypeText="Order type";
			m_bShowContactsGeneralTab = false;
			// The phone pattern requires exactly three digits, a hyphen, three digits, a hyphen
			// and four digits, with nothing before or after. For example, "123-456-7890" matches,
			// while "1234567890" and "(123) 456-7890" do not. In .NET, \d also accepts non-ASCII
			// Unicode digits, and $ also matches just before a final newline.
			m_sJobDropShipPhoneNumberRegEx = @"^\d{3}-\d{3}-\d{4}$";
			// The state pattern accepts exactly one two-letter code from the listed alternatives.
			// For example, "TX" matches through T[NX] and "CA" through C[AOT], while "TZ" fails.
			// The (?-i:...) group turns off case-insensitive matching inside it, so lowercase "ca"
			// fails even when the regex runs with IgnoreCase.
			m_sJobDropShipStateRegEx = @"^(?-i:A[LKSZRAEP]|C[AOT]|D[EC]|F[LM]|G[AU]|HI|I[ADLN]|K[SY]|LA|M[ADEHINOPST]|N[CDEHJMVY]|O[HKR]|P[ARW]|RI|S[CD]|T[NX]|UT|V[AIT]|W[AIVY])$";
			m_sNonInvoiceableInstallChargeName = "Non-Invoiceable";
			m_bInstallChargesNonInvoiceableColumnReadOnly = false;
			SQLCELockTimeout = 10000;
			CultureSelectionOptions=new List<string>();
			EmailIntegrationPCLFile = @"C:\PCL2PDF\EstReport.txt";
			ServiceOrderButtonCaption = Strings.ServiceOrder;
			InstallationChargeLabel = Strings.Installation;
			HidePreferencesCustomerListPriceCodes = false;
			DeleteExternalQuotesOnThread = false;
			DeleteExternalQuotesOnThreadDays = 1;
			DeleteExternalQuotesOnThreadWithErrors = false;
			UpdateShipDatesOnAppointmentConfirm = false;
			// The dealer list price multiplier defaults to 1, and
			// ShipDateRestrictionMinShipDateFromTodayDays and
			// ShipDateRestrictionMaxShipDateFromTodayDays below default to 0 and 365, with all
			// ship date restriction switches starting false.
			DealerListPriceMultiplier = 1;
			AddClientIDToClientNameInSearch = true;
			PrependClientIDToClientNameInSearch = false;
			UseShipDateRestrictions = false;
			ShipDateRestrictionOnLeadTimes = false;
			ShipDateRestrictionOnExclusionDates = false;
			ShipDateRestrictionOnClientShippingCalendar = false;
			ShipDateRestrictionMinShipDateFromTodayDays = 0;
			ShipDateRestrictionMaxShipDateFromTodayDays = 365;
			IncludeIncompletePaymentsInTotals = true;
			GenerateLeadTimeForNonApprovedCustomlines = true;
			LoadSalesRepsForQuoteSearch = false;
			NewQuoteFromQuoteDisplay = string.Empty;
			SOCIntegrationSkipHiddenQuestions = new List<int>();
			DefaultApplicationLoadingImage = true;

			SendResetPasswordEmailThroughFaxQueue = false;

			MinimumPKVersionIsLatestPK = false;

			CertifiedQuotesCanAutoUpdatePK = false;

			TQQuoteViewInCenterPoint = false;

			DSNParadigmPlusUserData=string.Empty;

			CustomerIntegrationSendAdditionalDescription = false;

			CustomerIntegrationDefaultUnorderedQuoteName = "Unordered Design";

			ResourceScheduleCommandTimeout = COMMAND_TIME_OUT; 

			CMTApplicationName = Strings.CatalogManagementTool;

			AlwaysLoginLocally = false;
			SuppressAutoLoginFailureMessage = false;

			ExternalUserAlwaysSaveQuotesLocalOnly = false;
			AlwaysUploadQuotesToServerOnLogoff = false;

			DisallowCustomerMarkupForManualLines = false;
			m_oLockShippingBranchByBrandWhenExistLineItems = new List<string>();
			m_oDisplayJobSiteDeliveryByBrandWhenExistLineItems = new List<string>();
			ShowOnlySKUPrice = false;
			SKUPriceColumnName = string.Empty;

			ShowPromotionalCustomerPricing = false;

			CustomLineAllowInstallableFlag = false;
			CustomLineInstallableFlagName = "Installable";

			CustomLineAllowLaborCharge = false;

			AutoCreateSingleLineStockUnits = false;

			DefaultTrainingEmail = "support@vendor-training.example";

			TrainingModuleName = "Product Training";

			LineItemNotesFieldForReleaseScreensShippingInstructions = 1;

			UseCombinedQuoteAndCustomerSearch = false;
			m_AutoUpdateInstalltionLineTaxes = false;

			CreateUserInfoFile = true;

			ContactShippingStateAreaSizeLimit = 50;

			ContactShippingNameTooltip = string.Empty;
			ContactShippingFirstNameTooltip = string.Empty;
			ContactShippingLastNameTooltip = string.Empty;
			ContactShippingAddress1Tooltip = string.Empty;
			ContactShippingAddress2Tooltip = string.Empty;
			ContactShippingLotTooltip = string.Empty;
			ContactShippingZipTooltip = string.Empty;
			ContactShippingCityTooltip = string.Empty;
			ContactShippingCountyTooltip = string.Empty;
			ContactShippingStateTooltip = string.Empty;
			ContactShippingCountryTooltip = string.Empty;
			ContactShippingMobilePhoneTooltip = string.Empty;
			ContactShippingPhoneTooltip = string.Empty;
			ContactShippingFaxTooltip = string.Empty;
			ContactShippingCustomerInfoTooltip = string.Empty;
			ContactShippingIntegrationIDTooltip = string.Empty;
			ContactShippingEmailTooltip  = string.Empty;

			DuplicatePONumberIgnoresClientID = false;
			StartPageTabName = "";

			// ForceUserMeasurementType is a plain int that starts at -1, unlike backendType, which
			// holds an enum value of Imperial.
			ForceUserMeasurementType = -1;
			CheckVersionMessageCountdown = 0;

			OrderAckMessageCountdown = 5;
			PendingBookingMessageCountdown = 5;

			LeadTimeSkipNonApprovedCustomProcessLines = false;
			DisableGlobalSecurityChanges = false;
			ClientBillNameNotRequired = false;
			ConnectivityTestsVisible = true;
			ShowContactIntegrationIDOnQuoteSoldToTab = false;
			DisplayQuoteNameOnIsDirtyMessage = false;

			VendorExportHierarchyFTPURL = String.Empty;
			VendorExportHierarchyFTPUserName = String.Empty;
			VendorExportHierarchyFTPPassword = String.Empty;
			UseVendorExportHierarchicalCustomGroups=false;
			VendorExportHierarchyEmailFromAddresses=string.Empty;
			DisableConnectivityTestPrompt=false;
			ConnectivityTestCompanyEmail = "support@vendor.example";
			ConnectivityTestCompanyName = "Example Vendor";
			ConnectivityTestCompanyPhoneNumber = "1-555-010-0100";
			ConnectivityTestCompanyWebsite = "http://www.vendor.example";
			HidePKNotes=false;
			EnablePreloadMasterControl = true;

			// The default duplicate check list holds 17 names in table.column form. The first 10
			// are from Clients: name, integration ID, billing fields and email. The last 7 are
			// from ClientsShipAddresses: name, three address lines, phone, fax and email. The list
			// is built fresh on each call, so any additions made to an earlier list are lost.
			DuplicateClientCheckFields = new List<string>() {
				"Clients.ClientName", 
				"Clients.IntegrationID", 
				"Clients.BillTo", 
				"Clients.BillName", 
				"Clients.BillAddress1", 
				"Clients.BillAddress2", 
				"Clients.BillAddress3", 
				"Clients.BillPhone", 
				"Clients.BillFax", 
				"Clients.Email", 
				"ClientsShipAddresses.Name", 
				"ClientsShipAddresses.Address1", 
				"ClientsShipAddresses.Address2", 
				"ClientsShipAddresses.Address3", 
				"ClientsShipAddresses.Phone", 
				"ClientsShipAddresses.Fax", 
				"ClientsShipAddresses.Email" };
			NewQuoteRecordSorting = NewQuoteRecordSortingEnum.GoToTopOfPage;
			AlwaysShowTotalPrice = false;
			EnableScheduleOVButton = false;
			ScheduleOVButtonLabel = "Schedule OV";
			ScheduleInstallButtonLabel = "Schedule OV/Install";

			m_PKTestsIncludeSuccessfulTestsAffectsReport = false;
			m_PKTestsCSVExportErrorsAsDiscreteRows = false;
            m_PKTestsCSVExportIncludeErrorDetails = false;

			MaximumTestCasesAllowed = 1000;
			AllowCustomDimensionTestCaseCreation = true;

			FullVersionsOfPKInTheCache = -1;

			TwoStepStoresCustomerPricingInExtraFields = false;

			ContractorSecuritySetting = string.Empty;
			ShipOrderText = "Ship Order";

			ShipOrderOptionAllowed = false;
			ShowAggregateQuoteStatuses = false;

			ShowAssemblyDescription = false;
			CustomIntegrationFilePath = @"C:\";

			LineItemHardStopErrorMessage = Strings.LineItemHardStopErrorMessage;

			// The tooltip default is one string that uses both '|' and ',' as separators. It is
			// stored unsplit here.
			ProjectTreeToolTip = @"QuoteNumber|Quote Number,Status";

			m_EnablePKConformanceTesting = true;

            SynchronizeExternalUserDownloadedQuotes = false;
            SynchronizeExternalUserDownloadedQuotesIntervalMinutes =  60;

			DisablePrefinishedEdit=false;
            SaveSelectedReportSettings = true;

			AllowVendorIndependentPricingChanges = AllowVendorIndependentPricingChanges.Never;

			EmailReportsFromLocalMachine = false;
			PrintButtonDropDownOptionsAvailable = true;
			JobInfoTabStandardLabelNames = false;
			JobInfoTabName = string.Empty;
			SoldToAddressesTabOrder = new List<string>();

			CertificationExpiresEarlyIfPricingExpires = true;
			CertificationExpirationDays = 30;
			InstallationChargesUseMetricUnits = false;
			RushOverridesShipDateRestrictions = false;

			ShipDateRestrictionOnExceededProductionCapacity = false;
			ShipDateRestrictionOnInsufficientInventory = false;
            PageSizeForStockUnitSearch = 20;
            UseProjectOwnerJobInfo = false;

            PriceLockingLocksAllPrices = false;
			// Null here is distinct from 0. A nullable member can tell "no day count set" apart
			// from "zero days".
			LockPricesForXDaysFromQuoteCreation = null;
			InactiveClientsCanReceiveOrders = true;
			TbdPriceString = "TBD";
			RestartOrderProcessOnHeldReorder = false;
            DisableSpecialOrderCheckbox = false;
			UtilizeSourceLIMForBackorders = false;
			BypassVerifyLatestPKVersion = false;
			BypassPKArchiveVerification = false;
			RestoreCenterpointOnLaunch = true;

			// As with the SKU names above, the literal fallback is used only when Strings returns
			// null.
			m_sSystemNameRetailQuoteSingular = Strings.SystemNameRetailQuoteSingular ?? "quote";
			m_sSystemNameRetailQuotePlural = Strings.SystemNameRetailQuotePlural ?? "quotes";

			SkipCopyQuoteScreen = false;
			ShowCopyQuoteButton = true;
			ShowAlternateQuoteButton = true;
			CustomerIntegrationExtraInformation = string.Empty;
			CustomerIntegrationLoggingInformation = string.Empty;
			ShowSaveAsButton = false;
			ShowSendQuoteButton = false;
			ShowOpenQuoteButton = false;
			ShowUpdatedPricesAfterOpenQuote = false;
			ForcePricingUpdateWhenOpeningQuote = false;

			DefaultNewClientAutoInvoiceOn = false;
			DefaultNewClientCreditHoldOn = false;
			DefaultNewClientAutoSendInvoice = false;

			HideQuoteLineItemsPrefButton = false;
			HideFileNewProjectMenuItem = false;

			DebugConfiguratorFromProjectsDirectory = false;

			OrderHoldQueueDisableQuotesWithPendingHoldRelease = false;
			OrderHoldQueueQuotesWithPendingHoldReleaseColor = Color.Yellow;
			OrderHoldQueueShowClientName = false;
			HideHidePricingSummaryButton = false;
			TotalGuestPriceLabelText = string.Empty;
			RunAndExportReportInSeperateProcess = false;
            m_bSavePKTestData = false;
			AllowExternalCanEditQuoteWithoutRecertifying = false;
			GenerateWorkflowTasksForLineItemChildLines = false;
			UseLineItemMasterReorderFlag = true;
			ReorderFlagDescriptionBoxToolTip = string.Empty;
			ReorderDetailsHelpFile = string.Empty;

			CalculateCustomPricingExportQuotePath = string.Empty;
			CalculateCustomPricingExternalAppPath = string.Empty;
			CalculateCustomPricingImportDataPath = string.Empty;
			ActiveReportsTimeout = 30000;
			// m_iShowToolTipCaptionInMilliSeconds defaults to 1000000. Taken as milliseconds, as
			// its name reads, that is 1000 seconds, far longer than ActiveReportsTimeout at 30000.
			m_iShowToolTipCaptionInMilliSeconds = 1000000;
			ShowAlternativeCloseQuoteMessage = false;
			m_bHideExportButtonOnConsistencyCheck = false;
			SelectReportFaxButtonLabel = "Fax/E-Mail";
			PromptUserBeforeRemoteVendorCall = false;
			BypassSKUUpdateWarnings = false;
			ShowCatalogManagementTool = false;
			EnableCatalogVersionFilteringRules = false;
			EnableProductFilterVersionFilteringRules = false;
			CustomInstallAt = false;
			RapidResponseConditionalPricing = false;
			AlternateQuoteNamePrePend = Strings.CopyOf;

			ShowQuoteShellFolder = false;
			QuoteShellDownloadCountdown = 0;
			m_bCheckforTranslatedPrefsGlobalChanges = false;
			// This sets a static property on QuotingPreferences, reached through the type name, so
			// the reset applies to every user of that class in the process and not only to this
			// configuration object. It is paired with m_bCheckforTranslatedPrefsGlobalChanges on
			// the line above.
			ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation = false;

			SaveLineItemImage = false;
			SaveLineItemImageResolutionHeight = 400;
			SaveLineItemImageResolutionWidth = 400;
			ServerProcessingDoNotSaveLineItemMasterImagesToCustomDatabase = false;
			ServerProcessingImageResolutionWidth = 400;
			ServerProcessingImageResolutionHeight = 400;
			ReportImageScalingFactor = 0.05f;
			CustomerSearchIntegrationAssemblyPath = string.Empty;

			// The string.Empty start is always overwritten, because one of the two branches below
			// runs on every call.
			string PathToTesterConfigIni = string.Empty;
			// Only null picks the assembly folder. An empty string, or any other value even if it
			// names no real folder, is used unchanged as the base for the splash image path.
			if (OverridePath == null)
			{
				PathToTesterConfigIni = Assembly.GetExecutingAssembly().Location;
				// Everything from the last backslash onward is cut off, leaving the folder. For
				// example, "C:\App\bin\ApplicationConfiguration.dll" becomes "C:\App\bin", with no
				// trailing backslash.
				PathToTesterConfigIni = System.IO.Path.GetDirectoryName(PathToTesterConfigIni);
			}
			else
			{
				PathToTesterConfigIni = OverridePath;
			}


			// The folder and the relative name are kept in two separate members and are not joined
			// in this method. With the fallback folder, the relative name images\splash.bmp still
			// needs a separator when the two are combined.
			m_sSplashImagePath = PathToTesterConfigIni;
			sSplashImage = @"images\splash.bmp";
			EmailFromAddressLock = false;
			ShowLastUpdatePKResultsAfterQuoteOpen = false;
			SyncBrandFilteringBetweenUserAndClient = false;
			RejectLines = false;
			UseBrandFilteringByClient = false;
			// The allowed drag-and-drop statuses are given as the text
			// None|Contracted|QuoteTemplate, three QuoteStatus names, with '|' passed as the
			// delimiter. The result of GetEnumHashSetFromDelimitedString is stored directly.
			DragDropAllowedQuoteStatuses = GetEnumHashSetFromDelimitedString<QuoteStatus>("None|Contracted|QuoteTemplate", "|");
			ShowUpgraderInApplicationAccess = false;
			MaxPKTestingProcesses = 0;
			KeepQuoteOpenWithNoLines = false;
			QuotePrintHeaderImageSize = 100;
			ShowCustomerListPriceOnLineItemMaster = false;
			ForgotPasswordURL = string.Empty;
			SkipQuoteRefreshOnTabChange = false;
			SaveAndOpenQuoteFromTheCache = false;
			SaveWorkflowQueueNotifications = true;
			AllowUserToIgnoreCacheWriteLocks = false;
			DeleteOldCacheLockTimeInHours = 24;
			ShowPublishVersion = false;

			m_eShowNumberOfOrdersFieldOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eShowFirstOrderDateOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_eShowLatestOrderDateOnQuoteStatusTab = ControlStateEnum.ShownByAdmin;
			m_bEnableAutoGenerateSentQuoteXMLFile = false;
			m_sAutoGenerateSentXMLFileLabel = string.Empty;
			QuoteTabPrefix = string.Empty;
			SystemNameCustomerIntegrationID = "Integration ID";
			SystemNameCustomerIntegrationID2 = "Integration ID2";
			EnableStandardChildQuoteNumbering = false;
			m_sForceFaxNumberFormatErrorMessage = string.Empty;
			NewCatalogVersionReleasedRedBandMessage = string.Empty;
			LoadContactLot = false;
			OpenUserMachinesDefaultWebBrowser = false;
			SDFCorruptionHandlingMessage = string.Empty;
			m_aPKTestBedBomExceptionTypes = new Dictionary<string, string>();
			AllowUpdatePKOnSpecialOrderApprovedLines = false;
			EnableShipmentCompletionReportSetup = false;
			m_bEnableTranslator = false;
			m_sTranslatorDefaultCulture = string.Empty;
			TranslatorCultures = new List<string>();
			SendQuoteButtonText = string.Empty;
			m_sAdditionalUnitPromotionalText = string.Empty;
			EnableConfiguratorPreferencesHashcodeLogging = false;
			RunApplicationWithReportCulture = false;
			UseSnapshotTransaction = false;
			UploadQuoteErrorsToServer = false;
			// TimeSpan.FromSeconds(15).TotalMilliseconds is the double 15000.0, and the int cast
			// stores 15000.
			UploadQuoteBackgroundThreadTimeout = (int)TimeSpan.FromSeconds(15).TotalMilliseconds;
			EnableSoldToSearch = new List<string>();
			EnableGlobalChangeFromConfigurator = false;
            EnableMyFavorites = true;
            // The favorites maximum comes from the named constant DEFAULT_MAX_FAVORITES_COUNT, and
            // the two favorites names come from Strings, so none of these three defaults is a
            // literal here.
            MaxMyFavorites = DEFAULT_MAX_FAVORITES_COUNT;
            MyFavoritesName = Strings.MyFavoritesName;
            MyFavoritesNameSingular = Strings.MyFavoritesNameSingular;
            MyFavoritesFolderIcon = string.Empty;
            EnablePricingProfiles = false;
            // As with the tooltip length limit above, int.MaxValue leaves the number of pricing
            // profiles effectively unbounded until a smaller value is set.
            LimitNumberPricingProfiles = int.MaxValue;
			ShowPromotionalDiscountAmount = false;
			KeepOrderCommentOnClientChange = false;
			ShowBusinessSegmentInNewQuoteForm = false;
			ShowOrderTypeInNewQuoteForm = false;
            EnableProductTreeImageOverlay = false;
			LineLevelInstallChargeMethod = InstallationChargeMethod.FlatRate;
			DisableInstallChargeRanges = false;
			DoNotConsiderLinesOutOfDateOnCultureChange = false;
			EnableArchiveQuoteSearching = false;

			DefaultQuoteEffectiveDate = 0;
			QuoteUploadTimeOutDuringLogOffInMilliseconds = 0;
			GenerateLeadTimesLocally = false;
			LeadTimeCalculatedText = string.Empty;
            WebCPEnabled = false;
            WebCPAuthServer = string.Empty;
            WebCPAdminUserName = string.Empty;
            WebCPAdminPassword = string.Empty;
			ShowRestrictedClientsForInternalUser = false;
			AllowOffLineOrder = true;
			UseWireFrameForCartLineImages = false;
			UseWireFrameForReportLineImages = false;
			SoldToTabQuoteDateDisplayName = string.Empty;
			ShowBuildMore = false;
			UseEnhancedPasswordCriteria = false;
			KeepManufacturerPriceLockOnCopy = false;
			HideSaveAsQuotePreference = false;
			AllowSpacesInUserName = false;
			ProductBuilderConfiguration = new ProductionBuilderConfiguration();
			ExcludeTouchTimesInPrintedReports = false;
			AutoCloseUpdatePKForSkippedLines = true;
			HideGlobalPriceChangesMenuOption = false;
			ManageUsersToTwoStepCompanies = false;
            CalculateTwoStepTaxesUsingDealerData = false;
            // SecurityProtocolType.Tls12 from System.Net has the numeric value 3072, and the
            // member stores that number as a plain int rather than as the enum type.
            AdditionalServiceSecurityProtocols = (int)SecurityProtocolType.Tls12;
			UniqueUserEmailAddress = false;
			UniqueUserIntegrationID = false;
			ClearQuoteDiscountsOnCopyOrAlternate = false;
			SyncQuoteLastModified = false;
		}		
	}
}
