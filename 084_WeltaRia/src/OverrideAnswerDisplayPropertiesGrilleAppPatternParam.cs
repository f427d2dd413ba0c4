/*
 * Bundles a window group, a window, GAI and GPI with an OverriddenAnswerDisplayProperties value;
 * every member is settable.
 */
namespace WeltaRia
{
    public class OverrideAnswerDisplayPropertiesGrilleAppPatternParam
    {
        public AWindowGroup WindowGroup { get; set; }
        public AWindow Window { get; set; }
        public int? GAI { get; set; }
        public int? GPI { get; set; }
        public OverriddenAnswerDisplayProperties OverriddenAnswerDisplayProperties { get; set; }        
    }
}
