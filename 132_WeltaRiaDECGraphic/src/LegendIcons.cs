/*
 * Legend icons as single-bit values that combine with |. For example, Locked | Warning is 0x01 |
 * 0x80 = 0x81. MAX_LEGEND_ICON holds the highest bit, 0x800, and NoIcon equals None.
 */
namespace WeltaRia.DECGraphic
{
    public enum LegendIcons
    {
        None = 0x00,
        Locked = 0x01,
        HardStop = 0x02,
        SoftStop = 0x04,
        CannotOrder = 0x08,
        CannotCertify = 0x10,

        MatchesPreference = 0x20,
        DoesNotMatchPreference = 0x40,

        Warning = 0x80,
        AddsPromotion = 0x100,
        RemovesPromotion = 0x200,
        MatchesAssessment = 0x400,
        QuestionHasDefaultedAnswer = 0x0800,
        NoIcon = None,
    }

    public static class LegendIconsStatic
    {
		public const LegendIcons MAX_LEGEND_ICON = LegendIcons.QuestionHasDefaultedAnswer;
	}
}
