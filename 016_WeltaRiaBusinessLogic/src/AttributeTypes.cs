/*
 * Kinds of answer attribute, implicitly numbered from 0 in the order declared, so inserting a
 * member shifts every later value.
 */
namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Types of answers attributes.
    /// </summary>
    public enum AttributeTypes
    {
        None,
        WindowsetLayoutQuestion,
        WindowsetDimension,
        WindowDimension,
        WindowQuestion,
        WindowProperty,
        GrilleApp,
        GrillePattern,
        GrilleQuestion,
        GrilleAppQuestion,
        GrillePatternQuestion,
        WrappingQuestion,
        Mull
    }
}
