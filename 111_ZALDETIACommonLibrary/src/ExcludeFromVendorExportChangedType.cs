// ExcludeFromVendorExportChangedType: how a group's exclude-from-vendor-export setting changed.
namespace ZALDETIA.CommonLibrary
{
    public enum ExcludeFromVendorExportChangedType
    {
        NoChange = 0,
        FalseToTrue = 1,
        TrueToFalse = 2,
        /// <summary>
        /// The remaining names are aliases sharing the first three values, so ToString on a value
        /// may return either of its names.
        /// </summary>
        None = NoChange,
        From_False_To_True = FalseToTrue,
        From_True_To_False = TrueToFalse,
        Enabled = FalseToTrue,
        Disabled = TrueToFalse,
    }
}
