/*
 * Lists unit of measure kinds: Instruction is 0 and Precision is 1.
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public enum UnitOfMeasureType
    {
        Instruction = 0,
        Precision = 1
    }
}
