namespace WeltaRia
{
    public enum ProductSearchImageDisplayTypes
    {
        /// <summary>
        /// None is zero, so by default no image is shown.
        /// </summary>
        None, Brand, Series,
        // Named by the configurator's screens (132).
        BrandImage = Brand,
        SeriesImage = Series
    }
}
