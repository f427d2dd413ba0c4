-- The local database's tables and columns that the local data access's quote, user, security, stock unit, print header, configurator version,
-- licence, A/B test, dealer vendor and view SQL names (SQLite; clsDataAccess creates a missing .db3 file from it). Types: GUID for IDs that the code reads as Guid, INT for
-- the values it reads as Int32, BIT for flags it reads as bool, REAL for prices, DATETIME for dates, TEXT otherwise.
CREATE TABLE Quotes (
    QuoteID GUID PRIMARY KEY NOT NULL,
    UserID GUID, ClientID GUID, ContactID GUID, TwoStepCompanyID GUID, ProjectID INT, CurrencyID INT, Locked GUID,
    QuoteName TEXT, ProjectName TEXT, QuoteNumber TEXT, PONumber TEXT, SalesRepCode TEXT, IntegrationID TEXT,
    Opportunity TEXT, Field1 TEXT,
    Status INT, QuoteLocation INT, QuoteType INT, ChildType INT, ErrorStatus INT, FlagStatus INT, Dirty INT,
    ReadOnly INT, MarkedForDeletion BIT, HasChildQuotes INT, HasNoManufacturerLines INT, HasLinesThatHaveNotBeenOrdered INT, IsInvoiced INT,
    AllLinesPastLRD BIT, QuoteShell INT, PartialDataOnly INT, ManufacturingStatus INT, WorkflowQueueStatus INT,
    UploadTryCount INT, QueuedForBackGroundProcess INT, QueuedForBackGroundProcessUser GUID, WBCCategories INT, TabletQuoteType INT,
    TotalDealerPrice REAL, TotalTwoStepPrice REAL, TotalCustomerPrice REAL,
    CreationDate DATETIME, LastServerUpdate DATETIME, BookDate DATETIME, EarliestLRD DATETIME, FollowUpDate DATETIME,
    SiteMeasurementDate DATETIME,
    ContactName TEXT, JobName TEXT, JobName2 TEXT, JobAddress TEXT, JobAddress2 TEXT, JobCity TEXT, JobState TEXT,
    JobZip TEXT, JobPhone TEXT, JobBusinessPhone TEXT, JobBusinessPhone2 TEXT, JobMobilePhone TEXT, JobMobilePhone2 TEXT
);
CREATE TABLE QuotesToQuotes (
    ParentQuoteID GUID NOT NULL, ChildQuoteID GUID NOT NULL, Comment TEXT, ParentQuoteNumber TEXT, ChildQuoteNumber TEXT,
    ChildType INT, PRIMARY KEY (ParentQuoteID, ChildQuoteID)
);
CREATE TABLE QuotePreferences (QuoteID GUID NOT NULL, Name TEXT, QuestionAnswerName TEXT, QuestionAnswerValue TEXT);
CREATE TABLE UserRecentQuotes (
    QuotationID GUID NOT NULL, UserID GUID NOT NULL, LastUpdate DATETIME, OpenForManufacturer INT,
    PRIMARY KEY (QuotationID, UserID)
);
CREATE TABLE LineItemMaster (
    LineItemMasterID GUID PRIMARY KEY NOT NULL, QuoteID GUID, HashCode TEXT, HashCodeNoLineItemNumbers TEXT,
    HashCodeLineItemNumbers TEXT
);
CREATE TABLE Users (
    UserID GUID PRIMARY KEY NOT NULL, GroupID GUID, EULAVersion INT, UserName TEXT, UserNameEnc TEXT, UserPasswordEnc TEXT, SecurityXML TEXT,
    UserPassword TEXT, UserValidationEnc TEXT, Salt BLOB, HashedPassword BLOB, SecurityLevel INT, Manufacturer INT,
    QuoteHeaderConfig TEXT, Projects TEXT, UserLastUpdated DATETIME, LastServerLogin DATETIME, PasswordExpirationDate DATETIME,
    MinMarkupPct REAL, MaxMarkupPct REAL, MinMarkupAmt REAL, MaxMarkupAmt REAL, TwoStepMarkupAmt REAL, TwoStepMarkupPct REAL,
    TwoStep BIT, MarkupDisplayType INT, SalesRepID GUID, WindowStoreDefaultID INT, BusinessSegmentDefaultID INT,
    ClientDefaultID GUID, ContactID GUID, RemoteSQLServerID INT, UserContext INT, ManufacturerRestrictedClients INT,
    Email TEXT, FullName TEXT, CellPhone TEXT, Custom6 TEXT, IntegrationID TEXT, CacheDataOptions TEXT, PerformanceProfile TEXT,
    CompanyName TEXT, CompanyAddress1 TEXT, CompanyAddress2 TEXT, CompanyAddress3 TEXT, CompanyCity TEXT, CompanyState TEXT,
    CompanyZip TEXT, CompanyPhone TEXT, CompanyFax TEXT, CompanyEmail TEXT, PrintHeaderLastUpdated DATETIME,
    LastMsgOfTheDayUpdated DATETIME, TitleBarColor INT, ActiveButtonColor INT, TitleBarLogo TEXT, WatermarkLogo TEXT
);
CREATE TABLE MachineID (MID GUID, HasMachineCheckFile BIT, LastTimeStamp TEXT);
CREATE TABLE UsersToSalesRep (UserID GUID NOT NULL, SalesRepID GUID NOT NULL, PRIMARY KEY (UserID, SalesRepID));
CREATE TABLE UsersToBrands (UserID GUID NOT NULL, BrandID INT NOT NULL, PRIMARY KEY (UserID, BrandID));
CREATE TABLE Groups (
    GroupID GUID PRIMARY KEY NOT NULL, GroupName TEXT, GroupDescription TEXT, GroupSecurityXML TEXT, GroupSecurityLevel INT
);
CREATE TABLE UsersToTwoStepCompanies (
    UserID GUID NOT NULL, TwoStepCompanyID GUID NOT NULL, IsDefault BIT, TwoStepMarkupAmt REAL, TwoStepMarkupPct REAL,
    PRIMARY KEY (UserID, TwoStepCompanyID)
);
CREATE TABLE Clients (
    ClientID GUID PRIMARY KEY NOT NULL, ClientName TEXT, IntegrationID TEXT, Status INT, ClientSecurityXML TEXT, BillName TEXT, BillTo TEXT,
    BillAddress1 TEXT, BillAddress2 TEXT, BillAddress3 TEXT, BillCity TEXT, BillState TEXT, BillZip TEXT, BillPhone TEXT, BillMobilePhone TEXT,
    BillFax TEXT, BillCounty TEXT, BillCountry TEXT, IntegrationID3 TEXT, ExtraData TEXT, Comment TEXT, MinMarkupPct REAL, MaxMarkupPct REAL,
    MinMarkupAmt REAL, MaxMarkupAmt REAL, Tax1 REAL, Tax2 REAL, TaxID TEXT, ClientTerms TEXT, CreditHold INT, CreditLimit REAL,
    HasCreditLimit BIT, ProductionPriority INT, TaxExempt INT, DefaultSalesRep GUID, FulfillmentType INT, ContactName TEXT,
    DefaultShipAddressID GUID, RouteCode TEXT, DropNumber TEXT, ShipZone TEXT, NeedsAttention INT, OrderAckType INT, MarkupType INT,
    CurrencyCode TEXT, ExtraField1 TEXT, ExtraField2 TEXT, ExtraField3 TEXT, ExtraField4 TEXT, ExtraField5 TEXT, ExtraField6 TEXT, ExtraField7 TEXT, ExtraField8 TEXT, ExtraField9 TEXT,
    ExtraField10 TEXT, ExtraField11 TEXT, ExtraField12 TEXT, ExtraField13 TEXT, ExtraField14 TEXT, ExtraField15 TEXT, ExtraField16 TEXT, ExtraField17 TEXT, ExtraField18 TEXT,
    ExtraField19 TEXT, ExtraField20 TEXT, ExtraField21 TEXT, ExtraField22 TEXT, ExtraField23 TEXT, ExtraField24 TEXT, ExtraField25 TEXT, ExtraFieldLarge TEXT, ClientTaxCodeID INT,
    ProposalTermsConditions TEXT, ContractTermsConditions TEXT, ManufacturerWarranty TEXT, ClientWarranty TEXT, Freight REAL, PORequired INT,
    Installation INT, CustomUpcharge REAL, FENMEROExternalClientSearchUpdate DATETIME, DealerClientType INT, CurrencyID INT,
    SalesTerritoryID INT, Email TEXT, LastPricingUpdate DATETIME, QuoteClientMarkupSetupChargePct REAL, ReleaseScreensOption INT,
    CreditBalance REAL, RequiresRetention BIT, DefaultRetentionPct REAL, DefaultHeldItemDeliveryMethod INT, RetentionBillDateTimespan INT,
    RequireQuoteVerification BIT, OrderIntegrationAssembly TEXT, OrderIntegrationCaption TEXT, OrderIntegrationClass TEXT, TwoStep BIT,
    RetailExtendedWarranty TEXT, EligibleForExtendedWarranty BIT, LastClientSync DATETIME
);
CREATE TABLE ClientsToReports (ReportID GUID NOT NULL, ClientID GUID NOT NULL);
CREATE TABLE UsersToClients (UserID GUID NOT NULL, ClientID GUID NOT NULL, PRIMARY KEY (UserID, ClientID));
CREATE TABLE Configurators (
    ConfiguratorID GUID PRIMARY KEY NOT NULL, ConfiguratorType INT, ConfiguratorName TEXT, AssemblyName TEXT,
    ClassName TEXT, SecondaryClassName TEXT, LastUpdateCheck DATETIME, TTL INT,
    PrefLastUpdated DATETIME, GCLastUpdated DATETIME, GCSLastUpdated DATETIME,
    CurrentVersion GUID, SecondaryConfiguratorName TEXT, Preferences TEXT, GlobalChanges TEXT, GlobalChangesSeries TEXT, fldOrder INT
);
CREATE TABLE Brands (BrandID INT PRIMARY KEY NOT NULL, DisplayName TEXT, BrandStatus INT, PKVendorBackendName TEXT, ProductTreeImageLocation TEXT);
CREATE TABLE StockUnits (
    ID INT PRIMARY KEY NOT NULL, MigrationID GUID, SKUNumber TEXT, ClientID GUID, StockUnitLevel INT, ConfiguratorType INT,
    BrandID INT, PKVendorID INT, Token TEXT, OriginalDescription TEXT, OverrideDescription TEXT, IntegrationID TEXT,
    UnitConfigurationComp BLOB, UnitConfigHashCode TEXT, UnitConfigHashCodeCheckDigit INT, Notes TEXT, ReferenceDrawing TEXT,
    LastModified DATETIME, EffectiveFrom DATETIME, EffectiveTo DATETIME, StockUnitStatus INT, Deleted BIT
);
CREATE TABLE StockUnitVersions (SKUID INT PRIMARY KEY NOT NULL, Version INT);
CREATE TABLE StockUnitsToStockUnits (ParentSKUID INT NOT NULL, ChildSKUID INT NOT NULL, LineNumber INT, Deleted BIT);
CREATE TABLE StockUnitPricing (
    ID INT PRIMARY KEY NOT NULL, SKUID INT, ChildClientID GUID, EffectiveFrom DATETIME, EffectiveTo DATETIME,
    OverrideDealerPrice REAL, Deleted BIT
);
CREATE TABLE StockUnitPriceModActions (
    ID INT PRIMARY KEY NOT NULL, StockUnitPricingID INT, ModName TEXT, ModOrder INT, Action INT, ActionAmount REAL, Deleted BIT
);
CREATE TABLE StockUnitHashes (SKUID INT NOT NULL, HashingMethod INT, HashCode TEXT, Checksum INT, Deleted BIT);
CREATE TABLE MessageQueue (
    MessageID GUID PRIMARY KEY NOT NULL, UserID GUID, QuoteID GUID, MessageText TEXT, MessageDate DATETIME,
    MessageName TEXT, BackGroundProcessing BIT, DisplayMessageToUser BIT, ProcessingFinished BIT, MessageRead BIT,
    ErrorOccurred BIT, LocallyIssued BIT, ReasonForLocalDL INT, OverWriteLocalQuote BIT, Priority INT
);
CREATE TABLE MessageQueueProcessingErrors (MessageID GUID NOT NULL, ErrorMessage TEXT);
CREATE TABLE Versions (
    VersionID GUID PRIMARY KEY NOT NULL, ConfiguratorID GUID, Version INT, WorkingPath TEXT, PKVersion INT, PKType INT,
    LocalDataAccessType INT, IncrementalPKType INT, CompiledPKDLLType INT, LastAccessed DATETIME
);
CREATE TABLE SynchronizedPKBrandVersionInfo (ConfiguratorType INT, PKVersion INT, BrandID INT, IsTransformationRelease BIT, DateReleased DATETIME);
CREATE TABLE QuotePrintHeaders (QuotePrintHeaderID GUID PRIMARY KEY NOT NULL, HeaderName TEXT, AddressInfo TEXT, ImageHashCode TEXT);
CREATE TABLE QuoteHeaderImages (ImageHashCode TEXT PRIMARY KEY NOT NULL, ImageComp BLOB);
CREATE TABLE UsersToQuotePrintHeaders (
    UserID GUID NOT NULL, QuotePrintHeaderID GUID NOT NULL, IsDefault BIT, AssignedBy INT, AssignedUserID GUID,
    PRIMARY KEY (UserID, QuotePrintHeaderID)
);
CREATE TABLE TranslatedPrefsAndGCs (
    ConfiguratorID GUID NOT NULL, LCID INT NOT NULL, Preferences TEXT, GlobalChanges TEXT, PRIMARY KEY (ConfiguratorID, LCID)
);
CREATE TABLE Applications (ApplicationID GUID PRIMARY KEY NOT NULL, Name TEXT);
CREATE TABLE Licenses (LicenseID INT PRIMARY KEY NOT NULL, ApplicationID GUID);
CREATE TABLE ClientsToLicenses (ClientID GUID NOT NULL, LicenseID INT NOT NULL, PRIMARY KEY (ClientID, LicenseID));
CREATE TABLE PKVendors (ID INT PRIMARY KEY NOT NULL, BackendName TEXT, VendorStatus INT, UsesClientDatabase BIT);
CREATE TABLE ABTestDefinitions (
    TestCode TEXT PRIMARY KEY NOT NULL, Status INT, ActionCode TEXT, StartDate DATETIME, EndDate DATETIME, TestDefinition TEXT,
    LastUpdated DATETIME
);
CREATE TABLE DealerVendors (ID INT PRIMARY KEY NOT NULL, Name TEXT, VendorType INT, IconComp BLOB, Status INT);
CREATE TABLE DealerVendorsToUsers (
    DealerVendorID INT NOT NULL, UserID GUID NOT NULL, UserNameEnc TEXT, UserPasswordEnc TEXT, InstallLocation TEXT,
    EnableCaching BIT, CachePriority INT, PRIMARY KEY (DealerVendorID, UserID)
);
CREATE TABLE DealerVendorProcesses (DealerVendorID INT NOT NULL, StartTime DATETIME, ProcessID INT NOT NULL);
CREATE TABLE CenterpointView (
    ViewID INT PRIMARY KEY NOT NULL, Name TEXT, Description TEXT, Type INT, IsDefault BIT, GroupChildren BIT, DefinitionXML TEXT
);
-- The login synchronisation's tables: what 106's SQL deletes from, reads and writes when a login synchronises the user.
CREATE TABLE AccessoryManagement (
    AccessoryManagementID GUID, Code TEXT, Description TEXT, OrderBy INT, Security TEXT, LastUpdated DATETIME, Deleted BIT
);
CREATE TABLE AttributeSignOffDisclaimer (Disclaimer TEXT);
CREATE TABLE BrandVersionFilteringRules (
    RuleID INT PRIMARY KEY NOT NULL, BrandId INT, BrandVersion INT, RuleType INT, StartDate DATETIME, EndDate DATETIME, AllClients BIT
);
CREATE TABLE BrandVersionFilteringRulesToClientGroupings (RuleID INT NOT NULL, ClientGroupingID GUID NOT NULL);
CREATE TABLE BrandVersionFilteringRulesToClients (RuleID INT NOT NULL, ClientID GUID NOT NULL);
CREATE TABLE BusinessSegments (ID GUID, Name TEXT, Code TEXT, IsDefault BIT, SecuritySetting TEXT);
CREATE TABLE ClientContacts (
    ClientContactID GUID PRIMARY KEY NOT NULL, Name TEXT, Role TEXT, FaxNumber TEXT, PhoneNumber TEXT, EmailAddress TEXT,
    SendOrderAckToThisFax BIT, MobilePhoneNumber TEXT
);
CREATE TABLE ClientDisclaimers (disclaimer TEXT, ID GUID, title TEXT, clientid GUID, isdefault BIT, UserID GUID);
CREATE TABLE ClientDiscountEffectiveDates (
    DiscountID GUID, Value REAL, PresetDiscountID GUID, StartDate DATETIME, EndDate DATETIME, LastUpdated DATETIME, ClientID GUID
);
CREATE TABLE ClientGroupings (
    ClientGroupingID GUID, GroupBackendName TEXT, GroupType INT, IntegrationID TEXT, IntegrationID2 TEXT
);
CREATE TABLE ClientNotes (ID GUID, ClientID GUID, NoteType INT, EntryDate DATETIME, ExtraField1 TEXT, ClientNote BLOB);
CREATE TABLE ClientNoteTypes (ID GUID, Name TEXT, NoteType INT);
CREATE TABLE ClientPreferences (
    ClientID GUID, PreferencesXmlComp BLOB, MarginAmt REAL, MarginPct REAL, Tax1 REAL, Tax2 REAL, FreightAmt REAL,
    FreightPct REAL, FreightTaxable BIT, LaborAmt REAL, LaborPct REAL, LaborTaxable BIT, Disclaimer TEXT, PricingProfileID INT
);
CREATE TABLE ClientShipAddrDiscountEffectiveDates (
    DiscountID GUID, Value REAL, PresetDiscountID GUID, StartDate DATETIME, EndDate DATETIME, LastUpdated DATETIME,
    ClientShipAddrID GUID
);
CREATE TABLE ClientShippingAddressesToClientContacts (ClientShippingAddressID GUID NOT NULL, ClientContactID GUID NOT NULL);
CREATE TABLE ClientShippingAddrToShipMethod (ClientShipAddrID GUID, ShippingMethodID GUID, defaultfob TEXT);
CREATE TABLE ClientsShipAddresses (
    ID GUID PRIMARY KEY NOT NULL, ClientID GUID, Name TEXT, Address1 TEXT, Address2 TEXT, Address3 TEXT, City TEXT, County TEXT,
    State TEXT, Zip TEXT, Country TEXT, Phone TEXT, MobilePhone TEXT, Fax TEXT, Email TEXT, IntergrationID TEXT, ExtraData TEXT,
    Comment TEXT, ShipZone TEXT, ShipLeadTime INT, ContactName TEXT, RouteCode TEXT, DropNumber TEXT, Status INT, Tax1 REAL,
    Tax2 REAL, TaxID TEXT, ClientTaxCodeID INT, ShipMonday INT, ShipTuesday INT, ShipWenesday INT, ShipThursday INT,
    ShipFriday INT, ShipSaturday INT, ShipSunday INT, DefaultShipAddress INT, ShippingBranchID GUID, DefaultShippingMethodID GUID,
    TerritoryID GUID, PayTermsID GUID, PriceAdjustmentPct REAL, TwoStep BIT, ExtraField1 TEXT, ExtraField2 TEXT, ExtraField3 TEXT,
    ExtraField4 TEXT, ExtraField5 TEXT
);
CREATE TABLE ClientsShipAddressesToPKVendorClientsShipAddresses (
    PKVendorID INT, PKVendorClientShipAddressID GUID, ClientShipAddressID GUID
);
CREATE TABLE ClientsTaxCodes (
    ID GUID, Name TEXT, City TEXT, County TEXT, State TEXT, CityRate REAL, StateRate REAL, CountyRate REAL, OtherRate REAL,
    TaxExemptType INT, CityGroup INT, StateGroup INT, CountyGroup INT, OtherGroup INT, ShippingTaxableDefault INT,
    HandlingTaxableDefault INT, MiscTaxableDefault INT, GroupOneName TEXT, GroupTwoName TEXT, GroupTwoMultiplicative BIT,
    SurtaxRate REAL, SurtaxLimit REAL
);
CREATE TABLE ClientsToBrands (ClientID GUID, BrandID INT, UserID GUID, BrandStatus INT);
CREATE TABLE ClientsToClientContacts (ClientID GUID NOT NULL, ClientContactID GUID NOT NULL);
CREATE TABLE ClientsToClientGroupings (ClientID GUID NOT NULL, ClientGroupingID GUID NOT NULL);
CREATE TABLE ClientsToClients (ClientID GUID NOT NULL, ChildClientID GUID NOT NULL);
CREATE TABLE ClientsToCustomerListPriceCodes (ClientID GUID NOT NULL, DiscountCodeID INT NOT NULL, Percentage REAL);
CREATE TABLE ClientsToDiscountCodes (ClientID GUID NOT NULL, DiscountCodeID INT NOT NULL, Percentage REAL);
CREATE TABLE ClientsToInstallers (
    ClientID GUID, InstallerID GUID, Charge REAL, CustomerCharge REAL, ManufacturerCharge REAL, InstallerType INT
);
CREATE TABLE ClientsToPayTerms (PayTermsID GUID, ClientID GUID, ExtraField1 TEXT, SalesRepID GUID);
CREATE TABLE ClientsToPKVendorClients (PKVendorID INT, PKVendorClientID GUID, ClientID GUID);
CREATE TABLE ClientsToPriceBooks (
    PriceBookID GUID, ClientID GUID, StartDate DATETIME, EndDate DATETIME, RestrictByClient BIT, IsDefault BIT
);
CREATE TABLE ClientsToSalesRep (ClientID GUID, SalesRepID GUID, ExtraField1 TEXT);
CREATE TABLE ClientsToWarranties (WarrantyID GUID, ClientID GUID);
CREATE TABLE CustomerPriceItemClients (CustomerPriceItemID GUID, ClientID GUID);
CREATE TABLE CustomerPriceItemDiscountCodes (CustomerPriceItemID GUID, DiscountCodeID GUID, Value REAL);
CREATE TABLE CustomerPriceItems (
    ID GUID, Description TEXT, StartDate DATETIME, EndDate DATETIME, Type INT, Promotional BIT, Exclusive BIT, Status INT,
    LastUpdated DATETIME, BrandID INT, TieredThresholdValue REAL, TieredThresholdType INT, TieredDiscountValue REAL,
    TieredDiscountType INT, AutoApply BIT
);
CREATE TABLE CustomerPriceItemsTranslations (LCID INT, ID GUID, Description TEXT);
CREATE TABLE CustomLineTypes (ID INT, Name TEXT, AllowNegative INT);
CREATE TABLE CustomSetupCharges (
    ID GUID, Name TEXT, Description TEXT, ListPrice REAL, DealerPrice REAL, CustomSetupChargeType INT, Active BIT, Deleted BIT,
    DealerTaxable INT
);
CREATE TABLE DealerCustomerPaymentTerms (
    PaymentTermsID INT, PaymentTermCode TEXT, PaymentTermDesc TEXT, StdFlag INT, DueType INT, DueValue TEXT, DiscountType INT,
    DiscountValue TEXT, DiscountAmtType INT, DiscountAmtValue REAL, PrePaid BIT
);
CREATE TABLE DealerCustomerPaymentTermsList (ClientID GUID NOT NULL, PaymentTermsID INT NOT NULL);
CREATE TABLE DeferredConversions (ID INT PRIMARY KEY NOT NULL, Name TEXT, Completed INT);
CREATE TABLE DiscountBuckets (
    DiscountBucketID INT PRIMARY KEY NOT NULL, Name TEXT, DiscountID GUID, TreeID INT, DiscountPercent REAL, LowThreshold REAL,
    HighThreshold REAL, Priority INT, StartDate DATETIME, EndDate DATETIME
);
CREATE TABLE Discounts (DiscountID GUID PRIMARY KEY NOT NULL, DiscountName TEXT, Description TEXT);
CREATE TABLE Discounts2Clients (ClientID GUID NOT NULL, DiscountID GUID NOT NULL, DiscountPercent REAL, Token TEXT);
CREATE TABLE Discounts2ClientsShipAddresses (ClientShipAddressID GUID, DiscountID GUID, DiscountPercent REAL, Token TEXT);
CREATE TABLE DiscountsTranslations (DiscountName TEXT, Description TEXT, DiscountID GUID, LCID INT);
CREATE TABLE EnvironmentInfo (ParadigmID GUID);
CREATE TABLE ExcludedDates (ID GUID, ExcludedDay DATETIME);
CREATE TABLE Favorites (
    FavoriteID INT, UserID GUID, ClientID GUID, BrandID INT, Name TEXT, Description TEXT, LastUpdated DATETIME,
    UnitConfigHashCode TEXT, UnitConfigHashCheckDigit INT, UnitDrawingHashCode TEXT, UnitDrawingHashCheckDigit INT
);
CREATE TABLE GlobalSettings (SettingName TEXT, SettingValue TEXT);
CREATE TABLE HeldItemTypes (HeldItemTypeID INT, Name TEXT, Inactive BIT);
CREATE TABLE InstallationCategories (ID INT PRIMARY KEY NOT NULL, CategoryName TEXT, LicenseID INT, ClientID GUID);
CREATE TABLE InstallationChargesV2 (
    InstallationChargeID INT, CategoryID INT, ChargeName TEXT, DealerChargeType INT, DealerMaterialType INT,
    DealerMaterialPrice REAL, DealerMaterialPercent REAL, DealerMaterialUsesChargeQty BIT, DealerLaborType INT,
    DealerLaborPrice REAL, DealerLaborPercent REAL, DealerLaborUsesChargeQty BIT, DealerQuantityType INT,
    DealerChargeQuantity REAL, DealerApplyMarkupsDiscounts BIT, DealerTaxSelection INT, CustomerChargeType INT,
    CustomerMaterialType INT, CustomerMaterialPrice REAL, CustomerMaterialPercent REAL, CustomerMaterialUsesChargeQty BIT,
    CustomerLaborType INT, CustomerLaborPrice REAL, CustomerLaborPercent REAL, CustomerLaborUsesChargeQty BIT,
    CustomerQuantityType INT, CustomerChargeQuantity REAL, CustomerApplyMarkupsDiscounts BIT, CustomerTaxSelection INT
);
CREATE TABLE InstallationRanges (
    ChargeID INT, RangeType INT, MinimumBound REAL, MaximumBound REAL, DealerPrice REAL, CustomerPrice REAL
);
CREATE TABLE LeadTimeCodes (ID GUID, Code TEXT, Description TEXT, LeadTime INT, Type INT);
CREATE TABLE LocalSynchronizationTables (LastModified DATETIME, TypeID INT);
CREATE TABLE MessageOfTheDay (
    ID GUID, Title TEXT, Contents TEXT, Priority INT, DateCreated DATETIME, LastUpdated DATETIME, Format INT, Acknowledgeable BIT
);
CREATE TABLE MessageOfTheDayToApplications (MessageID GUID, ApplicationID GUID, Name TEXT);
CREATE TABLE MessageOfTheDayToBrand (MessageID GUID, BrandID INT);
CREATE TABLE OrderTypes (
    ID INT PRIMARY KEY NOT NULL, OrderTypeID INT, Name TEXT, IsDefault BIT, HardcodedType INT, SecuritySetting TEXT, RequiresRetention BIT
);
CREATE TABLE PayTerms (
    PayTermsID GUID, PayTermsCode TEXT, Terms TEXT, Abbrev TEXT, DiscountPct REAL, DiscountDay INT, InvoiceDay INT,
    AlwaysVisible BIT, Notes TEXT, SalesRepID GUID
);
CREATE TABLE PresentationFiles (ID GUID PRIMARY KEY NOT NULL, FileExtension TEXT, Date DATETIME, FileName TEXT, Description TEXT);
CREATE TABLE PriceBooks (
    RestrictByClient BIT, ClientID GUID, StartDate DATETIME, EndDate DATETIME, ID GUID, BookName TEXT, BackendName TEXT
);
CREATE TABLE PricingProfileAssociations (ProfileID INT, AssociationID GUID, AssociationType INT, UserID GUID);
CREATE TABLE PricingProfiles (
    ProfileID INT PRIMARY KEY NOT NULL, Name TEXT, StartDate DATETIME, EndDate DATETIME, MarkupType INT, PreferencesXMLComp BLOB
);
CREATE TABLE ProductGroupsToShippingBranches (ShippingBranchId GUID, ProductGroupName TEXT);
CREATE TABLE ProductTreeOverlayImageRules (
    TreeNodeID GUID, TreeNodeType INT, BrandID INT, ImageID GUID, StartDate DATETIME, EndDate DATETIME
);
CREATE TABLE ProductTreeOverlayImages (ID GUID, ImageLocation TEXT);
CREATE TABLE ProductTypes (ProductTypeID INT, Name TEXT);
CREATE TABLE ProjectsAnswers (QuestionID INT, AnswerID INT, AnswerValue TEXT, Deleted INT);
CREATE TABLE ProjectsQuestions (
    QuestionID INT, DisplayOrder INT, DisplayName TEXT, ReadOnly INT, QuestionType INT, BusinessSegment INT, Required INT,
    Deleted INT
);
CREATE TABLE PromotionClientDiscountOverrides (PromotionID INT, ClientID GUID, DiscountID GUID, DiscountPercentage REAL);
CREATE TABLE Promotions (
    ID INT PRIMARY KEY NOT NULL, Name TEXT, Description TEXT, StartDate DATETIME, StopDate DATETIME, LastUpdated DATETIME, BackendName TEXT,
    SelectedOnQuoteHeader INT, Deleted INT
);
CREATE TABLE PromotionsToClients (PromotionID INT NOT NULL, ClientID GUID NOT NULL);
CREATE TABLE PromotionsToDiscounts (PromotionID INT NOT NULL, DiscountID GUID NOT NULL, DiscountPercentage REAL);
CREATE TABLE QuoteHeaderExpandableFields (
    IsDeactivated BIT, IsExternalOnly BIT, IsInternalOnly BIT, ID GUID, FieldValue TEXT, Description TEXT
);
CREATE TABLE ReasonCodes (
    IsActive INT, Deleted BIT, AllowOnCreditMemo INT, AllowOnReturns INT, AllowOnOrderEntry INT, AllowOnService INT, ID GUID,
    Code TEXT, Description TEXT, StartDate DATETIME, EndDate DATETIME, DiscountPct REAL, DiscountType INT, MfgDateRequired INT,
    ReferenceRequired INT, GLCode TEXT, CommentRequired INT
);
CREATE TABLE ResponsibilityCodes (
    ID GUID, Code TEXT, Description TEXT, StartDate DATETIME, EndDate DATETIME, AllowOnOrderMgmt INT
);
CREATE TABLE SalesRep (SalesRepCode TEXT, RepName TEXT, Notes TEXT, ExtraData TEXT, UserID GUID, Active BIT, SalesRepID GUID);
CREATE TABLE SalesTerritories (Name TEXT, ID GUID);
CREATE TABLE ShippingBranch (ShippingBranchID GUID, Name TEXT);
CREATE TABLE ShippingMethods (ShippingMethodID GUID);
CREATE TABLE ShippingZone (ShippingZoneID GUID PRIMARY KEY NOT NULL, Name TEXT, Notes TEXT, IntegrationID TEXT);
CREATE TABLE SystemPricingSettings (MinMarkupPct REAL, MaxMarkupPct REAL, MinMarkupAmt REAL, MaxMarkupAmt REAL);
CREATE TABLE TaxCode2 (
    TaxCodeID INT, Active BIT, GroupCode TEXT, Code TEXT, BasisCode TEXT, Type INT, Deleted BIT, Description TEXT, MustTax BIT
);
CREATE TABLE TaxCodeClient2 (TaxCodeID INT, ClientID GUID, DisplayTaxCode TEXT);
CREATE TABLE TaxCodeGroup2 (TaxCodeID INT, SeqNum INT, LastModified DATETIME, Deleted BIT, ChildCodeID INT);
CREATE TABLE TaxCodeSchedule2 (
    TaxCodeID INT, Deleted BIT, StartDate DATETIME, EndDate DATETIME, EndDol REAL, Rate REAL, LastModified DATETIME,
    StartDol REAL
);
CREATE TABLE Templates (TemplateID INT, TemplateName TEXT, TemplateDescription TEXT, Active BIT, QuoteID GUID, ClientID GUID);
CREATE TABLE TouchTimes (TouchTimeID INT PRIMARY KEY NOT NULL, TouchTime INT, LicenseID INT);
CREATE TABLE TouchTimeComponents (ID INT PRIMARY KEY NOT NULL, Code TEXT, Name TEXT, Description TEXT, LicenseID INT);
CREATE TABLE TouchTimeServices (ID INT PRIMARY KEY NOT NULL, Code TEXT, Name TEXT, Description TEXT, LicenseID INT);
CREATE TABLE TouchTimeProblems (ID INT PRIMARY KEY NOT NULL, Code TEXT, Name TEXT, Description TEXT, LicenseID INT);
CREATE TABLE TouchTimeRelationships (
    TouchTimeComponentID INT, TouchTimeServiceID INT, TouchTimeProblemID INT, TouchTimeID INT, LicenseID INT
);
CREATE TABLE TouchTimePricing (
    CrewSize INT, RateType INT, Rate REAL, TimeInterval INT, MinChargeFactor INT, MinChargeCutoff INT, LicenseID INT
);
CREATE TABLE TrainingAreas (AreaID INT, CustomAreaID INT, Name TEXT, Code TEXT, SortOrder INT, Status INT);
CREATE TABLE TrainingGroups (
    AreaID INT, CustomAreaID INT, GroupID INT, CustomGroupID INT, Name TEXT, SortOrder INT, Status INT
);
CREATE TABLE TrainingLinks (
    GroupID INT, CustomGroupID INT, LinkID INT, CustomLinkID INT, Name TEXT, Link TEXT, SortOrder INT, Status INT
);
CREATE TABLE TwoStepCompany (
    companyid GUID, ClientID GUID, CompanyName TEXT, CompanyAddress1 TEXT, CompanyAddress2 TEXT, CompanyAddress3 TEXT,
    CompanyCity TEXT, CompanyState TEXT, CompanyFax TEXT, CompanyPhone TEXT, CompanyZip TEXT, CompanyEmail TEXT,
    CompanyCountry TEXT, IntegrationID2 TEXT, MarkupType INT, MarkupPriceType INT, PresetMarkupAmount REAL,
    PresetMarkupPercentage REAL, MinMarkupAmount TEXT, MinMarkupPercentage TEXT, MaxMarkupAmount TEXT, MaxMarkupPercentage TEXT,
    TwoStepMarkupAmt REAL, TwoStepMarkupPct REAL, IntegrationID TEXT
);
CREATE TABLE TwoStepCompanyDiscounts (TwoStepCompanyID GUID, DiscountID GUID, DiscountPercentage REAL, ClientID GUID);
CREATE TABLE UsersToBusinessSegments (UserID GUID, BusinessSegmentID GUID);
CREATE TABLE UsersToCustomerListPriceCodes (UserID GUID NOT NULL, DiscountCodeID INT NOT NULL, Percentage REAL);
CREATE TABLE UsersToDiscountCodes (UserID GUID NOT NULL, DiscountCodeID INT NOT NULL, Percentage REAL);
CREATE TABLE UsersToPresentations (PresentationID GUID, UserID GUID);
CREATE TABLE UserToAcknowledgedMOTD (MOTDID GUID, UserID GUID);
CREATE TABLE Warranties (WarrantyID GUID, Name TEXT, Code TEXT, ForAllClients BIT, Deleted BIT);
CREATE TABLE WarrantyLengths (
    WarrantyLengthID GUID, WarrantyID GUID, StartDate DATETIME, StopDate DATETIME, Length INT, Status INT, Deleted BIT
);
CREATE TABLE WorkflowGroup (ID GUID, Name TEXT, Security TEXT);
CREATE TABLE WorkflowGroups (GroupID GUID, Name TEXT, SecuritySetting TEXT, Color INT, Description TEXT);
CREATE TABLE WorkflowGroupToWorkflowStatuses (WorkflowID GUID, WorkflowStatusID GUID);
CREATE TABLE WorkflowStatuses (type INT, ID GUID, Name TEXT, StatusOrder INT);
CREATE TABLE WorkflowUnavailableDates (LicenseID INT, DateOut DATETIME);
-- What the project list's, new quote's and contact's SQL reads and writes: the client columns a quote's save reads, projects, contacts.
ALTER TABLE Clients ADD COLUMN UseCustomerListPriceCodes BIT;
ALTER TABLE Clients ADD COLUMN IntegrationID2 TEXT;
CREATE TABLE Projects (
    ProjectID INT PRIMARY KEY NOT NULL, ProjectName TEXT, PriceOnTable REAL, GainedEntry INT, HashCode TEXT, LastServerUpdate DATETIME,
    GainedEntryDate DATETIME, OpportunityID TEXT
);
CREATE TABLE Contacts (
    ClientID GUID PRIMARY KEY NOT NULL, UserID GUID, ShipName TEXT, ShipAddr1 TEXT, ShipAddr2 TEXT, ShipCity TEXT, ShipZip TEXT, ShipState TEXT,
    ShipPhone TEXT, ShipFax TEXT, ShipCustomerInfo TEXT, BillName TEXT, BillAddr1 TEXT, BillAddr2 TEXT, BillCity TEXT, BillZip TEXT,
    BillState TEXT, BillPhone TEXT, BillFax TEXT, BillCustomerInfo TEXT, Tax1 REAL, Tax2 REAL, BillingAsShip INT, IntegrationID TEXT,
    HavePreferences INT, Disclaimer TEXT, Lot TEXT, ShipCountry TEXT, BillCountry TEXT, ShipCounty TEXT, BillCounty TEXT, Synced INT,
    ShipPaymentTerm TEXT, CreditHold INT, EShipName TEXT, EShipAddr1 TEXT, EShipAddr2 TEXT, EShipCity TEXT, EShipZip TEXT, EShipState TEXT,
    EShipPhone TEXT, EShipFax TEXT, EShipCustomerInfo TEXT, EShipCountry TEXT, EShipCounty TEXT, EBillName TEXT, EBillAddr1 TEXT,
    EBillAddr2 TEXT, EBillCity TEXT, EBillZip TEXT, EBillState TEXT, EBillPhone TEXT, EBillFax TEXT, EBillCustomerInfo TEXT,
    EBillCountry TEXT, EBillCounty TEXT, LastUpdated DATETIME, ShipDiscount REAL, CustAccountID TEXT, ShipBrandDiscountsComp BLOB,
    ClientDisclaimerID INT, ShipPhoneCountry TEXT, ShipPhoneAreaCode TEXT, ShipPhoneNumber TEXT, ShipPhoneExtension TEXT,
    ShipFaxCountry TEXT, ShipFaxAreaCode TEXT, ShipFaxNumber TEXT, ShipFaxExtension TEXT, BillPhoneCountry TEXT, BillPhoneAreaCode TEXT,
    BillPhoneNumber TEXT, BillPhoneExtension TEXT, BillFaxCountry TEXT, BillFaxAreaCode TEXT, BillFaxNumber TEXT, BillFaxExtension TEXT,
    ShipFirstName TEXT, ShipLastName TEXT, ShipEmail TEXT, LastServerUpdate DATETIME, BillEmail TEXT, OracleAccountNumber TEXT,
    OracleCustomerNumber TEXT, BillMobilePhone TEXT, ShipMobilePhone TEXT, GenName TEXT, GenAddress TEXT, GenCity TEXT, GenState TEXT,
    GenZip TEXT, GenPhone TEXT, GenCellPhone TEXT, GenBusinessPhone TEXT, GenFax TEXT, GenEmail TEXT, GenName2 TEXT, GenAddress2 TEXT,
    GenCity2 TEXT, GenState2 TEXT, GenZip2 TEXT, GenPhone2 TEXT, GenCellPhone2 TEXT, GenBusinessPhone2 TEXT, GenFax2 TEXT, GenEmail2 TEXT,
    GenSalesPerson TEXT, GenShippingZone TEXT, GenDirections TEXT, GenLeadSource TEXT, JobName TEXT, JobAddress TEXT, JobAddress2 TEXT,
    JobCity TEXT, JobState TEXT, JobZip TEXT, JobCounty TEXT, JobCountry TEXT, JobPhone TEXT, ExtraDataField6 TEXT
);
CREATE TABLE ContactsToClients (ContactID GUID NOT NULL, ClientID GUID NOT NULL, PRIMARY KEY (ContactID, ClientID));
CREATE TABLE ContactPreferences (
    ID GUID PRIMARY KEY NOT NULL, ClientID GUID, Name TEXT, GroupName TEXT, QuestionAnswerName TEXT, QuestionAnswerValue TEXT
);
CREATE TABLE ContactPricingPreferences (ContactID GUID PRIMARY KEY NOT NULL, ProfilePreferencesComp BLOB);
-- The user's preferences, pricing preferences (kept as the invariant text the code writes) and disclaimer, which a new quote takes.
CREATE TABLE Preferences (
    UserID GUID, Name TEXT, QuestionAnswerName TEXT, QuestionAnswerValue TEXT, GroupName TEXT, HeaderName TEXT, BrandID INT,
    BackendGroupName TEXT
);
CREATE TABLE UserPricingPreferences (
    UserID GUID PRIMARY KEY NOT NULL, MarginAmount TEXT, MarginPercent TEXT, Tax1 TEXT, Tax2 TEXT, FreightPercent TEXT,
    FreightAmount TEXT, LaborAmount TEXT, LaborPercent TEXT, FreightTaxable BIT, LaborTaxable BIT, CPCMarginAmount TEXT,
    CPCMarginPercent TEXT, PricingType INT
);
CREATE TABLE AppPreferences (ID GUID PRIMARY KEY NOT NULL, UserID GUID, Name TEXT, Data TEXT);
CREATE TABLE ContactsToDiscountCodes (ClientID GUID NOT NULL, DiscountCodeID INT NOT NULL, Percentage REAL);
CREATE TABLE ContactsToCustomerListPriceCodes (ClientID GUID NOT NULL, DiscountCodeID INT NOT NULL, Percentage REAL);
CREATE TABLE DiscountCodes (DiscountCodeID INT PRIMARY KEY NOT NULL, Name TEXT, Description TEXT, BrandID INT, AutoGenerated INT);
-- The PK file lists, brand versions and PK dependencies that GetVersionInfo and the configurator list read for a
-- configurator version.
CREATE TABLE PKDLLList (ID INT, ConfiguratorType INT NOT NULL, PKVersion INT NOT NULL, DLLListXML TEXT, PRIMARY KEY (ConfiguratorType, PKVersion));
CREATE TABLE BrandVersions (ConfiguratorType INT, PKVersion INT, BrandID INT, BrandName TEXT, BrandPKVersion INT, PublishVersion INT, CanPurge BIT);
CREATE TABLE PKDependencies (ConfiguratorType INT NOT NULL, PKVersion INT NOT NULL, BrandID INT, PKDependency INT);
-- The line configurators' settings entries: the assembly and class CallConfigurator loads, each beside the program (working path '.').
INSERT INTO Configurators (ConfiguratorID, ConfiguratorType, ConfiguratorName, AssemblyName, ClassName, LastUpdateCheck, TTL, CurrentVersion, fldOrder) VALUES
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0301', 3, 'Line Item', 'LineItemConfigurator.dll', 'ZALDETIA.LineItemConfigurator.LineItemConfigurator', '2026-01-01 00:00:00', 0, '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0302', 1),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0101', 1, 'Non-Configured Parts', 'ZALDETIA.NonConfiguredParts.dll', 'ZALDETIA.NonConfiguredParts.NonConfiguredParts', '2026-01-01 00:00:00', 0, '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0102', 2),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1101', 11, 'Manual Line', 'ZALDETIA.ManualLineConfigurator.dll', 'ZALDETIA.ManualLineConfigurator.ManualLineConfigurator', '2026-01-01 00:00:00', 0, '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1102', 3),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e3601', 611, 'ProductConfigurator360', 'ZALDETIA.ProductConfigurator360.dll', 'ZALDETIA.ProductConfigurator360.ProductConfigurator360', '2026-01-01 00:00:00', 0, '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e3602', 4),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1301', 13, 'Parts', 'PartsConfigurator.dll', 'ZALDETIA.PartsConfigurator.PartsConfigurator', '2026-01-01 00:00:00', 0, '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1302', 5);
-- The window and door configurator (type WindowAndDoor), its sun room variant as the secondary class, working in the PK
-- installation's folder (Configurators\PP\PP1, PK version 1, the VB PK libraries, the SQLite product database).
INSERT INTO Configurators (ConfiguratorID, ConfiguratorType, ConfiguratorName, AssemblyName, ClassName, SecondaryClassName, SecondaryConfiguratorName, LastUpdateCheck, TTL, CurrentVersion, fldOrder) VALUES
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0001', 0, 'Window and Door', 'Configurator.dll', 'WeltaRia.WindowAndDoorConfigurator', 'WeltaRia.SunRoomConfigurator', 'Sun Room', '2026-01-01 00:00:00', 0, '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0002', 0);
INSERT INTO Versions (VersionID, ConfiguratorID, Version, WorkingPath, PKVersion, PKType, LocalDataAccessType, IncrementalPKType, CompiledPKDLLType) VALUES
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0302', '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0301', 1, '.', 1, 0, 2, 0, 0),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0102', '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0101', 1, '.', 1, 0, 2, 0, 0),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1102', '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1101', 1, '.', 1, 0, 2, 0, 0),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e3602', '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e3601', 1, '.', 1, 0, 2, 0, 0),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1302', '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e1301', 1, '.', 1, 0, 2, 0, 0),
    ('5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0002', '5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0001', 1, 'Configurators\PP\PP1', 1, 0, 2, 0, 1);
-- The installed interface languages that the options window lists and the Autoloader's localization list reads and writes.
CREATE TABLE Localizations (LCID INT, CultureName TEXT, DisplayName TEXT, IsParent INT, ParentID INT);
