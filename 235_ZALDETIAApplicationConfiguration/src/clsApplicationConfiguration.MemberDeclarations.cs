/*
 * Exposes an application's loaded settings as typed, mostly read-only properties of one partial
 * class. Most members return a private field or an auto-property with a private setter, so only
 * code inside the class can change them; a few public setters let any caller replace a value. Some
 * members derive their value on read. The blob storage properties build a new configuration object
 * from private fields each time. GetUnitConfigurationBlobStorageOnDemandConfiguration combines
 * that object with a connection string. SplashImage caches a resolved file path on first use, and
 * AdditionalUnitPromotionalText fills a count into a stored template.
 */
using System;
using System.Configuration;
using System.Data.SqlClient;
using System.Security.Cryptography;
using System.Text.RegularExpressions;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.SeparationMode;

namespace ZALDETIA.ApplicationConfiguration
{
	public partial class clsApplicationConfiguration : ILoginConfiguration
	{
		#region Member Declarations

		#region Configurator Configuration Data Member Declarations

		/// <summary>
		/// Private, so outside code sees this value only through
		/// UnitConfigurationBlobStorageConfiguration, which pairs it with the location, token and
		/// key values.
		/// </summary>
		private BlobStorageType UnitConfigurationStorageLocation { get; set; }
		/// <summary>
		/// Builds a new object on every read from the four current values, so the next read sees a
		/// change to any of them. A caller that needs one consistent set should read it once and
		/// keep the result, as the method below does.
		/// </summary>
		public UnitConfigurationBlobStorageConfiguration UnitConfigurationBlobStorageConfiguration => new UnitConfigurationBlobStorageConfiguration(
			UnitConfigurationStorageLocation, UnitConfigurationLocation, UnitConfigurationToken, UnitConfigurationKey);

		/// <summary>
		/// Produces the data-access settings for unit configuration blobs. Both branches pass the
		/// same storage type, location, token, key and EnablePOFunctionality values; only the
		/// connection string differs.
		/// </summary>
		public RemoteUnitConfigurationDataAccessConfiguration GetUnitConfigurationBlobStorageOnDemandConfiguration(string overrideCenterpointConnectionString = null)
		{
			// Read once so both branches use a single snapshot and the property above builds only
			// one object per call.
			var storageConfig = UnitConfigurationBlobStorageConfiguration;
			// A null or empty override falls back to SQLServerConnectionString, so passing ""
			// gives the same result as passing nothing. StorageType is cast to the nested
			// UnitConfigurationBlobLocations enum, and an enum-to-enum cast carries the numeric
			// value, so both enums must use the same numbers for the same locations.
			return string.IsNullOrEmpty(overrideCenterpointConnectionString) ? new RemoteUnitConfigurationDataAccessConfiguration(
				SQLServerConnectionString,
				(RemoteUnitConfigurationDataAccessConfiguration.UnitConfigurationBlobLocations)storageConfig.StorageType,
				storageConfig.StorageLocation,
				storageConfig.Token,
				storageConfig.UnitConfigurationKey,
				EnablePOFunctionality)
				: new RemoteUnitConfigurationDataAccessConfiguration(
				overrideCenterpointConnectionString,
				(RemoteUnitConfigurationDataAccessConfiguration.UnitConfigurationBlobLocations)storageConfig.StorageType,
				storageConfig.StorageLocation,
				storageConfig.Token,
				storageConfig.UnitConfigurationKey,
				EnablePOFunctionality);
		}

		#endregion

		#region PK History Data Member Declarations

		/// <summary>
		/// These three history values are private and leave the class only when combined in
		/// HistoryConfiguration.
		/// </summary>
		private string HistoryLocation { get; set; }
		private string HistoryToken { get; set; }
		private BlobStorageType HistoryStorageLocation { get; set; }
		/// <summary>
		/// Like the unit configuration property, this creates a new object on each read, so it
		/// always reflects the current history location, token and storage type.
		/// </summary>
		public BlobStorageConfiguration HistoryConfiguration =>
			new BlobStorageConfiguration(HistoryStorageLocation, HistoryLocation, HistoryToken);

		/// <summary>
		/// These flags have private setters, like the other auto-properties of that kind in this
		/// class, so outside code can read them but cannot assign them.
		/// </summary>
		public bool GenerateQuoteHistoryDetail { get; private set; }
		public bool GenerateLIHistory { get; private set; }
		public bool GenerateInternalPrintingHistory { get; private set; }

		#endregion

		#region Special Order Data Member Declarations

		public bool SpecialOrderPostDownload { get; private set; }

		#endregion

		#region Manufacturer Specific Data Member Declarations

		// Discounts
		public bool UseBestDiscountCodePercentage => bUseBestDiscountCodePercentage;
		public bool DiscountCodesVisible => bDiscountCodesVisible;
		public bool UpdateLinesOnContactChange => bUpdateLinesOnContactChange;

		public bool DealerXMLExport => bDealerXMLExport;
		public bool CallConfiguratorOnQtyChange => bCallConfiguratorOnQtyChange;
		public bool AllowDXFImport => bAllowDXFImport;
		public bool DisableOrderForLinesWithColor => bDisableOrderForLinesWithColor;

		// Custom ERP Exports
		public bool CustomEDIVisible => bCustomEDIVisible;
		public string CustomEDIAssembly => sCustomEDIAssembly;
		public string CustomEDIClass => sCustomEDIClass;
		public string XMLCustomEDIAssembly => sXMLCustomEDIAssembly;
		public string XMLCustomEDIClass => sXMLCustomEDIClass;

		// Dealer Custompricing
		public float MaxDealerCustomPricingNegativeValue => fMaxDealerCustomPricingNegativeValue;
		public bool ShowDealerCustomTax => bShowDealerCustomTax;
		/// <summary>
		/// Backed by bShowDetailPage, a field whose name differs from the property's, so tracing
		/// this value needs both names.
		/// </summary>
		public bool ShowLineItemDetail => bShowDetailPage;
		public bool RecalculateDiscounts => bRecalculateDiscounts;

		public bool EditDiscountsAsTable => m_EditDiscountsAsTable;
		public bool GroupPriceModsDiscounts => m_GroupPriceModsDiscounts;
		public bool GroupedDiscountFormShowsGrouper => m_GroupedDiscountFormShowsGrouper;
		public bool ShowDealerCustomFreight => bShowDealerCustomFreight;
		public bool ShowDealerCustomMisc => bShowDealerCustomMisc;

		// Configurator
		public bool ConfiguratorQuickCodes => bConfiguratorQuickCodes;
		public bool SkipPKUpdateOnReOrder => bSkipPKUpdateOnReOrder;
		public bool SkipPKUpdateOnHeldOrders => m_bSkipPKUpdateOnHeldOrders;
		public bool UpdateLinesOnOrder => m_bUpdateLinesOnOrder;

		// LineItemControl by Category
		public CommonLibrary.LineItemControlViews LineItemControlView { get; private set; }
		public int ImageToolTipSizeForLineItemControl { get; private set; }
		public bool ShowChildLineItemsOnLineItemControl { get; private set; }

		// Quote Dashboard
		public bool ShowInverseOption => bShowInverseOption;

		// Quote Options
		public bool UserImportExport => bUserImportExport;
		public string ExtraPricingAssembly => sExtraPricingAssembly;
		public string ExtraPricingClass => sExtraPricingClass;

		// Quote Header/Footer Customization
		public string BaseQuoteHeaderCustomAssembly => sBaseQuoteHeaderCustomAssembly;
		public string BaseQuoteHeaderCustomClass => sBaseQuoteHeaderCustomClass;

		public string BaseQuoteHeaderCustomTestAssembly => m_sBaseQuoteHeaderCustomTestAssembly;
		public string BaseQuoteHeaderCustomTestClass => m_sBaseQuoteHeaderCustomTestClass;

		// Reports
		public bool ManufacturerSeeAllReports => bManufacturerSeeAllReports;
		public bool CustomerNumberNumeric => bCustomerNumberNumeric;

		#region New Quotes on Acknowledgement Orders

		public bool ManufacturerModifyOrderAckQuotes { get; private set; } // This flag says whether the manufacturer's users can modify new quotes that were created from order acknowledgement quotes.

		#endregion New Quotes on Acknowledgement Orders

		// Sort for client's quotes list
		public int DefaultClientNewQuoteSort { get; private set; }

		//Skip Retrieve
		public bool AllowSkipCertify => bAllowSkipCertify;
		public bool AllowAllUserSkipCertify => bAllowAllUserSkipCertify;

		// Custom application start point
		public bool CustomStartPage => bCustomStartPage;
		public string StartPageQueryStringParameter => sStartPageQuerySttringParameter;

		//Discount User Entered Parts
		public bool DiscountUserEnteredParts => bDiscountUserEnteredParts;

		public bool AlwaysRunQuoteConversionOnDragDrop { get; private set; }
		public bool ShowAllLinesForSpecialOrderLIMsInCustomProcess { get; private set; }

		public bool AutoHideCustomPriceForm { get; private set; }

		public string CalnoVioAuthApiPath { get; private set; }
		public string CalnoVioMdApiPath { get; private set; }
		public DataSyncConfiguration DataSyncConfiguration { get; private set; }
		public string CalnoVioApiPath { get; private set; }

		public int AdditionalServiceSecurityProtocols { get; private set; }

		#endregion Manufacturer Specific Data Member Declarations

		#region Field Data Member Declarations

		public bool UseCapitalLettersForStateInput => m_bUseCapitalLettersForStateInput;
		public bool ExportManagement { get; private set; }

		// Makes sure no files are copied into export/archive path which are higher
		//than this file
		public int MinimumPKVersion { get; private set; }

		// Whether to show contact integration id box on quote sold to tab
		public bool ShowContactIntegrationIDOnQuoteSoldToTab { get; private set; }

		public bool DisplayQuoteNameOnIsDirtyMessage { get; private set; }

		public string VendorExportHierarchyEmailFromAddresses { get; private set; }
		public string VendorExportHierarchyFTPURL { get; private set; }
		public string VendorExportHierarchyFTPUserName { get; private set; }
		public string VendorExportHierarchyFTPPassword { get; private set; }
		public bool UseVendorExportHierarchicalCustomGroups { get; private set; }
		/// <summary>
		/// Unlike the neighbouring export settings, these four proxy values have public setters, so
		/// any caller holding the configuration can replace them after it is loaded.
		/// </summary>
		public string VendorExportHierarchyFTPProxyHost { get; set; }
		public string VendorExportHierarchyFTPProxyPort { get; set; }
		public string VendorExportHierarchyFTPProxyUser { get; set; }
		public string VendorExportHierarchyFTPProxyPassword { get; set; }
		public bool MinimumPKVersionIsLatestPK { get; private set; }
		public bool CertifiedQuotesCanAutoUpdatePK { get; private set; }
		public bool TQQuoteViewInCenterPoint { get; private set; }
		public string DSNParadigmPlusUserData { get; private set; }
		public bool CustomerIntegrationSendAdditionalDescription { get; private set; }
		public string CustomerIntegrationDefaultUnorderedQuoteName { get; private set; }

		/// <summary>
		/// Returns the promotional text with the free unit count filled in, but only when every
		/// numbered placeholder in the text is {0}. Text with no numbered placeholder, or with any
		/// other one such as {1}, comes back exactly as stored. For example, "Buy now and get {0}
		/// free" with freeUnits 2 gives "Buy now and get 2 free", while "{0} free with {1}" with 2
		/// is returned unchanged.
		/// </summary>
		public string AdditionalUnitPromotionalText(int freeUnits)
		{
			// Starts as true and is only ever turned off, so the template is formatted only if
			// every check below passes.
			var usesStringFormat = true;

			// Matches a brace pair around one or more digits, such as {0} or {12}. A placeholder
			// with a format part, such as {0:N0}, does not match, so text whose only placeholder
			// has one is returned as stored.
			var stringFormatRegex = @"\{\d+\}";
			var stringFormatMatchCount = Regex.Matches(m_sAdditionalUnitPromotionalText, stringFormatRegex);

			// No numbered placeholder means there is nothing to fill, so the text is used as is.
			if (stringFormatMatchCount.Count == 0)
			{
				usesStringFormat = false;
			}
			else
			{
				// Every match is checked with no early exit. A single match that is not exactly
				// {0}, for example {1}, keeps the text unformatted, because String.Format gets
				// only the one argument and has no value for a higher index.
				foreach (var match in stringFormatMatchCount)
				{
					if (((Match)match).Value != "{0}")
					{
						usesStringFormat = false;
					}
				}
			}

			if (usesStringFormat)
			{
				// Every placeholder here is {0}, so each occurrence gets the same count: "{0}
				// units, {0} free" with 3 gives "3 units, 3 free".
				return String.Format(m_sAdditionalUnitPromotionalText, freeUnits);
			}
			else
			{
				// Reached when there was no numbered placeholder or at least one other than {0};
				// the stored text is returned with its braces left in place.
				return m_sAdditionalUnitPromotionalText;
			}
		}

		/// <summary>
		/// Checks the stored template itself, not a formatted result, so it tells whether
		/// AdditionalUnitPromotionalText has anything to return whatever count is passed to it.
		/// </summary>
		public bool AdditionalUnitPromotionalTextIsNullOrEmpty()
		{
			return String.IsNullOrEmpty(m_sAdditionalUnitPromotionalText);
		}

		public string CMTApplicationName { get; private set; }
		public string CustomerIntegrationSKULookupURLOverride { get; private set; }

		public bool ShowSearchByClient { get; private set; }
		public bool ShowSearchByCatalog { get; private set; }

		public bool CheckPricingAtOrderTime => bCheckPricingAtOrderTime;

		public bool CanAddNewClient => bCanAddNewClient;
		public string SpecialOrderMessage => sSpecialOrderMessage;
		public string NewQuoteAssembly => sNewQuoteAssembly;
		public string NewQuoteClass => sNewQuoteClass;

		public string VinylProductSeries => m_sVinylProductSeries;
		public bool ViewPendingCustomData => bViewPendingCustomData;
		public bool DisableSavingAfterBooked => bDisableSavingAfterBooked;
		public bool SetNonDefaultSalesRep => bSetNonDefaultSalesRep;

		public string EmailFromAddress => sEmailFromAddress;

		public bool DisableIntegrationIDOffline => bDisableIntegrationIDOffline;
		public bool AllowCorporateAccountMarkupEdit => bAllowCorporateAccountmarkupEdit;
		public bool DisableExternalCompareTwoPKTesting => bDisableExternalCompareTwoPKTesting;
		public bool PKTestingGroupUserBarrier => bPKTestingGroupUserBarrier;
		public bool PKTestUsePctRange => bPKTestUsePctRange;

		public bool AllowLineRenumbering => m_bAllowLineRenumbering;
		public bool DisableLineRenumberingForSpecialOrder => m_bDisableLineRenumberingForSpecialOrder;
		public bool AllowIncrementalInsert => m_bAllowIncrementalInsert;

		/// <summary>
		/// Both limits are long rather than int, so they can hold values above int.MaxValue.
		/// </summary>
		public long CustomProcessMaxSingleAttachmentSize => m_iCustomProcessMaxSingleAttachmentSize;
		public long CustomProcessMaxTotalAttachmentsSize => m_iCustomProcessMaxTotalAttachmentsSize;

		public bool PreLoadConfiguratorData { get; private set; }
		/// <summary>
		/// Typed as System.Threading.ThreadPriority, so the value can be assigned directly to a
		/// Thread's Priority property.
		/// </summary>
		public ThreadPriority PreLoadConfiguratorDataThreadPriority { get; private set; }
		public bool UseServerContacts { get; private set; }
		public bool ShowCountryCodeForContacts { get; private set; }
		public bool HideContactShippingPhoneExtension { get; private set; }

		public bool PKUpdateCustomerPricePromptFromTree => m_bPKUpdateCustomerPricePromptFromTree;

		public bool PKTestQtyDiscounts => m_bPKTestQtyDiscounts;
		public bool AllowQtyDiscounts => m_bAllowQtyDiscounts;
		public bool AllowHideCustomerPricing => m_bAllowHideCustomerPricing;

		public int MaximumMasterLineNumber => m_iMaximumMasterLineNumber;
		public int SoldToShipAddress1And2MaxLength => m_iSoldToShipAddress1And2MaxLength;
		public string DisplayNameBuildingType => s_DisplayNameBuildingType;
		public string DisplayNameProjectType => s_DisplayNameProjectType;
		public string DisplayNameStructureHeight => s_DisplayNameStructureHeight;
		public string DisplayNameDeliveryType => s_DisplayNameDeliveryType;
		public string DisplayNameFundingType => s_DisplayNameFundingType;
		public string DisplayNameNewFloorArea => s_DisplayNameNewFloorArea;

		public bool RequireClientToViewLines => m_bRequireClientToViewLines;
		public bool DisableSpecialOrderCheckboxOnOrder => m_bDisableSpecialOrderCheckboxOnOrder;

		public bool FilterClientByBusinessSegmentInUserManagement { get; private set; }
		public bool ForcePKVersionUpdateOnAlternateCreation { get; private set; }
		public bool PassUserAndPasswordToExternalAdminExecutable { get; private set; }
		public bool ResetCustomHeaderFieldsOnClientChange { get; private set; }
		public bool UseProjectLevelData { get; private set; }
		public bool ProjectLevelDataForOpportunities { get; private set; }
		public bool IncludeProjectLevelDataInReportingXML { get; private set; }

		public string CustomStoredProcedureToExecuteOnProjectSQLSave { get; private set; }
		public bool AllowInternalUserClientAssociations { get; private set; }
		public bool HideProjectTreeProjectRename { get; private set; }
		public bool PromptOnLineItemNoteChangedCancel { get; private set; }
		public bool ShowCustomOrderVerificationTab { get; private set; }
		public string CustomOrderVerificationTabName { get; private set; }
		public string CustomInstallTabName { get; private set; }
		#endregion

		#region Custom Line Item Control Configuration Data Member Declarations

		public string CustomLineItemControlClass => sCustomLineItemControlClass;

		public string CustomLineItemControlAssembly => sCustomLineItemControlAssembly;

		#endregion

		#region Custom AdvancedSearch Data Member Declarations

		public string AdvancedSearchClass => sAdvancedSearchClass;
		public string AdvancedSearchAssembly => sAdvancedSearchAssembly;
		public string AdvancedLineItemSearchClass => m_sAdvancedLineItemSearchClass;

		#endregion

		#region SpecialOrder Data Member Declarations

		public bool SpecialOrder => bSpecialOrder;

		#endregion

		#region Login Configuration Data Member Declarations

		public string LocalUserDatabase => sLocalUserDatabase;
		public string LocalCenterPointDatabase => sLocalUserDatabase;
		public bool SaveServerVisible => bSaveServerVisible;

		/// <summary>
		/// Has a public setter, so unlike most members here any caller can change it after loading.
		/// </summary>
		public int LastLoginDayLimit { get; set; }
		public CommonLibrary.ManufacturerMeasurementTypes BackendType => backendType;

		#endregion

		#region General Contact Data Member Declarations

		public bool ContactPreferencesVisible { get; private set; }
		public bool ShowExtraSearchFieldsForContactSearching { get; private set; }
		public bool DisableNewContactUntilAfterSearchForContactWorkflow { get; private set; }
		public string ContactSearchWithResultsSelectButtonNameNoSelection { get; private set; }
		public string ContactSearchWithResultsSelectButtonNameWithSelection { get; private set; }

		#endregion

		#region Measurement Member Declarations

		public CommonLibrary.AvailableMeasurementTypes AvailableMeasurementTypes => m_eAvailableMeasurementTypes;

		#endregion

		public bool ShowPKMessageInLiteLineItemView { get; private set; }
		public int DrawingTolerance { get; private set; }

		#region Report Member Declarations

		private string InvoiceReportClass { get; set; }
		/// <summary>
		/// True only when InvoiceReportClass equals "ReportViewer.ReportViewerInterface" exactly.
		/// The string == operator compares ordinally and case-sensitively, so different casing,
		/// extra spaces or a null class name all give false. The value is recomputed on each read,
		/// so it follows any change to InvoiceReportClass.
		/// </summary>
		public bool RunReportsOutOfProcess
		{
			get
			{
				return InvoiceReportClass == "ReportViewer.ReportViewerInterface";
			}
		}

		#endregion

		#region Application Configuration Data Member Declarations

		#region Main Form Data Member Declarations

		// Certify
		public bool CertifyVisible => certifyvisible;

		// Configurator Splash Image
		public string SplashImage
		{
			get
			{
				// Lazy cache: the first read with an empty field resolves the path through
				// GetApplicationBrandingImagesFile and stores it, and later reads return the
				// stored value. If the resolver returns null or an empty string, nothing is cached
				// and the lookup runs again on the next read.
				if (string.IsNullOrEmpty(m_sSplashImage))
				{
					m_sSplashImage = GetApplicationBrandingImagesFile(m_sSplashImagePath, sSplashImage);
				}

				return m_sSplashImage;
			}
		}

		// Users Full C
		public bool FullClientControl => bFullClientControl;
		public string UserManagement => sUserManagement;

		public string CertifyName => sCertifyName;

		// SeperationMode
		public SeparationMode SeparationMode { get; private set; }

		// StartPage
		public string StartPage { get; private set; }

		#endregion

		#region Lead time data member definitions

		public bool LeadTimeAutoCalculated { get; private set; }
		public bool LeadTimeVisible => bLeadTimeVisible;

		#endregion

		public bool PKVersionVisible => bPKVersionVisible;

		// Comments
		public bool CommentVisible => bCommentVisible;
		public bool CommentLock => bCommentLock;
		public string CommentDefaultValue => m_sCommentDefaultValue;
		public bool ResetNumberAfterDelete => bResetNumberAfterDelete;
		public bool ResetQtyOnCopy => bResetQtyOnCopy;
		public bool ResetCommentOnCopy => bResetCommentOnCopy;

		// Dealer Price
		public bool ShowCustomTotalDealerPrice => bShowCustomTotalDealerPrice;

		// Message of the Day
		public bool MessageOfTheDay => bMessageOfTheDay;

		// Grid
		public bool DealerCustomPriceVisible => bDealerCustomPriceVisible;
		public bool EditCustomerPrice => bEditCustomerPrice;
		public bool EditDealerPrice => bEditDealerPrice;
		public bool GCDealerPrice => bGCDealerPrice;
		public bool CalcOverridenDiscOnEdit => bCalcOverridenDiscOnEdit;
		public bool EditCustomPriceMods => bEditCustomPriceMods;
		public bool DragNDropInside => bDragNDropInside;

		public string HelpLogo { get; private set; }

		public string ApplicationIcon
		{
			get
			{
				// Unlike SplashImage, nothing is cached here, so GetApplicationBrandingImagesFile
				// runs on every read of the icon.
				return GetApplicationBrandingImagesFile(m_sApplicationIconPath, sApplicationIcon);
			}
		}

		public string ApplicationName
		{
			get;
			private set;
		}

		#region Register Server Settings Data Member Declarations

		// Quote Header
		public string QuoteHeaderAssembly => sQuoteHeaderAssembly;
		public string QuoteHeaderClass => sQuoteHeaderClass;

		// Invoice XML export assembly
		public string InvoiceXMLAssembly => sInvoiceXMLAssembly;
		public string InvoiceXMLClass => sInvoiceXMLClass;

		public string RemoteServer1 { get; private set; }
		public string RemoteServer2 { get; private set; }
		public string RemoteServer3 { get; private set; }
		public string RemoteServer4 { get; private set; }
		public string SecureService { get; private set; }	// the WebServiceURL for Secureservice from config file.
		public string QuoteService { get; private set; }	// the WebServiceURL for QuoteService from config file.
		public string AutoloaderService { get; private set; }  // the WebServiceURL for AutoloaderService from config file.
		public string IntegrationService { get; private set; }  // the WebServiceURL for IntegrationService from config file.
		/// <summary>
		/// The connection string GetUnitConfigurationBlobStorageOnDemandConfiguration uses when no
		/// override is given. The obsolete connection string properties below return this same
		/// field.
		/// </summary>
		public string SQLServerConnectionString => m_sCenterpointConnectionString;

		public string CustomRenderBackgroundImage { get; private set; }

		/// <summary>
		/// Marked obsolete with error set to true, so any code that refers to this property fails
		/// to compile. The getter returns the same field as SQLServerConnectionString.
		/// </summary>
		[Obsolete("Use the SQLServerConnectionString property for the database containing Calnovio data.", true)]
		public string SchedulerConnectionString
		{
			get
			{
				return m_sCenterpointConnectionString;
			}
		}

		public bool IntegratedScheduler => bIntegratedScheduler;

		public string IntegratedSchedulerConnectionString => sIntegratedSchedulerConnectionString;

		/// <summary>
		/// Obsolete as a compile error like the property above, but it returns
		/// m_sCenterpointDatabase, a database name field, not a connection string.
		/// </summary>
		[Obsolete("Use the DatabaseName property for the database containing Calnovio data.", true)]
		public string SchedulerDatabase
		{
			get
			{
				return m_sCenterpointDatabase;
			}
		}

		/// <summary>
		/// Another compile-error obsolete alias whose getter returns the same field as
		/// SQLServerConnectionString.
		/// </summary>
		[Obsolete("Use the SQLServerConnectionString property for the database containing Calnovio data.", true)]
		public string FENMEROConnectionString
		{
			get
			{
				return m_sCenterpointConnectionString;
			}
		}

		public bool GenerateBOMOnClientMachine { get; private set; }
		public bool GenerateBOMOnClientMachineForExternalUsers { get; private set; }
		public bool ShowRestrictedClientsForInternalUser { get; private set; }
		public bool ShowConfirmDeleteOrderInsteadOfCancelMessage { get; private set; }
		/// <summary>
		/// Integration connection strings are each read from their own field, separate from
		/// SQLServerConnectionString, so they can hold a different database than the main one.
		/// </summary>
		public string IntegrationSqlServerConnectionString => m_sIntegrationSqlServerConnectionString;

		public string IntegrationParadigmMasterSqlServerConnectionString => m_sIntegrationParadigmMasterSqlServerConnectionString;

		public string IntegrationBackendConnectionString { get; private set; }

		/// <summary>
		/// Like the other obsolete aliases, any reference to it is a compile error, and its getter
		/// returns the same connection string field.
		/// </summary>
		[Obsolete("Use the SQLServerConnectionString property for the database containing Calnovio data.", true)]
		public string InventoryConnectionString
		{
			get
			{
				return m_sCenterpointConnectionString;
			}
		}

		/// <summary>
		/// Guid is a value type, so callers receive their own copy and cannot change the stored id
		/// through this property.
		/// </summary>
		public Guid CompanyID => companyID;

		#endregion

		#region Misc Settings Data Member Declarations

		public bool UseActiveReports => bUseActiveReports;
		public bool UseSharedAppFolderForTerminalServices => bUseSharedAppFolderForTerminalServices;
		public string TerminalServerDatabaseDirectory => m_sTerminalServerDatabaseDirectory;
		public SharedDatabasesForTerminalServices SharedDatabasesForTerminalServices => m_eSharedDatabasesForTerminalServices;
		public int TerminalServicesSharedPKDatabaseMinimumPKVersion => m_iTerminalServicesSharedPKDatabaseMinimumPKVersion;
		public string PortsFilesDirectory => m_sPortsFilesDirectory;
		public int MinutesFromWarningToShutdownForTS => m_iMinutesFromWarningToShutdownForTS;
		public bool ForceTerminalServicesShutdown => m_bForceTerminalServicesShutdown;

		#endregion

		#region Users and Password Data Member Declarations

		// Show All Reports
		public bool ShowAllActiveReports => bShowAllActiveReports;
		public bool CanAssignSameGroupSecurityLevel => m_CanAssignSameGroupSecurityLevel;

		// UserInfo Form Custom Fields
		public string UserCustomFieldName1 => m_sUserCustomFieldName1;
		public string UserCustomFieldName2 => m_sUserCustomFieldName2;
		public string UserCustomFieldName3 => m_sUserCustomFieldName3;
		public string UserCustomFieldName4 => m_sUserCustomFieldName4;
		public string UserCustomFieldName5 => m_sUserCustomFieldName5;
		public bool UserCustomFieldReadOnly1 => m_UserCustomFieldReadOnly1;
		public bool UserCustomFieldReadOnly2 => m_UserCustomFieldReadOnly2;
		public bool UserCustomFieldReadOnly3 => m_UserCustomFieldReadOnly3;
		public bool UserCustomFieldReadOnly4 => m_UserCustomFieldReadOnly4;
		public bool UserCustomFieldReadOnly5 => m_UserCustomFieldReadOnly5;
		public bool UseCustomerListPrice => m_UseCustomerListPrice;
		public bool UsePreferenceGroups => m_UsePreferenceGroups;
		public bool OnlyFilterPreferenceGroupsByUserSecurity => m_bOnlyFilterPreferenceGroupsByUserSecurity;

		#endregion

		#region Special Order Settings Member Declarations

		public bool UseUnCompressedDescription => m_UseUnCompressedDescription;
		public bool SpecialOrderAllowMultipleChange => m_SpecialOrderAllowMultipleChange;
		public string SpecialOrderCustomInstructionsText => m_sSpecialOrderCustomInstructionsText;
		public bool SpecialOrderShowSearch => m_SpecialOrderShowSearch;
		public bool SpecialOrderAllowCustomItemsBySetup => m_SpecialOrderAllowCustomItemsBySetup;
		public bool SpecialOrderShowQuoteListView => m_bSpecialOrderShowQuoteListView;
		public string SpecialOrderCustomComboBoxLabel => m_sSpecialOrderCustomComboBoxLabel;
		public string SpecialOrderCustomComboBoxOptions => m_sSpecialOrderCustomComboBoxOptions;
		public bool SpecialOrderShowPriceMods => m_bSpecialOrderShowPriceMods;
		public bool ShowLineItemProjectInfo => m_bShowLineItemProjectInfo;
		public bool ShowLineItemInstallationInfo => m_bShowLineItemInstallationInfo;
		public bool LineItemInfoShowCodes => m_LineItemInfoShowCodes;
		public bool LineItemInfoShowInfo => m_LineItemInfoShowInfo;
		public bool AllowCredits => m_AllowCredits;

		#endregion

		#region 'Awaiting Engineer Approval' Data Member Declarations

		public bool SpecialOrderEngineerApprovalOnOrder => m_SpecialOrderEngineerApprovalOnOrder;
		public bool SpecialOrderDynamicDirectStatusEntry => m_SpecialOrderDynamicDirectStatusEntry;

		#endregion

		#region Resizable Application and OSS Related Data Members

		public int ResolutionWidth => iResolutionWidth;
		public int ResolutionHeight => iResolutionHeight;

		#endregion

		#region GenericQuoteHeaderCustomization Data Member Declaration

		public BaseQuoteHeaderConfiguration baseQuoteHeaderConfiguration { get; private set; }

		#endregion

		#region Generic Invoice Configuration

		public BaseInvoiceCreatorConfiguration BaseInvoiceCreatorConfig { get; private set; }
		#endregion

		#region New Instance Data Member Declarations

		public bool DisableResaveOrderedQuote => bDisableResaveOrderedQuote;
		/// <summary>
		/// Has a public setter, so any caller can switch it at run time, unlike
		/// DisableResaveOrderedQuote beside it.
		/// </summary>
		public bool AllowMultipleSessions { get; set; }

		#endregion

		#region Display Preferences Member Declarations

		public bool SortQuotesByName => bSortQuotesByName;
		public int DefaultTabToDisplay => iDefaultTabToDisplay;

		#endregion

		public bool SkipAutoLoaderUpdate { get; private set; }

		public bool RequireContactIsHardStop => m_bRequireContactIsHardStop;

		public bool ShowNewToolbarFindQuoteButton => m_ShowNewToolbarFindQuoteButton;
		public bool RemoveClientSelectionFromNewQuoteForm => m_RemoveClientSelectionFromNewQuoteForm;
		public bool AllowCreateQuoteFromOpportunity => m_AllowCreateQuoteFromOpportunity;

		public bool ShowContractingBookingButton => m_ShowContractingBookingButton;

		public int FilterProjectTree => m_iFilterProjectTree;
		public bool ShowPendingFolderInProjectTree => m_ShowPendingFolderInProjectTree;
		public bool ShowContactSelectionOnMainScreen => m_ShowContactSelectionOnMainScreen;

		public bool DeleteQuotesOffline => m_DeleteQuotesOffline;

		public bool HideRelatedItemsTab => m_HideRelatedItemsTab;

		public bool AllowForecasting => m_AllowForecasting;

		public bool DisableDefaultShippingOnOptions => m_DisableDefaultShippingOnOptions;

		public bool AllowImportExportOnQuotes => m_AllowImportExportOnQuotes;
		public bool ShowUserManagementAddButton => m_ShowUserManagementAddButton;
		public bool ShowUserManagementDeleteButton => m_ShowUserManagementDeleteButton;
		public bool UserInfoShowCompanyTab => m_UserInfoShowCompanyTab;
		public bool UseWindowStoreFunctionality => m_UseWindowStoreFunctionality;
		public bool UseBusinessSegmentFunctionality => m_UseBusinessSegmentFunctionality;
		public bool UseCommissionSplitFunctionality => m_UseCommissionSplitFunctionality;
		/// <summary>
		/// The property name differs from its field, m_iCommissionSplitSalesReps, so tracing this
		/// value needs both names.
		/// </summary>
		public int MaxCommissionSplitSalesReps => m_iCommissionSplitSalesReps;
		public bool PullContactShippingAddressByDefault => m_PullContactShippingAddressByDefault;

		public bool EnablePostalCodeValidation => m_EnablePostalCodeValidation;

		/// <summary>
		/// A separate flag from EnablePostalCodeValidation above, read from its own field; the two
		/// are not combined in this class.
		/// </summary>
		public bool AlwaysValidatePostalCodes => m_bAlwaysValidatePostalCodes;

		public string NewContactWizardSearchMessage { get; private set; }
		public string EditContactWizardSearchMessage { get; private set; }

		public bool ShowJobInfoTab => m_ShowJobInfoTab;

		public bool ShowSoldToCommentsTab => m_ShowSoldToCommentsTab;

		#endregion Application Configuration Data Member Declarations

		#endregion Member Declarations
	}
}
