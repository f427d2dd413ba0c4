// BomAssemblyTypes: the kind of assembly a BOM node is; stored as its integer in the BOM XML.
namespace ZALDETIA.CommonLibrary
{
    public enum BomAssemblyTypes
    {
        None = 0,
        Window = 1,
        // Members the bill of materials PK library (110, 145, 182) names (appended).
        ExteriorGrill = 2400, Grill
    }
}
