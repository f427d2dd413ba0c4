-- The local database's tables and columns that the local data access's quote, user, security, stock unit, print header, configurator version,
-- licence, A/B test, dealer vendor and view SQL names (SQLite; clsDataAccess creates a missing .db3 file from it). Types: GUID for IDs that the code reads as Guid, INT for
-- the values it reads as Int32, BIT for flags it reads as bool, REAL for prices, DATETIME for dates, TEXT otherwise.
CREATE TABLE Quotes (
    QuoteID GUID PRIMARY KEY NOT NULL,
    UserID GUID, ClientID GUID, ContactID GUID, TwoStepCompanyID GUID, ProjectID INT, CurrencyID INT, Locked GUID,
    QuoteName TEXT, ProjectName TEXT, QuoteNumber TEXT, PONumber TEXT, SalesRepCode TEXT, IntegrationID TEXT,
    Opportunity TEXT, Field1 TEXT,
    Status INT, QuoteLocation INT, QuoteType INT, ChildType INT, ErrorStatus INT, FlagStatus INT, Dirty INT,
    ReadOnly INT, HasChildQuotes INT, HasNoManufacturerLines INT, HasLinesThatHaveNotBeenOrdered INT, IsInvoiced INT,
    AllLinesPastLRD BIT, QuoteShell INT, PartialDataOnly INT, ManufacturingStatus INT, WorkflowQueueStatus INT,
    UploadTryCount INT, QueuedForBackGroundProcess INT, WBCCategories INT, TabletQuoteType INT,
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
    CompanyZip TEXT, CompanyPhone TEXT, CompanyFax TEXT, CompanyEmail TEXT
);
CREATE TABLE MachineID (MID GUID, HasMachineCheckFile BIT, LastTimeStamp TEXT);
CREATE TABLE UsersToSalesRep (UserID GUID NOT NULL, SalesRepID GUID NOT NULL, PRIMARY KEY (UserID, SalesRepID));
CREATE TABLE UsersToBrands (UserID GUID NOT NULL, BrandID INT NOT NULL, PRIMARY KEY (UserID, BrandID));
CREATE TABLE Groups (GroupID GUID PRIMARY KEY NOT NULL, GroupName TEXT, GroupSecurityXML TEXT, GroupSecurityLevel INT);
CREATE TABLE UsersToTwoStepCompanies (
    UserID GUID NOT NULL, TwoStepCompanyID GUID NOT NULL, IsDefault BIT, TwoStepMarkupAmt REAL, TwoStepMarkupPct REAL,
    PRIMARY KEY (UserID, TwoStepCompanyID)
);
CREATE TABLE Clients (
    ClientID GUID PRIMARY KEY NOT NULL, ClientName TEXT, IntegrationID TEXT, Status INT, ClientSecurityXML TEXT
);
CREATE TABLE UsersToClients (UserID GUID NOT NULL, ClientID GUID NOT NULL, PRIMARY KEY (UserID, ClientID));
CREATE TABLE Configurators (
    ConfiguratorID GUID PRIMARY KEY NOT NULL, ConfiguratorType INT, ConfiguratorName TEXT, AssemblyName TEXT,
    ClassName TEXT, SecondaryClassName TEXT, LastUpdateCheck DATETIME, TTL INT,
    PrefLastUpdated DATETIME, GCLastUpdated DATETIME, GCSLastUpdated DATETIME,
    CurrentVersion GUID, SecondaryConfiguratorName TEXT, Preferences TEXT, GlobalChanges TEXT, GlobalChangesSeries TEXT, fldOrder INT
);
CREATE TABLE Brands (BrandID INT PRIMARY KEY NOT NULL, DisplayName TEXT);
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
