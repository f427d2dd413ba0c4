// The configurator types of the Configurators table (missing from the first commit): the numbers are the table's,
// as the autoloader's copy of this list has them; the further names the quote code uses are the same types by another name, or new ones.
namespace ZALDETIA.CommonLibrary
{
    public enum ConfiguratorTypes
    {
        ErrorCode = -1,
        WindowAndDoor = 0,
        NonConfigPart = 1,
        CustomLineItem = 3,
        NoConfigurator = 4,
        Catalog = 8,
        NCPCatalog = 9,
        ManualLineType = 11,
        ValueAdd = 12,
        Part = 13,
        ServiceOrder = 14,
        Blank = 16,
        ChargeLine = 17,
        ManualLineForContractor = 18,
        // The window and door configurator is the standard one, and its lines are the windows and system units.
        Standard = WindowAndDoor,
        Paradigm = WindowAndDoor,
        Window = WindowAndDoor,
        SystemUnit = WindowAndDoor,
        None = NoConfigurator,
        CatalogConfigurator = Catalog
    }
}
