// GeneralYesNoChanges: a yes/no choice that can also leave the value as it is, like TaxExemptChanges. 078's customer
// pricing form lists it through EnumUIWrapper, with its texts in CommonLibraryResources
// (GeneralYesNoChanges_NoChange/_Yes/_No).
namespace ZALDETIA.CommonLibrary
{
    public enum GeneralYesNoChanges
    {
        NoChange,
        Yes,
        No
    }
}
