// The configurator types of the Configurators table: the numbers are the table's, as the autoloader's copy of this list
// has them; the further names the quote code uses are the same types by another name, or new ones.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfiguratorTypes
    {
        ErrorCode = -1,
        WindowAndDoor = 0,
        NonConfigPart = 1,
        CustomLineItem = 3,
        NoConfigurator = 4,
        Catalog = 8,
        NCPCatalog = 9,
        ManualLineType = 11,
        ValueAdd = 12,
        Part = 13,
        ServiceOrder = 14,
        Blank = 16,
        ChargeLine = 17,
        ManualLineForContractor = 18,
        Product = 19,
        ElvovioCat = 20,
        BranchCat = 21,
        PartsFee = 22,
        FreeformLine = 23,
        IndividualProduct = 24,
        Trim = 25,
        Parts = 26,
        Hardware = 27,
        IndividualProduct_CP = 28,
        ACS = 29,
        AlphaNum = 30,
        CPWizard = 31,
        CatalogEdition = 32,
        GroupingEdition = 33,
        IFMaterialEdition = 34,
        MasterType2 = 35,
        OptionGroupEdition = 36,
        POP = 37,
        Pocket = 38,
        PriceFileEdition = 39,
        ResourceScheduling = 40,
        RuleEdition = 41,
        Sample = 42,
        TaggedTextEdition = 43,
        TemplateType = 44,
        Type1 = 45,
        Type2 = 46,
        Type3 = 47,
        Vertex = 48,
        VirtualConfigurator = 49,
        VirtualFence = 50,
        VirtualFloor = 51,
        VirtualPergola = 52,
        CPQ = 53,
        Cellar = 54,
        NewDrawing = 55,
        PKConfigurator = 56,
        Pricing = 57,
        ClothConfigurator = 58, CommercialSeriesConfigurator = 59, ExtraItem = 60,
        UserMade = 61,
        CustomFree = 62,
        CentralizedProduct = 63,
        ProductFilter = 64,
        AssessmentTakeoffConfigurator = 65,
        APT4QuoteLine = 66,
        SystemLogin = 67,
        MDLConfigurator = 68,
        Contractor = ManualLineForContractor,
        // Members the business logic names (appended).
        Configurator = 69,
        CrossLine = 70,
        MultiUnitConfigurator = 71,
        ProductSelection = 72,
        Secondary = 73,
        SwitchLaunch = 74,
        TK = 75,
        UnitConfigurator = 76,
        Unspecified = 77,
        ValueAddition = 78,
        Wall_Unit = 79,
        WindowConfigurator = 80,
        REF = 81,
        // Types the configurator call (092) names: its configurator choice, line and costing checks and the configurator classes it loads without an application domain.
        TLC_Measurement_Data_Input = 82, GiftCardItems, CreditCardItems, CustomerAssessment, SERIES, PrefinishingConfiguration, Entourage, IntelliQuote, BOM, PDF, IntelliSpec, BaseProduct, Payload, Generic, clsConcordia, clsSlidingQP3, clsSlidingTP3, clsSplinedQP, clsSplinedTim, clsSlidingSp3NW, clsGullwingWin, clsPatioDoors, clsGeneric, clsPatio, clsOriaBO, clsOriaHSP, clsOriaFix, clsWallPanel,
        // The Configurators table's cancellation fee type (10).
        CancellationFee = 10,
        WpfSalesDoc = 200, // (explicit: the members above are numbered by hand)
        CenterPoint = 111,
        CenterpointReports = 112,
        Quantum = 113,
        RetailConfigurator = 114,
        eValueAddCalculator = 115,
        ctNull = 116,
        StgArray = 117,
        Assessment = 118,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Branch = 119, Cabinetry, Custom, CustomAccessory, CustomConfigurator, FixedEscutcheonWithStackExhaust, FlatMaterial, Group, ISTModelConfigurator, InductionUnit, ManualInvoiceLine, ManufacturerSpecial, NewModel, Note, PackageOption, PartNumberConfigurator, PenthouseCurb, QuickPick, QuickPickSearchPrice, Screen, ServiceConfigurator, ServicePackageHeader, ServiceRepair, Services, Template, Track, User, ValueCode,
        Wireless = 201,
        // Named by 078 (CenterpointQuoteControls).
        ProductKnowledge = 202, Ips, FrameWorkLine, Discounted, CategoryMarkup,
        SERVICE_CONFIG = 207,
        DOOR_CONFIG = 208,
        OPERATOR_CONFIG = 209,
        ACCESSORY = 210,
        OPTION_TEMPLATE_CONFIG = 211,
        FRIGHT = 212,
        // Named by 233's pricing global changes (lines it skips).
        Comment = 213,
        SubTotal = 214,
        PreConfigured = 215,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        PDCore = 216,
        // Named by 078 (CenterpointQuoteControls).
        StockUnitConfigurator = 217,
        // Named by 154 (UpdatePK).
        ItemMaster = 218, CountWithinLineItem = 219, OptionList = 220,
        // Named by 109 (TrackingShared's sales order display).
        CUT_TO_LENGTH = 221, BIRDSOFT = 222,
        // Named by 123 (BaseQuoteHeader).
        Inventory = 223, Orders = 224,
        // Named by 009 (WeltaRia.ClientApplication).
        Accessory = ACCESSORY, Cabinets = Cabinetry, Misc = 225, AccessoryFrenchDoor = 226, Stone = 227,
        // Named by 009 (WeltaRia.ClientApplication).
        Nonspecific = 427,
        // Named by 026 (Tracking: the lines whose attributes it shows).
        AdvancedConfigurator = 428,
        // Named by 009 (Form1).
        All = 429, Any, BMH, Dealer, Invalid, ParadigmPlus, PriceConfigurator, Quail, RunReturnMaintenance, RunServiceMaintenance, eReportViewer, eStandardConfigurator,
        AttachmentToken,
        CatalogItem,
        Completion,
        DynamicKit,
        LabelSheet,
        PrefinishedLine,
        ServiceLine,
        SettingsCalculator,
        SubQuote,
        Wizard,
        // Named by 078 (billing info: the labor and freight lines).
        LaborBucket, InventoryFreight, Freight,
        // Named by 232 (line item master container: a connected accessory takes no markup of its own).
        ConnectedAccessory,
        // Named by 199 (an internal requisition's lines: stock to make, not a configured unit).
        Task,
        // Named by 062 (a scheduler component starts as not configured).
        NonConfigured,
        ClientMarkup = 457,
        Cnt = 458,
        Configurable = 459,
        CopyItemActivator = 460,
        GlobalChange = 461,
        HomeAccessories = 462,
        Import = 463,
        LockOutService = 464,
        Material = 465,
        PriceAdjustment = 466,
        QuoteWizardConfigurator = 467,
        SAWForWeb = 468,
        ServiceInformation = 469,
        SpecialOrder = 470,
        Stock = 471,
        StockSheet = 472,
        Unassigned = 473,
        Universal = 474,
        UnknownProcedureType = 475,
        VendorPrice = 476,
        // Named by 070 (LineItemInfo).
        ExcludedLine = 477,
        ReferenceLibrary = 478,
        BranchCatalog = 479,
        CatalogWindow = 480,
        ThirdPartyManaged = 481,
        // Named by 269 (PK testing: the configurator types its groups, sizing grids and coverage maps name).
        Core = 482, Elevations, POWH, Panel, PanelDoor, PanelUnitCurtainwall, ReplacementParts, Sales, StandardProducts, canadianCabinets, swedishCabinets, lineItem, BoltOn, CommercialToolConfigurator,
        // Named by 269 (FormEditGroup: the part configurator types a group may take; their table numbers are not in the checkout).
        PartChecklist = 496, ConfigPartChecklist, Options,
        // Named by the line configurators (107, 138, 139, 225).
        ManualLineContractor = ManualLineForContractor,
        SimpleAddOn = 610, ProjectConfigurator = 611, UserEnteredPart = 612,
        // Named by 138 (the manual line and the documents under it).
        ptConfigurator = 613, ptZALDETIADocument = 614,
        // Named by 087 (the invoice XML creator) (appended).
        ZALDETIAWindow = 615, TouchTime = 616, FinalSite = 617, AddToOrderConfigurator = 618,
        // Named by 091 (the XML EDI import) (appended).
        ConfigurableOnly = 619, EDI = 620, QuickSpecSelectAmateProductLine = 621,
        // Named by 101 (the older tax helper, where 005's PricingShared has Contractor and ExtraItem).
        NonItem = Contractor, OptionalItem = ExtraItem,
        // Named by the older DEC controls (243).
        WindowSet = 622,
        // Named by the configurator's screens (132).
        AV = 623,
        DACS = 624,
        DECGraphic = 625,
        eCenterpoint = 626,
        // Named by 104 (the load quantity dialog): lines of a configurator outside the suite, loaded by whole orders as window and door ones.
        OutsideConfigurator = 627,
        // Named by the configurator's screens (132).
        CombinedConfigurator = 628,
        DECConfigurator = 629,
        Full = 630,
        Local = 631,
        // Named by 189 (the work order manager): internal and requisition lines, and an internal requisition's lines (199's Task).
        Internal = 632, Requisition = 633, InternalRequisition = Task,
        // Named by 104 (the shipping screens): assemblies, kit children, and groups of lines not configured or not found.
        Assembly = 634, ShippingAssembly = 635, KitChild = 636, NotConfigured = 637, IncompleteSearch = 638
    }
}
