// InTreeTypes: the kind of a product tree node.
namespace ZALDETIA.CommonLibrary
{
    public enum InTreeTypes
    {
        RetailProductCategory = 0,
        WindowSet,
        Question,
        SeriesFamily,
        ProductCategory = RetailProductCategory,
        Tree = 4,
        // Members the business logic names (appended).
        ProductTree = 5,
        // Named by the configurator's image overlay searchers (132).
        WinSet = WindowSet,
        Prod = ProductTree,
        Brand = 6,
        ProdGpsSearch = 7,
        // Named by 059's window and door configurator (appended).
        Series = SeriesFamily
    }
}
