namespace ZALDETIA.CommonLibrary
{
    // Enumeration for part types
    public enum WebPartTypes
    {
        /// <summary>
        /// None is 0 and the default.
        /// </summary>
        None,
        CalnoVioGeneral,
        CenterPointGeneral,
        CalnoVioInventory,
    }
}
