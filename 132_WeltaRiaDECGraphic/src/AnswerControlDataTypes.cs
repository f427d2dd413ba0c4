/*
 * Names the kinds of data an answer control can carry, covering window, WS, WG, grille and
 * wrapping questions, dimensions, facings, sizing, and X and Y start positions with overrides.
 */
namespace WeltaRia.DECGraphic
{
    public enum AnswerControlDataTypes
    {
        WindowQuestion, 
        WindowDimension,
        WSDimension,
        GrilleApp,
        GrillePattern,
        GrillePatternQuestion,
        GrilleAppQuestion,
        WrappingQuestion,
        WindowFacing,
        WindowStartX,
        TipToTipDimension,
        TipToTipDimensionDisplay,
        WSFacing,
        WSSizing,
        WSStartX,
        WSStartXOverRide,
        WSStartY,
        WSStartYOverRide, WrappingCommentRoom,
        WGDimension,
        WGSizing
    }
}
