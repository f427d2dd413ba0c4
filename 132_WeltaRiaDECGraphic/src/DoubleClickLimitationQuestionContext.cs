/*
 * Tells which kind of question, if any, a limitation double-click refers to.
 */
namespace WeltaRia.DECGraphic
{
    public enum DoubleClickLimitationQuestionContext
    {
        None,
        Question,
        Dimension,
        GrilleType,
        GrillePattern
    }
}
