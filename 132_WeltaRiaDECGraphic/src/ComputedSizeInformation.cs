/*
 * Holds an optional answer image text height; Clear resets it to null.
 */
namespace WeltaRia.DECGraphic
{
    public class ComputedSizeInformation
    {
        public double? AnswerImageTextHeight;


        public void Clear()
        {
            AnswerImageTextHeight = null;


        }
    }
}
