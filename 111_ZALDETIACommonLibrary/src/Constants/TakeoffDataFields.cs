/*
 * Holds the field names used for takeoff data, one string constant per field, so that every caller
 * spells each name the same way.
 */
namespace ZALDETIA.CommonLibrary.Constants
{
    public static class TakeoffDataFields
    {
        /// <summary>
        /// Const strings are compiled into every assembly that uses them, so changing a value means
        /// rebuilding those assemblies.
        /// </summary>
        public const string ITEM_NAME = "ItemName";
        public const string WIDTH = "Width";
        public const string HEIGHT = "Height";
        public const string NUMBER_WIDE = "NumberWide";
        public const string MEASUREMENT_ENTRY_TYPE = "MeasurementEntryType";
        public const string FLOOR = "Floor";
        public const string PRE_EXISTING_CONDITIONS = "PreexistingConditions";
        public const string NOTES = "Notes";
        public const string UOM = "UOM";
        public const string ROOF_PITCH = "RoofPitch";
        public const string STACKED_PRODUCT_TYPE = "StackedProductType";
        public const string WBC_PRODUCT_TYPE = "WBCProductType";
        public const string STACKED_NUMBER_WIDE = "StackedNumberWide";

    }
}
