/*
 * Four mull attribute kinds, implicitly numbered 0 through 3 in order.
 */
namespace WeltaRia.BusinessLogic
{
    public enum MullAttributeTypes
    {
        MullType,
        MullValue,
        MullOption,
        MullExtensibleQuestion
    }
}
