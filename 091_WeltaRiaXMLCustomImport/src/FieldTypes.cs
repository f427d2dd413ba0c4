/*
 * Declares eleven field kinds with consecutive integer values from zero; after WSID, most come in
 * paired Q and A entries.
 */
namespace WeltaRia.XMLCustomImport
{
    public enum FieldTypes
    {
        WSID = 0,
        Question = 1,
        Answer = 2,
        DimensionQ = 3,
        DimensionA = 4,
        GrilleAppQ = 5,
        GrilleAppA = 6,
        GrillePatternQ = 7,
        GrillePatternA = 8,
        LayoutQ = 9,
        LayoutA = 10
    }
}
