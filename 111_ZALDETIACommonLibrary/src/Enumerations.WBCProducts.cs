using System;


namespace ZALDETIA.CommonLibrary
{
    // The C# defination of the WBCProductCategory that is used to track what type of WBC product category this is. This is based on the following database table:
    // WBCProductCategory
    // ------------------------------
    // PK	WBCProductCategoryID	int
    // Name	varchar(50)	

    public enum WBCProductCategory
    {
        /// <summary>
        /// Values follow the table ids; MiscItems is 101 and not 13.
        /// </summary>
        NotSpecified = 0,
        Windows = 1,
        InteriorDoor = 2,
        EntryDoor = 3,
        PatioDoor = 4,
        Gutter = 5,
        Roofing = 6,
        Siding = 7,
        WindowFashions = 8,
        PatioDoors = 9,
        Insulation = 10,
        GarageDoors = 11,
        Bathroom = 12,
        MiscItems = 101,
        // Members the business logic names (appended).
        CSTypeI = 102,
        Cs_Chairs = 103,
        Cs_Low_Tdt = 104,
        Cs_Other_Tdt = 105,
        Cs_Tables = 106,
        SeatingComponents = 107,
        Storage = 108,
        Tables = 109,
        Upholstery = 110
    }

    [Flags()]
    public enum WBCProductCategoryFlags
    {
        /// <summary>
        /// Each category is one bit, so a set of categories fits in one int; these differ from the
        /// WBCProductCategory ids, so changing from one to the other needs a mapping.
        /// </summary>
        NotSpecified = 0,
        // Regular product category
        Windows = 1,
        InteriorDoor = 2,
        EntryDoor = 4,
        PatioDoor = 8,
        Gutter = 16,
        Roofing = 32,
        Siding = 64,
        WindowFashions = 128,
        // 2-step product category
        PatioDoors = 256,
        MiscItems = 512,
        Insulation = 1024,
        GarageDoors = 2048,
        Bathroom = 4096
    }

    // The C# defination of the WBCProductType that is used to track what type of WBC product this is. This is based on the following database table:
    // WBCProductType
    // ------------------------------
    // PK	WBCProductTypeID	int

    public enum WBCProductType
    {
        /// <summary>
        /// Values are grouped by category in ranges: windows below 100, gutters 101 and up, siding
        /// 201 and up, roofing 301 and up, patio doors 500 and up, bath 1001 and up.
        /// </summary>
        NotSpecified = 0,
        //WBCProductCategory.Windows
        WindowsOther = 1,
        WindowsCasement = 2,
        WindowsAwning = 3,
        WindowsSingleHung = 4,
        WindowsDoubleHung = 5,
        WindowsPictureDirectSet = 6,
        WindowsPictureSashSet = 7,
        DoubleSlider = 8,
        TripleSlider = 9,
        BayCasement = 10,
        BayDoubleHung = 11,
        BaySingleHung = 12,
        BasementHopper = 13,
        SingleSlider = 14,
        BowCasement = 15,
        BowDoubleHung = 16,
        BowSingleHung = 17,
        PictureDoubleHung = 18,
        PictureSingleHung = 19,
        GardenWindow = 20,
        HalfRound = 21,
        SingleHungEyebrow = 22,
        SingleHungSegment = 23,
        SingleHungHalfRound = 24,
        OtherShape = 25,
        SingleOrDoubleHung = 26,
        SingleOrDoubleSlider = 27,
        /// <summary>
        /// 28, 32 and 33 are unused.
        /// </summary>
        PictureWindow = 29,
        Bay = 30,
        Bow = 31,
        SpecialtyShape = 34,
        SingleHungShape = 35, // not used


        // WBCProductCategory.Gutter
        GuttersOther = 101,
        GuttersDownspout = 102,
        GuttersGutterProtection = 103,
        GuttersRainBarrel = 104,

        // WBCProductCategory.Siding
        SidingOther = 201,
        SidingSidingMaterial = 202,
        SidingTearOff = 203,
        SidingFurOut = 204,
        SidingBuildOut = 205,
        SidingRepairAndReplace = 206,

        // WBCProductCategory.Roofing
        RoofingOther = 301,
        RoofingTearOff = 302,
        RoofingNewRoof = 303,
        RoofingDecking = 304,
        RoofingFlashing = 305,
        RoofingVentilation = 306,
        RoofingSteepCharge = 307,
        RoofingSkyLight = 308,
        RoofingMiscLaborHour = 309,

        // WBCProductCategory.PatioDoors
        TwoPanelPatioDoor = 500,
        ThreePanelPatioDoor = 501,
        FourPanelPatioDoor = 502,
        Sidelite = 503,
        SwingPatioDoor2Panel = 504,
        SwingPatioDoor3Panel = 505,
        SwingPatioDoor4Panel = 506,
        SwingPatioDoorSidelite = 507,
        PatioDoorTransformDirectSet = 508,
        PatioDoorTransformSashSet = 509,

        // WBCProductCategory.MiscItems BathTub
        Bath = 1001,
        Shower = 1002,
    }
}
