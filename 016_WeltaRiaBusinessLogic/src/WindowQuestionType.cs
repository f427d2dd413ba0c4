/*
 * Kinds of window question. The first seventeen members take 0 through 16 implicitly, then
 * TreatmentDimension and TreatmentQuestion jump to 21 and 22, leaving 17 to 20 without a member.
 */
namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Window question type.
    /// </summary>
    public enum WindowQuestionType
    {
        Dimension,
        Question,
        Mirror,
        StandardCustom,
        ApplyStandard,
        StatusStandard,
        GrilleApp,
        GrilleAppQuestion,
        GrillePattern,
        GrillePatternQuestion,
        GrilleConnectionPoints,
        Facing,
        StartX,
        CommonDimension,
        CommonQuestion,
        ApplyImage,
        ResetAppliedImage,
        // Named by the configurator's screens (132).
        TreatmentDimension = 21,
        TreatmentQuestion = 22
    }
}
