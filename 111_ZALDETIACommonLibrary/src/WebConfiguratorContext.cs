namespace ZALDETIA.CommonLibrary
{
    public enum WebConfiguratorContext
    {
        /// <summary>
        /// Explicit values keep stored contexts stable.
        /// </summary>
        None = 0,
        DesignPoint = 1,
        TabletCenterPoint = 2,
        WebAPI = 3,
        SecondMeasure = 4,
        WebCenterPoint = 5,
        Inspire = 6,
        TouchQuoteForWindows = 7,
        View = 8,
        ImportUnit = 9,
        Vendo = 10,       
        // Members the business logic names (appended).
        Configurator = 11,
        ConfiguratorCP = 12,
        CpAdmin = 13,
        CpQuote = 14,
        CpQuoteRo = 15,
        CustomConfigurator = 16,
        DesktopConfigurator = 17,
        DesktopRo = 18,
        EXTConfigurator = 19,
        OrderReview = 20,
        Quote = 21,
        QuoteEditor = 22,
        Server = 23,
        SpecialOrder = 24,
        TouchQuote = 25,
        TouchQuoteDev = 26,
        api = 27,
        config = 28,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        ServiceContext = 29,
        // Named by 078 (CenterpointQuoteControls).
        EZOrder = 30,
        // Named by 009 (WeltaRia.ClientApplication).
        BrandsPopUpAndSizing = 63,
        // Named by 269 (PK testing).
        PriceRequest = 64, Test = 65, WEBPLUSCONNECT = 66,
        // Members the PK libraries name (appended).
        MultiFamily = 103,
        OrderConfigurator = 104,
        PrimusWindow = 105,
        Summary = 106,
        TOHB4B = 107,
    }
}
