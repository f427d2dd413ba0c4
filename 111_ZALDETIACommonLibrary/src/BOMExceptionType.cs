// BOMExceptionType: the kind of a BOM exception.
namespace ZALDETIA.CommonLibrary
{
    public enum BOMExceptionType
    {
        Other = 0,
        // Named by 269 (PK testing: BOM variance exceptions).
        None = 1, MissingItem, ID, Value, MissingAssembly, AssemblyInstruction, PartInstruction, VarianceMissingBom
    }
}
