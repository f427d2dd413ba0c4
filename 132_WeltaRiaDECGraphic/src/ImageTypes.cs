/*
 * Identifies the image kinds an answer can show. The values are plain sequential numbers, unlike
 * the bit flags in LegendIcons, so a cast between the two does not map members that share a name.
 */
#region using Directives


#endregion

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// For differentiating between types of images.
    /// </summary>
    public enum ImageTypes
    {
        None,

        Locked,
        HardStop,
        SoftStop,
        CannotOrder,
        CannotCertify,
        InfoLink,

        MatchesPreference,
        DoesNotMatchPreference,

        Warning,
        AddsPromotion,
        RemovesPromotion,

        MatchesAssessment,

        QuestionHasDefaultedAnswer,

        SelectiveAnswerHover,
        SelectedAnswer
    }
}
