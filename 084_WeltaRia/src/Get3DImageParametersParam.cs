/*
 * Pairs a window group with a drawing section; the constructor sets both, and both stay settable
 * afterward.
 */
namespace WeltaRia
{
    public class Get3DImageParametersParam
    {
        public AWindowGroup WindowGroup { get; set; }

        public DrawingSection DrawingSection { get; set; }

        public Get3DImageParametersParam(AWindowGroup windowGroup, DrawingSection drawingSection)
        {
            this.WindowGroup = windowGroup;
            DrawingSection = drawingSection;
        }
    }
}
