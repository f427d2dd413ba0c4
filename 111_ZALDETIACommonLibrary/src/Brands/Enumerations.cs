namespace ZALDETIA.CommonLibrary.Brands
{
    /// <summary>
    /// 0 is Unknown, so a status that was never set is not read as Active.
    /// </summary>
    public enum BrandStatus
    {
        Any = -1,
        Unknown = 0,
        Active = 1,
        Inactive = 2,
        Deleted = 3,
        InactiveInApplicationActiveInUpgrader = 4,
        // Named by the parts configurator (099): brands of any status.
        All = Any,
        // Named by 059's window and door configurator, which reads every brand of its product database and keeps the active
        // ones (appended).
        Intransit = Any,
        // Named by 073's unit test form, which lists the brands of every status for the PK tools (appended).
        Admin = Any
    }

    /// <summary>
    /// UserAndClient is 3, which equals Client plus User.
    /// </summary>
    public enum BrandFilterType
    {
        None = 0,
        Client = 1,
        User = 2,
        UserAndClient = 3,
        UserPKSecurityAndSetup = 4,
        ExcludedOnly = 5,
        SelectedOnly = 6,
        General = 7,
        SystemBrandAccess = 8,
        UserAccess = 9,
        All = 10,
        ClientSetup = 11,
        UserSetup = 12,
        ShowOnlyAssociatedBrands = 13,
        ShowItemsWithNoBrands_RestrictedToAssociatedBrands = 14,
        BrandFilterType_FilterClientsByAssociatedBrands = 15,
        BrandFilterType_FilterClientsByDefaultBrand = 16,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Allowed = 17,
        // Named by 214's brand filtering screens and 029's BrandAssociations.
        ClientAssigned = 18,
        ClientAssociated = 19,
        ALL_ASSOCIATED_BRANDS = 20,
        ADMIN_FILTERED_BRANDS = 21,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Configure = 22,
        // Named by 009 (Form1).
        OutdoorBrandFilterByPackageRule = 23, OutdoorColorFilterByPackageRule,
        // Named by 078 (new quote: the brand checked against the client picked).
        ClientSelect = 25,
        // Named by 044's PKToolsConfig (the PK tools' brand filter).
        LocalData = 26
    }

    /// <summary>
    /// NotFound is 0 and so is the default.
    /// </summary>
    public enum BrandDatabaseType
    {
        NotFound = 0,
        Access = 1,
        SqlLite = 2
    }
}
