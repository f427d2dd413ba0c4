// GeneralYesNoChanges: missing from the first commit; written from its callers (078's customer pricing form lists it through
// EnumUIWrapper) and its texts in CommonLibraryResources (GeneralYesNoChanges_NoChange/_Yes/_No): a yes/no choice that can
// also leave the value as it is, like TaxExemptChanges.
namespace ZALDETIA.CommonLibrary
{
    public enum GeneralYesNoChanges
    {
        NoChange,
        Yes,
        No
    }
}
