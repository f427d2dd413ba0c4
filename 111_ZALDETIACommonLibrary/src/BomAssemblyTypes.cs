// BomAssemblyTypes: missing from the first commit; written from its callers. The kind of assembly a BOM node is; stored as its integer in the BOM XML.
namespace ZALDETIA.CommonLibrary
{
    public enum BomAssemblyTypes
    {
        None = 0,
        Window = 1
    }
}
