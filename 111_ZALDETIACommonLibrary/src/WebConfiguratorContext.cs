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
        Unknown = None,
    }
}
