/*
 * Bundles a window group, a window, and the question group, question and answer backend names with
 * an OverriddenAnswerDisplayProperties value.
 */
namespace WeltaRia
{
    public class OverrideAnswerDisplayPropertiesWindowAnswerParam
    {
        public AWindowGroup WindowGroup { get; set; }
        public AWindow Window { get; set; }
        public string QuestionGroupBackendName { get; set; }
        public string QuestionBackendName { get; set; }
        public string AnswerBackendName { get; set; }
        public OverriddenAnswerDisplayProperties OverriddenAnswerDisplayProperties { get; set; }

    }
}
