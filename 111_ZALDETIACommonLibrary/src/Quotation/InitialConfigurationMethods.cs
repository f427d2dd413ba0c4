// How a line item master was first configured; kept only as the stored number.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum InitialConfigurationMethods
    {
        Unknown = 0,
        // Members the business logic names (appended).
        BuildMoreFromConfigurator = 1,
        GuidedANCProductSelection = 2,
        None = 3,
        PickedNomenclature = 4,
        QuestionSelections = 5,
        Unspecified = 6,
        // 059's warm start: the unit came from the window set's defaulting rules.
        WindowRules = 7,
        // Named by the configurator's screens (132).
        MyFavorite = 8,
        ProductMatch = 9,
        Undefined = 10,
        // Named by the configurator's screens (132).
        FeatureSearch = 11,
        FeatureSearchCompleted = 12,
        GuidedProductSelection = 13,
        GuidedProductSelectionForThisUnit = 14,
        Overview = 15,
        UserMadeUnknown = 16,
        // Named by 059's window and door configurator (appended).
        BrowseToFirstPageOnFirstWindowSet = 17,
        ChangeProductExisting = 18,
        DefaultFromPreferences = 19,
        NA = None,
        // Named by 132's steps configurator (appended).
        BasicQandA = 20,
        BasicQandAViaGuidedProductSelection = 21,
        QuickLayout = 22
    }
}
