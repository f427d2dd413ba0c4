namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Enum to determine hardcodeded image type.
    /// </summary>
    public enum HardcodedImageType
    {
        /// <summary>
        /// None is 0 and means no hardcoded image.
        /// </summary>
        None,
        MissingImage,
        NoImageProduct,
        NoImageFolder,
        AlignedWith,
        CommonFrame,
        FactoryMull,
        FieldMull,
        Yes,
        No,
        MyFavoritesFolder,
        LeftFacing,
        RightFacing,
        GrowAsNeeded,
        KeepSize,
        // Members the configurator's screens name (appended).
        ComingSoon = 15,
        errReadingFile = 16,
        // Named by the configurator's screens (132).
        StopImage = 17
    }
}
