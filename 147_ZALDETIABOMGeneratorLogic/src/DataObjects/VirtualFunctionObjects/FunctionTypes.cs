/*
 * Lists function kinds: LookupFunction is 0 and Mutator follows as 1.
 */
namespace ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects
{
    public enum FunctionTypes
    {
        LookupFunction = 0,
        Mutator,
    }
}
