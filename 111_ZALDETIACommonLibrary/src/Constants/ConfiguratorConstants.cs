namespace ZALDETIA.CommonLibrary.Constants
{
    public static class ConfiguratorConstants
    {
        /// <summary>
        /// Table and setting names used for lookups; changing a value breaks matching with stored
        /// data.
        /// </summary>
        public const string ConfiguratorSettingsTableName = "ConfiguratorSettings";
        
        public const string MeasurementTypeSettingName = "MeasurementType";

        public const string PKCacheSavedDataFileName = "PKCacheMRU.dat";

        //
        // Root Product Selection Picture Changes - Common Question Names
        //
        //  Specifies the Name of the Question that defines the Categories in the Root Selection.  For Existing components, this will be the 'ProductStages' question,
        //      for  new components this could have any names.  If the question default value specified in this Question, really any question will work.
        public const string RootProductSelectionQuestionName = "RootProductSelectionQuestionName";
        /// <summary>
        /// Question names stored as setting keys; each value equals its constant name.
        /// </summary>
        public const string RetailProductCategory = "RetailProductCategory";

        public const string InfoLinkURLQuestionName = "InfoLinkURLQuestionName";
        public const string InfoLinkIconURLQuestionName = "InfoLinkIconURLQuestionName";
        //  Specifies the Name of the Question that defines the Category's Marketing Text.  If no question specified, no marketing text will display in Root Product Selection
        public const string RootProductSelectionQuestionMarketingText = "RootProductSelectionQuestionMarketingText";
        /// <summary>
        /// Column name differs from the constant name; it reads the tooltip message column.
        /// </summary>
        public const string QUESTION_MARKETING_TEXT_COLUMN_NAME = "InfoLinkToolTipMessage";
    }

    public static class DealerConstants
    {
        public const string VendorSystemName = "VendorSystem";
        public const string ParadigmExeName = "ParadigmPlus.exe";
    }
}
