// The configuration status of a line; stored as its number.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfigurationStatus
    {
        None = 0,
        Opened,
        // Members the business logic names (appended).
        CompletedNormally = 2,
        // 059's warm start converts its trial unit as not finished.
        Incomplete = 3,
        // Named by the configurator's screens (132).
        AccessoriesAccepted = 4,
        // Named by 059's window and door configurator (appended).
        Adding = 5,
        EngineeringRssReviewNotRequired = 6,
        Full = 7,
        NoConfiguration = 8,
        SelectAll = 10,
        Locked = 11
    }
}
