// AnswerControlWPF's hover: with hover on, the answer's larger picture and predicted price (AnswerImageHover) as
// the tile's tool tip.
using System.Windows.Media.Imaging;

namespace WeltaRia.DECGraphic
{
    public partial class AnswerControlWPF
    {
        /// <summary>
        /// ToolTip is first set to a non-null empty string because WPF raises ToolTipOpening only
        /// for an element whose ToolTip is not null. Each opening then replaces it with a new
        /// hover.
        /// </summary>
        partial void AttachHover()
        {
            ToolTip = string.Empty;
            // A new hover is built on every opening, so it shows the tile's image, texts and price
            // as they are at that moment.
            ToolTipOpening += (sender, e) => ToolTip = CreateHover();
        }

        private AnswerImageHover CreateHover()
        {
            AnswerImageHover hover = new AnswerImageHover();
            // The "as" cast gives null for an image source that is not a BitmapImage. Without a
            // Question, the question text passed is empty.
            hover.Initialize(imgAnswer.Source as BitmapImage, Question != null ? Question.QuestionText : string.Empty, tbAnswerText.Text, AnswerPriceText,
                imgAnswer.Source == null, _answerPredictionParams, _clonedQuote, _configInfo, _numericDisplayParameters, this, _questionSections, false, null);
            // Relays the hover's QuoteCloned as this tile's own event, with the tile as sender.
            // The null check skips the relay when nothing subscribes.
            hover.QuoteCloned += (sender, e) =>
            {
                if (QuoteCloned != null)
                {
                    QuoteCloned(this, e);
                }
            };
            return hover;
        }
    }
}
